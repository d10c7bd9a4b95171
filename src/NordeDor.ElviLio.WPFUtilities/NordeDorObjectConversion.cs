/*
 * Each of the three methods takes a notebook, page or rich text by reference and has an empty
 * body, so the caller's variable is left unchanged.
 */
using NordeDor.ElviLio.Controls;
using NordeDor.ElviLio.Graphics;

namespace NordeDor.ElviLio.WPFUtilities
{
    class NordeDorObjectConversion
    {
        public static void ConvertNotebook(ref NoteBook inNotebook)
        {
        }

        public static void ConvertPage(ref Page inPage)
        {
        }

        public static void ConvertRichText(ref RichText inRichText)
        {
        }

    }
}

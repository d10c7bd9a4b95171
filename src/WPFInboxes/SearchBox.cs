using System;
using System.Linq;
using System.Windows.Documents;
using NordeDor.ElviLio.Graphics;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// An inbox the find window draws pages into to search their text. With deferTextLoading the
    /// text boxes stay empty and keep their contents in SearchRTF / SearchXaml until the find
    /// window loads the box it searches.
    /// </summary>
    public class SearchBox : WPFInbox
    {
        private readonly bool b_deferTextLoading;

        public SearchBox(bool deferTextLoading)
            : base(BoxType.SearchBox, false)
        {
            b_deferTextLoading = deferTextLoading;
        }

        protected override NordeDorRichTextBox DrawTextBox(ref RichText o)
        {
            if (!b_deferTextLoading)
                return base.DrawTextBox(ref o);

            string rtf = o.RTF, xaml = o.Xaml;
            o.RTF = null;
            o.Xaml = null;
            NordeDorRichTextBox rtb;
            try
            {
                rtb = base.DrawTextBox(ref o);
            }
            finally
            {
                o.RTF = rtf;
                o.Xaml = xaml;
            }
            if (rtb != null)
            {
                rtb.SearchRTF = rtf;
                rtb.SearchXaml = xaml;
            }
            return rtb;
        }

        /// <summary>
        /// Draws the page and tells whether any of its text boxes holds searchText. Handwriting
        /// is not searched: no ink recognizer is available to this control.
        /// </summary>
        public bool SearchPage(Page p, int pageNo, bool searchHandWriting, string searchText, FindOptions options)
        {
            DrawPage(p, pageNo, false);
            StringComparison comparison = options.HasFlag(FindOptions.MatchCase) ? StringComparison.CurrentCulture : StringComparison.CurrentCultureIgnoreCase;
            foreach (NordeDorRichTextBox rtb in MyCanvas.Children.OfType<NordeDorRichTextBox>())
            {
                if (!string.IsNullOrEmpty(rtb.SearchRTF))
                    rtb.RTF = rtb.SearchRTF;
                else if (!string.IsNullOrEmpty(rtb.SearchXaml))
                    rtb.Xaml = rtb.SearchXaml;
                string text = rtb.Text;
                for (int i = text.IndexOf(searchText, comparison); i > -1; i = text.IndexOf(searchText, i + 1, comparison))
                {
                    if (!options.HasFlag(FindOptions.MatchWholeWord) || IsWholeWord(text, i, searchText.Length))
                        return true;
                }
            }
            return false;
        }

        /// <summary>
        /// A match is a whole word when no letter or digit touches it on either side. The run is
        /// the one the range lies in and is left as it is.
        /// </summary>
        public static bool IsWholeWord(TextRange range, ref Run run)
        {
            string before = range.Start.GetTextInRun(System.Windows.Documents.LogicalDirection.Backward);
            string after = range.End.GetTextInRun(System.Windows.Documents.LogicalDirection.Forward);
            return (before.Length == 0 || !char.IsLetterOrDigit(before[before.Length - 1]))
                && (after.Length == 0 || !char.IsLetterOrDigit(after[0]));
        }

        private static bool IsWholeWord(string text, int start, int length)
        {
            return (start == 0 || !char.IsLetterOrDigit(text[start - 1]))
                && (start + length >= text.Length || !char.IsLetterOrDigit(text[start + length]));
        }
    }
}

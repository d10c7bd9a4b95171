using System;
using System.Windows.Controls;

namespace NordeDor.ElviLio.Controls
{
    public class NordeDorRichTextBox : RichTextBox
    {
    }
}

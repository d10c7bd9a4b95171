using System.Collections.Generic;

namespace NordeDor.Common.PowerPointImportHelper
{
    /// <summary>
    /// One hyperlink in a slide's text: its address and the linked text, which starts at
    /// startIndex (a character offset in the text) and is linkTextLength characters long.
    /// </summary>
    public class HyperlinkInfo
    {
        public string address;
        public string linkText;
        public int linkTextLength;
        public int startIndex;
    }

    /// <summary>
    /// The hyperlinks of one text frame.
    /// </summary>
    public struct Hyperlink
    {
        public bool containsHyperlink;
        public List<HyperlinkInfo> Hyperlinks;
    }
}

using System;
using System.Xml.Linq;
using System.Windows;
using System.Windows.Markup;
using System.Windows.Media;
using System.Windows.Baml2006;
using System.Linq;
using System.Windows.Controls;
using System.IO;
using System.Collections.Generic;
using System.Windows.Documents;
using System.Text.RegularExpressions;
using System.Text;
using NordeDor.Common;
using NordeDor.Common.PowerPointImportHelper;

namespace NordeDor.ElviLio.WPFUtilities
{
    public class RichTextConverter
    {
        /// <summary>
        /// NaN is WPF's Auto line height, so single spacing is stored as NaN rather than as a
        /// number.
        /// </summary>
        private const double DEFAULTLINESPACING = double.NaN;
        private RichTextBox m_RichTextBox;

        /// <summary>
        /// Any failure while loading or repairing is logged and swallowed, so the box keeps
        /// whatever content loaded before the failure.
        /// </summary>
        public RichTextConverter(String rtfIn)
        {
            try
            {
                this.m_RichTextBox = new RichTextBox();
                // The RTF is encoded as UTF-8 so TextRange.Load can read it from a stream; RTF
                // escapes non-ASCII text itself, so this only carries the markup.
                using (var rtfMemoryStream = new MemoryStream(Encoding.UTF8.GetBytes(rtfIn)))
                {
                    TextRange tr = new TextRange(m_RichTextBox.Document.ContentStart, m_RichTextBox.Document.ContentEnd);
                    tr.Load(rtfMemoryStream, DataFormats.Rtf);
                }
                // Repairs run after loading because they rebuild values that the WPF RTF reader
                // loses: line spacing, first-line indents and inline font sizes.
                this.m_RichTextBox.Document = FixBadRtfConversion(rtfIn,this.m_RichTextBox.Document,0);
                
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        #region Line Spacing Stuffs
        /// <summary>
        /// Very specific algorithm for fixing the font size of
        /// a Power Point rtf that got sent through our conversion.
        /// DOES NOT WORK FOR ANY OTHER KIND OF rtf CONVERSION
        /// </summary>
        public void FixPowerPointFontSize()
        {
            try
            {
                // Every inline, including those inside lists and nested blocks, is rescaled
                // exactly once; running this twice divides twice.
                foreach (Inline nextInline in getInlines(this.m_RichTextBox.Document))
                {
                    FontFamily family = nextInline.FontFamily;
                    double baseline = family.Baseline;
                    // Divides the size by the family's baseline ratio. For example, size 18 with a
                    // baseline of 0.9 becomes 20.
                    double fontSize = (nextInline.FontSize) / baseline;
                    nextInline.FontSize = fontSize;
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Gets a list of inlines from a flow document, including paragraphs, lists and tables.
        /// </summary>
        /// <param name="theDocument">The flow document that contains the inlines.</param>
        /// <returns></returns>
        public static List<Inline> getInlines(FlowDocument theDocument)
        {
            List<Inline> inlines = new List<Inline>();
            // Only direct inlines and blocks are visited here; nested blocks and list items are
            // handled by getInlinesHelper.
            foreach (TextElement nextElement in LogicalTreeHelper.GetChildren(theDocument))
                if (nextElement is Inline)
                    inlines.Add(nextElement as Inline);
                else if (nextElement is Block)
                    getInlinesHelper(nextElement, ref inlines);
            return inlines;
        }


        /// <summary>
        /// Recurses through blocks and list items but not into an Inline's own children, so the
        /// runs inside a Span are not returned separately.
        /// </summary>
        private static void getInlinesHelper(TextElement theElement, ref List<Inline> theList)
        {

            foreach (var theChild in LogicalTreeHelper.GetChildren(theElement))
            {
                if (theChild is TextElement)
                {
                    TextElement theChildElement = (TextElement)theChild;
                    if (theChildElement is Inline)
                    {
                        // The inline is added as a whole; its child inlines stay inside it.
                        theList.Add(theChildElement as Inline);
                    }
                    else if (theChildElement is Block || theChildElement is ListItem)
                    {
                        getInlinesHelper(theChildElement, ref theList);
                    }
                   
                }
            }
        }

        /// <summary>
        /// Gets a list of paragraphs from the given flow document, including those in lists
        /// </summary>
        /// <param name="theDocument"></param>
        /// <returns></returns>
        public static List<Paragraph> getParagraphs(FlowDocument theDocument)
        {
            List<Paragraph> paragraphs = new List<Paragraph>();
            // Only top-level paragraphs and lists are collected. Paragraphs inside sections or
            // tables are not included, so indexes here count only those.
            foreach (Block nextElement in LogicalTreeHelper.GetChildren(theDocument))
                if (nextElement is Paragraph)
                    paragraphs.Add(nextElement as Paragraph);
                else if (nextElement is List)
                    getParagraphHelper(nextElement as List,ref paragraphs);
            return paragraphs;
           
        }

        /// <summary>
        /// Walks nested lists depth first in document order. This order must match the order of
        /// \par tags in the RTF, because callers pair the two by index.
        /// </summary>
        private static void getParagraphHelper(List theList, ref List<Paragraph> paragraphList)
        {
           
            foreach (ListItem item in theList.ListItems)
            {
                // Side effect: every list item visited here gets a 1-unit border thickness.
                item.BorderThickness = new Thickness(1,1,1,1);
                foreach (Block nextElement in item.Blocks)
                    if (nextElement is Paragraph)
                        paragraphList.Add(nextElement as Paragraph);
                    else if (nextElement is List)
                        getParagraphHelper(nextElement as List, ref paragraphList);
            }
        }
        /// <summary>
        /// Take the RTF string and a flow document, and parse out the paragraphs
        /// from the RTF to determine the correct line spacing values, to set
        /// those values in the \sl tags corresponding to the paragraphs of the flow document.
        /// </summary>
        /// <param name="richText"></param>
        /// <param name="theDoc"></param>
        /// <param name="startingParagraph">Start paragraph of the flow doc corresponding to first one after existing content to paste into</param>
        public static void FixLineSpacing(ref string richText, FlowDocument theDoc, int startingParagraph)
        { 
            // A document with no \sl or \slmult tag needs no change, so the text is returned
            // untouched.
            if (richText == null || !richText.Contains(@"\sl")) //Look for \sl and \slmult
                return;

            int lineInfoIndex = 0;
            List<Paragraph> paragraphs = new List<Paragraph>();

            //Fill the paragraphs list by going through the doc element children, getting paragraphs, lists, and getting items from the lists
            foreach (var theChild in theDoc.Blocks)
            {
                if (theChild is Paragraph)
                {
                    paragraphs.Add(theChild as Paragraph);
                }
                else if (theChild is List)
                {   
                    getParagraphHelper(theChild as List, ref paragraphs);
                }
                else if (theChild is BlockUIContainer)
                {
                    // A placeholder keeps the paragraph indexes in step with the \par count,
                    // because a UI container still ends with a \par in the RTF.
                    paragraphs.Add(new Paragraph());
                }
            }

            // Starts one before the target, because the index is advanced before the first use.
            int paragraphIndex = startingParagraph - 1;
            while (lineInfoIndex >= 0 && richText.IndexOf("\\par", lineInfoIndex) > 0)
            {
                // This is just to make sure the startindex isn't on a \par that's really part of the \pard.
                if (richText[richText.IndexOf("\\par", lineInfoIndex) - 1] == '\\' || richText[richText.IndexOf("\\par", lineInfoIndex) + 4] == 'd')
                {
                    lineInfoIndex = richText.IndexOf("\\par", lineInfoIndex) + 3;
                    continue;
                }
                paragraphIndex++; //Assumption is that each \par is a new paragraph.
                // When the next \par comes before the next \sl, this paragraph has no spacing tag.
                // The search moves on, so the tag is not credited to the wrong paragraph.
                if (richText.IndexOf("\\par", lineInfoIndex) < richText.IndexOf("\\sl", lineInfoIndex)) //Make sure we're not skipping a tag we need
                {
                    lineInfoIndex = richText.IndexOf("\\par", lineInfoIndex) + 3;
                    continue;
                }
                while ((lineInfoIndex = richText.IndexOf("\\sl", lineInfoIndex)) >= 0) //Look for \sl and \slmult tags after the \par
                {
                    // Skip escaped tags
                    if (richText[lineInfoIndex - 1] == '\\')
                    {
                        lineInfoIndex++;
                        continue;
                    }
                    int tagLength = 0, potLength = 0;
                    bool canParse = false;
                    // "\slmult" is 7 characters long, so offset 7 is its numeric argument. It is
                    // set to 1, which means the \sl value is read as 240ths of a line.
                    if (richText[lineInfoIndex + 3] == 'm')
                    {
                        richText = richText.Remove(lineInfoIndex + 7, 1);
                        richText = richText.Insert(lineInfoIndex + 7, "1");
                        lineInfoIndex += 7;
                    }
                    else
                    {
                        if (lineInfoIndex > 0)
                        { 
                            // The tag ends at the next backslash or the next space, whichever
                            // comes first.
                            tagLength = richText.IndexOf("\\", lineInfoIndex + 1) - lineInfoIndex;
                            if (tagLength < 0 || ((richText.IndexOf(" ", lineInfoIndex + 1) > 0 && richText.IndexOf(" ", lineInfoIndex + 1) - lineInfoIndex < tagLength)))
                                tagLength = richText.IndexOf(" ", lineInfoIndex + 1) - lineInfoIndex;


                            // The digits start after the 3 characters of "\sl". Text that is not
                            // numeric leaves the tag unchanged.
                            if (int.TryParse(richText.Substring(lineInfoIndex + 3, tagLength - 3), out potLength))
                            {
                                canParse = true;
                            }
                        }
                        else
                            return;
                        if (canParse)
                        {
                            // The old number is removed and replaced by one derived from the
                            // paragraph's own spacing in the flow document.
                            richText = richText.Remove(lineInfoIndex + 3, tagLength - 3);
                            if (double.IsNaN(paragraphs[paragraphIndex].LineHeight) || getLineSpacingMultiplier(paragraphs[paragraphIndex]) == LineSpacing.One)
                            {
                                // 240 is single spacing in 240ths of a line; 360 is one and a half
                                // and 480 is double.
                                richText = richText.Insert(lineInfoIndex + 3, "240");
                            }
                            else if (getLineSpacingMultiplier(paragraphs[paragraphIndex]) == LineSpacing.OnePointFive)
                            {
                                richText = richText.Insert(lineInfoIndex + 3, "360");
                            }
                            else if (getLineSpacingMultiplier(paragraphs[paragraphIndex]) == LineSpacing.Two)
                            {
                                richText = richText.Insert(lineInfoIndex + 3, "480");
                            }
                            else
                            {
                                double correctLineHeight = paragraphs[paragraphIndex].LineHeight;
                                // Any other spacing is expressed relative to the tallest font in
                                // the paragraph. For example, a LineHeight of 30 with a font
                                // height of 20 gives 30 / 20 * 240 = 360.
                                correctLineHeight = correctLineHeight / getMaxFontHeightFromParagraph(paragraphs[paragraphIndex]);
                                correctLineHeight *= 240;
                                richText = richText.Insert(lineInfoIndex + 3, ((int)correctLineHeight).ToString());
                            }
                        }
                        // Moves past the rewritten number, then returns to searching for the next
                        // \par.
                        lineInfoIndex += potLength.ToString().Length;
                        break;
                    }
                }
            }
        }


        /// <summary>
        /// Given a paragraph, finds the line spacing multiplier.  If the line height is not a multiple of 1.4, 1.8 or 2 it can't determine.
        /// </summary>
        /// <param name="par"></param>
        /// <returns></returns>
        [CLSCompliant(false)]
        public static LineSpacing getLineSpacingMultiplier(Paragraph par)
        {
            return getLineSpacingMultiplier(par, false);
        }

        /// <summary>
        /// Given a paragraph, finds the line spacing multiplier.  If the line height is not a multiple of 1.4, 1.8 or 2 it can't determine.
        /// </summary>
        /// <param name="par"></param>
        /// <returns></returns>
        static LineSpacing getLineSpacingMultiplier(Paragraph par, bool IgnoreList)
        {
            try
            {
                if (par == null)
                    return LineSpacing.Undefined;
                double lineHeight = par.LineHeight;
                // NaN means Auto line height, which counts as single spacing.
                if (lineHeight == Double.NaN || lineHeight.Equals(Double.NaN))
                {
                    return LineSpacing.One;
                }
                double fontHeight = getMaxFontHeightFromParagraph(par);

                double lstHeight = 0;
                // Every item except the last in a list is also measured against the list's own
                // font height, because the list marker can be taller than the text.
                if (!IgnoreList && (par.Parent is ListItem) && ((ListItem)par.Parent).List.ListItems.LastListItem != par.Parent)
                {
                    lstHeight = GetHeightFromElement(((ListItem)par.Parent).List);
                    if (lstHeight > fontHeight)
                    {
                        fontHeight = lstHeight;
                    }
                }
                // The cut-offs are 1.4 and 1.8 times the single-line height. With a height of 20,
                // a LineHeight of 27 reads as One, 30 as OnePointFive and 40 as Two.
                if (lineHeight < fontHeight * 1.4)
                    return LineSpacing.One;
                else if (lineHeight < fontHeight * 1.8)
                    return LineSpacing.OnePointFive;
                else
                    return LineSpacing.Two;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return LineSpacing.Undefined;
            }
        }

        /// <summary>
        /// Determines the single spaced line height based on paragraph contents.  Empty paragraphs are measured with a run that has the paragraph's font size and family.
        /// </summary>
        /// <param name="p"></param>
        /// <returns></returns>
        private static double getMaxFontHeightFromParagraph(Paragraph p)
        {
            // -1 is returned when no inline could be measured.
            double maxDouble = -1;
            if (p.Inlines.Count == 0)
            {
                try
                {
                    // An empty paragraph is measured with a throwaway run that carries the
                    // paragraph's size and family.
                    Run run = new Run();
                    run.FontSize = p.FontSize;
                    run.FontFamily = p.FontFamily;
                    return GetHeightFromElement(run);
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                    // A fixed fallback height is used when the measurement fails.
                    return 32.78;
                }
            }
            else
            {
                try
                {
                    // Only top-level inlines are measured; children of a Span are covered through
                    // the Span's inherited values.
                    foreach (Inline i in p.Inlines)
                    {
                        double height = GetHeightFromElement(i);
                        if (height > maxDouble)
                        {
                            maxDouble = height;
                        }
                    }
                }
                catch(Exception ex)
                {
                    Log.WriteException(ex);
                }

                return maxDouble;

            }
        }

        /// <summary>
        /// Gets the maximum single spaced line height of a TextElement (Inline, Paragraph, List)
        /// </summary>
        /// <param name="element"></param>
        /// <returns></returns>
        public static double GetHeightFromElement(System.Windows.Documents.TextElement element)
        {
            // Paragraphs are measured by their contents rather than by their own font properties.
            if (element is Paragraph)
                return getMaxFontHeightFromParagraph(element as Paragraph);
            double fontSize = -1; //the font size of the inline
            // -1 marks a size that could not be read, and is then returned without scaling.
            if (element.GetValue(Control.FontSizeProperty) is double)
                fontSize = (double)element.GetValue(Control.FontSizeProperty);

            if (element.GetValue(Control.FontFamilyProperty) is FontFamily)
            {
                Typeface tf = new Typeface(element.GetValue(TextBox.FontFamilyProperty).ToString());
                GlyphTypeface gtf;
                // The font size is multiplied by the glyph typeface's height ratio. For example,
                // 16 with a ratio of 1.15 gives 18.4. If the face cannot be resolved, the raw size
                // is kept.
                tf.TryGetGlyphTypeface(out gtf);
                if(gtf != null && fontSize != -1)
                    fontSize *= gtf.Height;
            }
            return fontSize;
        }

        public static FlowDocument FixBadRtfConversion(string richText, FlowDocument theDoc, int startParagraph)
        {
            return FixBadRtfConversion(richText, theDoc, startParagraph, false);
        }

        public static FlowDocument FixBadRtfConversion(string richText, FlowDocument theDoc, int startParagraph, bool startsInExistingPar)
        {
            // getInlines is materialised as a list first, so replacing a Span with a Run below
            // does not disturb the enumeration.
            foreach (var theInline in getInlines(theDoc))
            {
                // fixing issue in CEN-2011 where some text disappears, as of 2.3.4
                theInline.FontSize = theInline.FontSize + 0.01;

                // Only a Span that wraps exactly one Run is flattened into a Run; other spans are
                // left as they are.
                if (theInline is Span && ((Span)theInline).Inlines.Count == 1 && ((Span)theInline).Inlines.FirstInline is Run)
                {
                    try
                    {
                        string inlineText = FlowDocumentHelper.GetText(theInline);
                        if (inlineText.Length > 0)
                        {
                            // Leading or trailing whitespace needs xml:space="preserve", or
                            // XamlReader would trim it when the Run is rebuilt.
                            bool includesSpace = char.IsWhiteSpace(inlineText[0]) || char.IsWhiteSpace(inlineText[inlineText.Length - 1]);
                            string inlineXaml = XamlWriter.Save(theInline);

                            // Xaml writer will add "xml:space=preserve" on its own, so in this case we make no change
                            if (includesSpace && inlineXaml.Contains("xml:space=\"preserve\""))
                            {
                                includesSpace = false;
                            }

                            // This drops the 5 characters "<Span" at the front and "Span>" at the
                            // end, then closes with "Run>". The result is "<Run
                            // ...attributes...>text</Run>". It depends on the saved Span ending
                            // with an explicit closing tag.
                            inlineXaml = "<Run" + (includesSpace ? " xml:space=\"preserve\"" : "") + inlineXaml.Remove(inlineXaml.Length - 5).Substring(5) + "Run>";

                            // the swap is necessary because when the ifx is constructed from the string it's no longer a Span, but a Run, and the DecorationProperties are the same
                            inlineXaml = inlineXaml.Replace("<Span.TextDecorations>", "<Run.TextDecorations>");
                            inlineXaml = inlineXaml.Replace("</Span.TextDecorations>", "</Run.TextDecorations>");

                            using (MemoryStream stream = new MemoryStream(Encoding.UTF8.GetBytes(inlineXaml)))
                            {
                                Run newInline = XamlReader.Load(stream) as Run;
                                if (newInline != null)
                                {
                                    // The size is copied back in case the saved XAML did not carry
                                    // the locally bumped size.
                                    newInline.FontSize = theInline.FontSize;

                                    // move everything over and remove the old span
                                    theInline.SiblingInlines.InsertAfter(theInline, newInline);
                                    newInline.SiblingInlines.Remove(theInline);

                                }
                                else
                                {
                                    Log.WriteError("Failed to convert Span to Run");
                                }
                            }
                            
                            
                        }

                    }
                    catch (Exception ex)
                    {
                        Log.WriteException(ex);
                    }
                }
            }

            // Without a negative first indent, spacing, right indent or list text tag there is
            // nothing left to repair, so the document is returned as is.
            if (richText == null || (!richText.Contains(@"\fi-") && !richText.Contains(@"\sl") && !richText.Contains(@"\ri") && !richText.Contains(@"\pntext"))) //Look for \par, \sl and \fi tags 
                return theDoc;

            // Each entry is {paragraph index, value}. Entries are added in increasing paragraph
            // order, and the apply loop below relies on that order.
            List<double[]> firstIndents = new List<double[]>();
            List<double[]> lineSpacing = new List<double[]>();
            int firstIndentValue = 0;
            int lineSpacingValue = 0;
            int paragraph = startParagraph;
            int i = 0;
            // Every \par occurrence is visited, including \pard and other words that start with
            // "par". Each branch decides whether it is a real paragraph break.
            while ((i = richText.IndexOf("\\par", i)) >= 0)
            {
                // trick to ignore escaped \par if it has a backslash before it
                if (i > 0 && richText[i - 1] == '\\')
                {
                    // Ignore one and go back to the loop
                    i++;
                    continue;
                }

                // if the next chars after \par aren't numbers, thats a new paragraph
                char charnext = i + 4 < richText.Length ? richText[i + 4] : ' ';
                // \pard resets paragraph formatting. Indent and spacing go back to 0, and an entry
                // already recorded for the current paragraph is dropped because the reset
                // overrides it.
                if (charnext == 'd')
                {
                    firstIndentValue = 0;
                    lineSpacingValue = 0;
                    i += 4;
                    if(firstIndents.Count > 0 && firstIndents[firstIndents.Count - 1][0] == paragraph)
                        firstIndents.RemoveAt(firstIndents.Count-1);
                    if (lineSpacing.Count > 0 && lineSpacing[lineSpacing.Count - 1][0] == paragraph)
                        lineSpacing.RemoveAt(lineSpacing.Count - 1);
                }
                else if (Char.IsLetterOrDigit(charnext))
                {
                    // It's a control word, step over it
                    i++;
                    continue;
                }
                else
                    paragraph++; //Assumption is that each \par is a new paragraph. (InlineUIContainers prevent this from being true in all cases)

                // calculate the length of the relevant piece of text
                int length = richText.IndexOf("\\par", i + 1) - i;
                while (length > 0 && richText[i + length - 1] == '\\') // ignore escaped \par (or backslash followed by a control word)
                    length = richText.IndexOf("\\par", i + length + 1) - i;
                if (length < 0)
                    length = richText.Length - i - 1;

                // A \fi found after an escaping backslash is skipped, and the search continues
                // within the same segment.
                int fiindex = richText.IndexOf("\\fi", i, length);
                while (fiindex > 0 && richText[fiindex - 1] == '\\') // ignore escaped \fi (or backslash followed by a control word)
                    fiindex = richText.IndexOf("\\fi", fiindex + 1, length - (fiindex - i));
                int fiparsed = 0;
                bool doprint = false;
                if (fiindex > 0)
                {
                    int tagLengthfi = richText.IndexOf("\\", fiindex + 1) - fiindex;
                    if (tagLengthfi < 0 || ((richText.IndexOf(" ", fiindex + 1) > 0 && richText.IndexOf(" ", fiindex + 1) - fiindex < tagLengthfi)))
                        tagLengthfi = richText.IndexOf(" ", fiindex + 1) - fiindex;
                    // The \fi argument is in twips; the substring after the 3 characters of "\fi"
                    // is parsed.
                    if (int.TryParse(richText.Substring(fiindex + 3, tagLengthfi - 3), out fiparsed))
                    {
                        doprint = true;
                    }
                }

                //Look for sl and slmult tags after the \par

                int slindex = richText.IndexOf("\\sl", i, length);
                while (slindex > 0 && richText[slindex - 1] == '\\') // ignore escaped \sl (or backslash followed by a control word)
                    slindex = richText.IndexOf("\\sl", slindex + 1, length - (slindex - i));
               
                int lineParsed = 0;
                bool slprint = false;
                if (slindex > 0 && richText[slindex + 3] == 'm')
                    slindex = richText.IndexOf("\\sl", slindex + 7, length - (slindex + 7 - i));
                if (slindex > 0)
                {
                    int tagLengthsl = richText.IndexOf("\\", slindex + 1) - slindex;
                    if (tagLengthsl < 0 || ((richText.IndexOf(" ", slindex + 1) > 0 && richText.IndexOf(" ", slindex + 1) - slindex < tagLengthsl)))
                        tagLengthsl = richText.IndexOf(" ", slindex + 1) - slindex;
                    if (int.TryParse(richText.Substring(slindex + 3, tagLengthsl - 3), out lineParsed))
                    {
                        slprint = true;
                    }
                }
                
                // A negative indent carries on to following paragraphs until a \pard resets it,
                // even when they have no \fi of their own.
                if (doprint || firstIndentValue < 0)
                {
                    // When pasting into an existing paragraph, that paragraph keeps its own
                    // first-line indent.
                    if (!startsInExistingPar || paragraph != startParagraph)
                    {
                        if (doprint)
                            firstIndentValue = fiparsed;
                        firstIndents.Add(new double[] { paragraph, firstIndentValue });
                    }
                }
                // A positive spacing value also carries on until \pard, in the same way as the
                // indent.
                if (slprint || lineSpacingValue > 0)
                {
                    if (slprint)
                        lineSpacingValue = lineParsed;
                    lineSpacing.Add(new double[] { paragraph, lineSpacingValue });
                }
                i += length;
            }

            if (firstIndents.Count > 0 || lineSpacing.Count > 0)
            {
                // The recorded indexes count every \par from the start, so document paragraphs are
                // counted from 0 in the order getParagraphs returns them.
                paragraph = 0;
                List<Paragraph> paragraphs = getParagraphs(theDoc);
                foreach (Paragraph p in paragraphs)
                {
                    // Entries whose paragraph has already been passed are discarded, so the head
                    // of the list is never stale.
                    if (firstIndents.Count > 0 && paragraph > firstIndents[0][0]) //Make sure we don't skip one
                    {
                        firstIndents.RemoveAt(0);
                    }
                    if (lineSpacing.Count > 0 && paragraph > lineSpacing[0][0]) //Make sure we don't skip one
                    {
                        lineSpacing.RemoveAt(0);
                    }
                    if (firstIndents.Count > 0 && paragraph == firstIndents[0][0]) //When there is a \par set and a \fi-# for a specific assumed paragraph, set the corresponding object to have the first-line indent
                    //Need to convert twips to the document's units
                    {
                        // Indents are applied only to top-level, non-empty paragraphs; paragraphs
                        // inside lists keep their list layout.
                        if (theDoc.Blocks.Contains(p) && !String.IsNullOrEmpty((new TextRange(p.ContentStart, p.ContentEnd)).Text))
                        {
                            // Twips are converted to device-independent units: 1440 per inch
                            // divided by 96 per inch is 15. For example, \fi-360 becomes -24.
                            p.TextIndent = firstIndents[0][1] / 15.0;

                            // Outside of lists the first line may not be indented to the left of the paragraph's margin.
                            if (!(p.Parent is ListItem))
                            {
                                var m = p.Margin;
                                if (m.Left + p.TextIndent < 0)
                                {
                                    Log.WriteFormatted("FixBadRtfConversion", "Fixing negative text indent: setting margin + textindent = 0");
                                    // The indent is clamped so the first line starts no further
                                    // left than the page edge. A left margin of 10 with an indent
                                    // of -24 gives an indent of -10.
                                    p.TextIndent = -1 * p.Margin.Left;
                                }
                            }
                        }
                        firstIndents.RemoveAt(0);
                    }
                    if (lineSpacing.Count > 0 && paragraph == lineSpacing[0][0]) 
                    {
                        //When there is a \par set and a \sl#\slmult# for a specific assumed paragraph, set the line spacing
                        if (lineSpacing[0][1] == 240)
                        {
                            // 240ths of a line equal to 240 is single spacing, so Auto is used.
                            p.LineHeight = double.NaN;
                        }
                        else
                        {
                            double choice = lineSpacing[0][1];
                            if (choice > 0) //choice > 0 means 240ths of a line 240 = regular spacing, so use percent
                            {
                                // A positive value scales the single-line height. For example, 360
                                // with a font height of 20 gives 30.
                                p.LineHeight = getMaxFontHeightFromParagraph(p) * (choice / 240.0);
                            }
                            else
                            {
                                // A negative \sl is an exact height in twips. For example, -480
                                // gives 32.
                                p.LineHeight = Math.Abs(choice)/15.0; //Convert in points just like the font size is converted
                            }

                        }
                        lineSpacing.RemoveAt(0);
                    }
                    paragraph++;
                }
            }
            return theDoc;
        }
        #endregion

        #region RTFListFix
        /// <summary>
        /// This method will basically fix a bad rtf to xaml conversion, and correctly convert 
        /// the list back to a valid flowdocument.  It mostly fixes the Font[Size/Family/Weight/Style]Properties
        /// of the list because of the way Words clumsily applies paragraph and textelement properties.
        /// </summary>
        /// <param name="range"></param>
        /// <param name="rtf"></param>
        /// <returns></returns>
        public static FlowDocument FixListFontProperties(TextRange range, string rtf){
            if (range == null)
            {
                Log.WriteError("Textrange was null in FixListFontProperties: returning empty FlowDocument.");
                return new FlowDocument();
            }
            List<RTFList> rtfLists = new List<RTFList>();
            ParsedLists pLists = null;
            try
            {
                // If parsing fails, an empty ParsedLists is used, so every list below receives
                // null font properties.
                pLists = RTFParser.ParseRTF(rtf, out rtfLists);
            }
            catch (Exception ex)
            {
                pLists = new ParsedLists();
                Log.WriteException(ex);
            }
            // Numbered lists that continue one another are merged first, so the list count below
            // matches the RTF's list count more closely.
            CombineNumberedLists(range);
            List<List> list = GetFirstOrderLists(range);
            bool recalculate = false;
            // When the WPF lists and the RTF lists differ in number, the bullet count is taken as
            // correct, and a mismatch in numbered lists triggers renumbering below.
            if (rtfLists != null && list != null && rtfLists.Count != list.Count)
            {
                int numN = 0;
                int numB = 0;
                int correctN = 0;
                int correctB = 0;
                foreach (List l in list)
                {
                    if (FlowDocumentHelper.IsBulletted(l))
                        numB += 1;
                    else
                        numN += 1;
                }
                correctB = numB;
                correctN = rtfLists.Count - correctB;
                if (numN != correctN)
                    recalculate = true;
                
            }
            int j = 0;
            foreach (List i in list)
            {
                // Tag holds the nesting level: 0 for a top-level list, and one more for each level
                // down.
                i.Tag = 0;
                if (FlowDocumentHelper.IsBulletted(i))
                {
                    FixCombinedBullets(i);
                }

                List<List> innerItems = FlowDocumentHelper.RecursiveGetAllLists(i.ListItems.FirstListItem, null);

                for (int inner = 0; inner < innerItems.Count; inner++)
                {
                    List l = innerItems[inner];
                    // listFormats is consumed in the order nested lists are visited. j is shared
                    // across all top-level lists and must advance once per list.
                    RTFListFont getProps = j < pLists.listFormats.Count ? pLists.listFormats[j] : null;
                    if (getProps != null && getProps.is51 == true && getProps.isBullets == true)
                    {
                        // Formats are skipped until one matches this list's level and its bullet
                        // or number type. If a numbered format turns up for a bulleted list, that
                        // is logged, j is stepped back and the search stops.
                        while (getProps != null && l != null && l.Tag != null && (getProps.ListLevel < (int)l.Tag || getProps.isBullets != FlowDocumentHelper.IsBulletted(l)))
                        {
                            ++j;
                            getProps = j < pLists.listFormats.Count ? pLists.listFormats[j] : null;
                            if (getProps != null && getProps.isBullets == false && FlowDocumentHelper.IsBulletted(l) == true)
                            {
                                Log.WriteError(string.Format("Error in FixListFontProperties: is51:{0} isBullets:{1}", getProps.is51, getProps.isBullets));
                                getProps = null;
                                j--;
                                break;
                            }
                        }
                    }
                    FixListFontProperties(l, getProps);
                    ++j;
                }
                    // Only these marker styles get the font-size margin adjustment.
                    if (i.MarkerStyle == TextMarkerStyle.Decimal ||
                        i.MarkerStyle == TextMarkerStyle.Disc || i.MarkerStyle == TextMarkerStyle.UpperLatin || i.MarkerStyle == TextMarkerStyle.UpperRoman || i.MarkerStyle == TextMarkerStyle.LowerRoman)
                        FixListMarginForFontSize(i, i.FontSize);
               
            }
            
            if (recalculate && list.Count > 0)
            {
                
                Block adjustStart = null;
                foreach (List i in list)
                {
                    if (FlowDocumentHelper.IsNumbered(i))
                    {

                        adjustStart = i;
                        break;
                    }
                }
                if (adjustStart != null)
                {
                    Block subList = adjustStart.NextBlock;
                    bool bullet = false;
                    // Numbering restarts at 1 for a numbered list until a run of bullets is seen.
                    // After that, the next numbered list continues from where the previous
                    // numbered list stopped.
                    int startIndex = 1;
                    while (subList != null)
                    {
                        // Only blocks that start inside the pasted range are rearranged.
                        if (range.Contains(subList.ContentStart))
                        {
                            // A single-item numbered list that directly follows is merged into the
                            // current numbered list. A paragraph between it and a following list
                            // is pulled into its last item first.
                            if (!bullet && subList is List && FlowDocumentHelper.IsNumbered((List)subList) && ((List)subList).ListItems.Count == 1)
                            {
                                if (subList.NextBlock is Paragraph && subList.NextBlock.NextBlock is List)
                                {
                                    Block movedParagraph = subList.NextBlock;
                                    subList.SiblingBlocks.Remove(movedParagraph);
                                    ((List)subList).ListItems.LastListItem.Blocks.Add(movedParagraph);

                                }
                                FlowDocumentHelper.Absorb((List)adjustStart, (List)subList);
                                subList = adjustStart.NextBlock;
                            }
                            else if (bullet && subList is List && FlowDocumentHelper.IsNumbered((List)subList))
                            {
                                adjustStart = subList;
                                ((List)adjustStart).StartIndex = startIndex;
                                subList = subList.NextBlock;
                                bullet = false;
                                startIndex = 1;
                            }
                            else if (subList is List && FlowDocumentHelper.IsBulletted((List)subList) && (subList.NextBlock is List || subList.NextBlock is Paragraph))
                            {
                                bullet = true;
                                // Numbering resumes after the current list. For example,
                                // StartIndex 1 with 3 items gives 4.
                                startIndex = ((List)adjustStart).StartIndex + ((List)adjustStart).ListItems.Count;
                                subList = subList.NextBlock;
                            }
                            else if (!bullet && subList is Paragraph && subList.NextBlock is List)
                            {
                                adjustStart = subList.NextBlock;
                                subList = adjustStart.NextBlock;
                            }
                            else
                            {
                                subList = subList.NextBlock;
                            }
                        }
                        else
                        {
                            subList = null;
                        }


                    }
                }
                
            }

            // The whole document containing the range is returned, not just the range.
            return FlowDocumentHelper.GetDocument(range.Start);
        }

        /// <summary>
        /// Reapplies each paragraph's spacing after a font change, working out the multiplier
        /// without the list's height so the new font size decides it.
        /// </summary>
        private static void SetLineSpacing(List list)
        {
            List<Paragraph> paragraphs = new List<Paragraph>();
            foreach (var item in list.ListItems)
                paragraphs.AddRange(item.Blocks.OfType<Paragraph>());
            foreach (var p in paragraphs)
            {
                SetLineSpacing(getLineSpacingMultiplier(p, true), p);
            }
        }

        [CLSCompliant(false)]
        public static double SetLineSpacing(LineSpacing lineSpacing, Paragraph p)
        {
            double height = -1;
            double fontSize = GetHeightFromElement(p);
            if (fontSize > height)
                height = fontSize;

            double listHeight = -1;
            if (p.Parent is ListItem)
            {
                ListItem li = p.Parent as ListItem;
                // The list's height counts for every item except the last one, unless list
                // navigation finds an item after that last one.
                if (!(li.List.ListItems.LastListItem == li) || li.List.ListItems.FirstListItem == li || (li.List.ListItems.LastListItem == li && FlowDocumentHelper.ListCrawler_NextListItem(li) != null))
                {
                    listHeight = GetHeightFromElement(((ListItem)p.Parent).List);
                    if (listHeight > height)
                        height = listHeight + 3; //Could have to use fontsize of list or parent item, there's no way to check here.

                }
            }
            // Single spacing goes back to Auto, unless the list's height is larger than the
            // text's.
            if (lineSpacing == LineSpacing.One && listHeight <= fontSize)
            {
                height = double.NaN;

            }
            else if (lineSpacing == LineSpacing.OnePointFive)
            {
                height = height * 1.5;
            }
            else if (lineSpacing == LineSpacing.Two)
            {
                height = height * 2;
            }
            // The multiplied height is stored as a local value and returned to the caller.
            p.SetValue(Block.LineHeightProperty, height);
            return height;
        }
        /// <summary>
        /// Merges numbered lists that continue each other's numbering, and moves deeper numbered
        /// lists under the last item of the shallower one.
        /// </summary>
        private static void CombineNumberedLists(TextRange range)
        {
            List<List> lists = GetFirstOrderLists(range);

            List activeList = null; //this is the current list we're checking against

            Block sublist = null; //this is to keep track of the list inside(within a single block)

            foreach (List list in lists)
            {
                if (FlowDocumentHelper.IsNumbered(list))
                {
                    
                    // After a nested list has been handled, only the block that directly follows
                    // is followed up. Tracking restarts with no active list.
                    if (sublist != null && sublist != list)
                    {
                        //Restarting after we find a nested list: continue with the next numbered list
                        //rather than the beginning of lists because we already have the info on all the other numbered lists in this block

                        sublist = list.NextBlock;
                        activeList = null;
                        continue;
                    }
                     sublist = list.NextBlock;

                    // SetTag assigns the list's level, which the depth comparisons below use.
                    FlowDocumentHelper.SetTag(list);
                    
                    if (activeList != null)
                    {

                        // These are variations on the same test case.  It tests to see whether the next block is a valid tagged list, and or if it's tags resume the current list
                        if ((list.Tag != null && (activeList.Tag != null && ((list.PreviousBlock == activeList) || ((int)list.Tag != 0 && (int)list.Tag == (int)activeList.Tag))) && list.StartIndex != 1 && list.StartIndex == activeList.ListItems.Count + 1)
                        )
                        {
                            FlowDocumentHelper.Absorb(activeList, list);
                            
                            //active list is the same, we're just skipping this list and it's items, so we continue marching through the numbered lists
                            continue;

                        }
                        else if (list.Tag != null && activeList.Tag != null && (int)list.Tag > (int)activeList.Tag)
                        {
                            //We have a "deeper" list, an item should exist in the active list, so put this in a sublist
                            //To find the item, we'll just do list.parent.parent.ListItems.Last as it will all be done hierarchically
                            
                            BlockCollection bc = list.SiblingBlocks;
                            // The list is removed from its siblings first, because an element can
                            // have only one parent.
                            bc.Remove(list);
                            activeList.ListItems.LastListItem.Blocks.Add(list);
                            activeList = list;
                        }
                        else if (list.Tag != null && activeList.Tag != null && (int)list.Tag < (int)activeList.Tag)
                        {
                            //We went to "shallower" list, let's back track and find that list

                            List subpar = activeList;
                            // The search climbs through parent list items until it reaches a list
                            // at the same level, or stops at the document.
                            while(subpar != null && (int)subpar.Tag != (int)list.Tag)
                            {
                                DependencyObject par = LogicalTreeHelper.GetParent(subpar);
                                while(par != null && !(par is FlowDocument))
                                {
                                    if (par is ListItem)
                                    {
                                        subpar = ((ListItem)par).List;
                                        break;
                                    }
                                    par = LogicalTreeHelper.GetParent(par);
                                
                                }
                                if(par == null || par is FlowDocument)
                                    break;
                                
                                
                            }
                            // A continuation is merged into that ancestor list; otherwise this
                            // list becomes the new active one.
                            if (list.StartIndex != 1 && list.StartIndex == subpar.ListItems.Count +1)
                            {
                                FlowDocumentHelper.Absorb(subpar, list);
                                activeList = subpar; //if it's the same list(ie list has StartIndex == 1 and it's the lowest one) then it will just be the same
                            }
                            else
                                activeList = list;
                                
                        }
                        else
                            activeList = list;
                        // The equal ones work out trivially... it's already the same list, but shouldn't ever happen because numbered levels are tagged so no two activeLists would have the same tag
                    }
                    else
                        activeList = list;
                    
                }
                else
                {
                    // A bulleted list breaks any numbered run, so tracking starts over.
                    activeList = null;
                    sublist = null;
                }
            }
        }

        /// <summary>
        /// Undo a bad RTF to XAML conversion
        /// </summary>
        /// <param name="list"></param>
        /// <returns></returns>
        public static bool FixCombinedBullets(List list)
        {
            bool recursed = false;
            if (list == null)
                return false;
            // A snapshot is taken so items can be removed while looping. After a removal, count is
            // decremented so the item that shifted into this slot is checked next.
            List<ListItem> lis = list.ListItems.ToList<ListItem>();

            for (int count = 1; count < lis.Count; count++)
            {
                ListItem item = lis[count];
                ListItem previous = lis[count - 1];

                // An item indented further than the one before it belongs in a child list under
                // that previous item.
                if (item.Margin.Left > previous.Margin.Left)
                {
                    List childList = null;

                    foreach (Block b in previous.Blocks)
                    {
                        if (b is List)
                        {
                            childList = b as List;
                            break;
                        }
                    }
                    if (childList == null)
                    {
                        // If the previous item has no child list yet, a clone of this list's
                        // format is created one level deeper.
                        childList = FlowDocumentHelper.CloneList(list);

                        int tagvalue = 0;
                        if (list.Tag != null)
                            tagvalue = (int)list.Tag;
                        tagvalue++;
                        childList.Tag = tagvalue; //get the level of children to keep encapsulation, although this is very unnecessary
                        previous.Blocks.Add(childList);

                    }
                    Thickness newMargin = item.Margin;
                    // The margin becomes relative to the new parent. For example, 72 - 36 = 36.
                    newMargin.Left = item.Margin.Left - previous.Margin.Left;
                    item.Margin = newMargin;

                    item.List.ListItems.Remove(item);
                    
                    // getting the item
                    
                    childList.ListItems.Add(FlowDocumentHelper.CloneItem(item));

                    lis.Remove(item);

                    // The child list is processed the same way, so deeper indents nest again.
                    FixCombinedBullets(childList);
                    count--;
                    recursed = true;
                }
                
            }
            return recursed;

        }
        /// <summary>
        /// This is an extremely specific algorithm to fix list typing conversions from powerpoint.
        /// You will encounter many hard coded values that work in power points format converter.
        /// </summary>
        /// <param name="list"></param>
        /// <param name="listformatinfo"></param>
        public static void FixConvertedPPListType(List list, ListFormatInfo listformatinfo)
        {
            if (list != null)
            {
                ListItemStyle itemstyle = null;
                if (listformatinfo != null && listformatinfo.ListItems.Count > 0)
                {
                    itemstyle = listformatinfo.ListItems.First();
                }
                else
                {
                    itemstyle = new ListItemStyle();
                }
                // The PowerPoint type and style are taken from the first item's style. With no
                // format info, a default ListItemStyle is used.
                ppBulletType bullettype= (ppBulletType)itemstyle.ListType;
                ppNumberedListStyle numbertype = (ppNumberedListStyle)itemstyle.ListStyle;

                FixConvertedPPListMarkerStyle(list, numbertype, bullettype);
            }
        }

        private static void FixConvertedPPListMarkerStyle(List numberedlist, ppNumberedListStyle itemstyle, ppBulletType bullettype)
        {
            if (numberedlist != null)
            {
                switch (itemstyle)
                {
                    case ppNumberedListStyle.ppBulletArabicPeriod:
                        if (bullettype == ppBulletType.ppBulletNumbered)
                            numberedlist.SetValue(List.MarkerStyleProperty, TextMarkerStyle.Decimal);
                        else
                            numberedlist.SetValue(List.MarkerStyleProperty, TextMarkerStyle.Disc);
                        break;
                    case ppNumberedListStyle.ppBulletRomanLCParenBoth:
                    case ppNumberedListStyle.ppBulletRomanLCParenRight:
                    case ppNumberedListStyle.ppBulletRomanLCPeriod:
                        numberedlist.SetValue(List.MarkerStyleProperty, TextMarkerStyle.LowerRoman);
                        break;
                    case ppNumberedListStyle.ppBulletRomanUCPeriod:
                    case ppNumberedListStyle.ppBulletRomanUCParenBoth:
                    case ppNumberedListStyle.ppBulletRomanUCParenRight:
                        numberedlist.SetValue(List.MarkerStyleProperty, TextMarkerStyle.UpperRoman);
                        break;
                    case ppNumberedListStyle.ppBulletAlphaLCPeriod:
                    case ppNumberedListStyle.ppBulletAlphaUCPeriod:
                    case ppNumberedListStyle.ppBulletAlphaLCParenBoth:
                    case ppNumberedListStyle.ppBulletAlphaLCParenRight:
                    case ppNumberedListStyle.ppBulletAlphaUCParenBoth:
                    case ppNumberedListStyle.ppBulletAlphaUCParenRight:
                        numberedlist.SetValue(List.MarkerStyleProperty, TextMarkerStyle.UpperLatin);
                        // Letter lists that directly follow another list and have an automatic
                        // marker offset get a fixed 17-unit offset, and their item margins are set
                        // to zero.
                        if (numberedlist.PreviousBlock != null && numberedlist.PreviousBlock is List && double.IsNaN(numberedlist.MarkerOffset))
                        {
                            numberedlist.SetValue(List.MarkerOffsetProperty, (double)17);
                            foreach (ListItem item in numberedlist.ListItems)
                            {
                                item.SetValue(ListItem.MarginProperty, new Thickness(0, 0, 0, 0));
                            }
                        }
                        break;
                    // Any style not handled above falls back to decimal numbers.
                    default:
                        numberedlist.SetValue(List.MarkerStyleProperty, TextMarkerStyle.Decimal);
                        break;
                }
            }
        }
        /// <summary>
        /// When performing a Paste Special and the convert type is the same as the source type, pass in the original doc and 
        /// possible xaml converted to powerpoint xaml (for extra accuracy)
        /// </summary>
        /// <param name="xaml"></param>
        /// <param name="listsformatinfo"></param>
        /// <returns></returns>
        public static string FixConvertedPPLists(string xaml, List<ListFormatInfo> listsformatinfo, ref bool skipFix)
        {
            try
            {
                FlowDocument doc = XamlReader.Parse(xaml) as FlowDocument;
                doc = FixConvertedPPLists(doc, listsformatinfo, ref skipFix);
                // If parsing or fixing throws, the original XAML is returned unchanged.
                xaml = XamlWriter.Save(doc);
                doc = null;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
            return xaml;
        }

        /// <summary>
        /// When performing a Paste Special and the convert type is the same as the source type, pass in the original doc and 
        /// possible xaml converted to powerpoint xaml (for extra accuracy)
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="listsformatinfo"></param>
        /// <returns></returns>
        public static FlowDocument FixConvertedPPLists(FlowDocument doc, List<ListFormatInfo> listsformatinfo, ref bool skipFix)
        {
            try
            {
                bool typeIsNumbered = getConvertedPPListsNumberedStatus(listsformatinfo);


                if (typeIsNumbered)
                {
                    // Format infos are paired with List blocks in document order; other blocks do
                    // not use up a format info.
                    int ctrFormatList = 0;  //this variable mediates comparison between the result of recursion and the current
                                            //list of items.
                        
                    Block mylist = doc.Blocks.FirstBlock;
                    int masterCount = listsformatinfo.Count();
                        while(mylist != null)
                        {
                            if (ctrFormatList < masterCount)
                            {
                                
                                if (mylist is List)
                                {
                                    List myl = mylist as List;
                                    //If the bullet type is numbered regardless of the style, we need to fix the list style (not the corresponding block sub lists)
                                    // but we should do the quick check in here first to see if it returns an expected value, otherwise the recursion should take place.
                                    ListFormatInfo myListInfo = listsformatinfo[ctrFormatList];
                                    // When the item counts match, only the marker style is
                                    // corrected.
                                    if (myl.ListItems.Count == myListInfo.ListItems.Count)
                                    {
                                        FixConvertedPPListType(myl, myListInfo);
                                    }
                                    else if (myl.ListItems.Count > myListInfo.ListItems.Count && masterCount > 1)
                                    {
                                        // Items beyond the expected count are moved to a new list
                                        // placed right after this one. They are removed back to
                                        // front so the remaining indexes stay valid.
                                        List newList = FlowDocumentHelper.CloneList(myl);
                                        int pos = myListInfo.ListItems.Count;
                                        for (int i = myListInfo.ListItems.Count; i < myl.ListItems.Count; i++)
                                        {
                                            newList.ListItems.Add(FlowDocumentHelper.CloneItem(myl.ListItems.ElementAt(i)));
                                        }
                                        for(int i = myl.ListItems.Count -1;i>pos-1;i--)
                                        {
                                            myl.ListItems.Remove(myl.ListItems.ElementAt(i));
                                        }
                                        myl.SiblingBlocks.InsertAfter(myl, newList);
                                        FixConvertedPPListType(myl, myListInfo);
                                    }
                                    else if (myl.ListItems.Count > myListInfo.ListItems.Count && masterCount == 1)
                                    {
                                        // With a single format info and too many items, the extra
                                        // items are nested as sub lists once. On the later pass
                                        // (skipFix already set) only the margins are zeroed.
                                        if (skipFix == false)
                                        {
                                            ListItem li = myl.ListItems.FirstListItem;
                                             ListItem nextli = li.NextListItem;
                                            FixConvertedPPSubLists(ref myListInfo, ref li, ref nextli);
                                            foreach (ListItem _item in myl.ListItems)
                                            {
                                                _item.SetValue(ListItem.MarginProperty, new Thickness(0, 0, 0, 0));
                                            }
                                            FixConvertedPPListType(myl, myListInfo);
                                            skipFix = true;
                                            break;
                                        }
                                        else
                                        {
                                            foreach (ListItem _item in myl.ListItems)
                                            {
                                                _item.SetValue(ListItem.MarginProperty, new Thickness(0, 0, 0, 0));
                                            }
                                            //break out of loop, this means we're re-entering past code we tried to fix... should not be an issue anyways
                                            break;
                                        }
                                    }
                                    else if (myl.ListItems.Count < myListInfo.ListItems.Count && masterCount == 1)
                                    {
                                        Block nextList = myl.NextBlock;
                                        int numLists = 0;
                                        // Counts the List siblings. Merging is allowed only when
                                        // there is more than one list, so a lone list is never
                                        // grown from its neighbours.
                                        for (Block block = myl.SiblingBlocks.FirstBlock; block != null; block = block.NextBlock)
                                        {
                                            if (block is List)
                                                numLists++;
                                        }
                                        while (nextList != null && myl.ListItems.Count < myListInfo.ListItems.Count)
                                        {
                                            if (nextList is List)
                                            {
                                                List nextAbsorb = nextList as List;
                                                // The next list is merged only if the combined count
                                                // still fits the expected count. Otherwise skipFix
                                                // is set so the caller runs this pass again after
                                                // the other fixes.
                                                if (myl.ListItems.Count + nextAbsorb.ListItems.Count <= myListInfo.ListItems.Count && numLists>1) // Make sure it isn't bigger than the list containing it and it's clearly a sublist if 1
                                                {

                                                    // If the item count does not match up, then this is a legitimate sub list and we need to absorb it in this list so the items that matter are in the same list.
                                                    FlowDocumentHelper.Absorb(myl, nextAbsorb);
                                                }
                                                else
                                                {
                                                    //If this is the case, then we don't want this to be absorbed, because it will mess up all the lists that fix together properly
                                                    skipFix = true;

                                                    break;
                                                }
                                            }
                                            else
                                            {
                                                Block absorbParagraph = nextList;
                                                if (myl.ListItems.Count + 1 <= myListInfo.ListItems.Count && numLists > 1) //Don't mess up before or after 1 at least.
                                                {
                                                    // The paragraph is moved into the last item, because
                                                    // the format info counts it as another list item.
                                                    myl.SiblingBlocks.Remove(absorbParagraph); //Remove the paragraph from the document... it's going to appear
                                                    //as another item in the getlistformatinfo
                                                    if (myl.ListItems.LastListItem != null)
                                                    {
                                                        myl.ListItems.LastListItem.Blocks.Add(absorbParagraph); //Add it to the same list, so it's part of the list
                                                    }
                                                    else if (absorbParagraph is Paragraph) //Like the blank item case.  Probably should be taken care of elsewhere.
                                                    {
                                                        myl.ListItems.Add(new ListItem(absorbParagraph as Paragraph));
                                                    }
                                                }
                                                else
                                                {
                                                    skipFix = true;
                                                    break; //Most likely the last paragraph, algorithm would just skip it.
                                                }
                                            }
                                            // After a merge, NextBlock is the block that came
                                            // after the absorbed one.
                                            nextList = myl.NextBlock;  //Skip over the next list we handled, so we can move on to other items
                                        }
                                        FixConvertedPPListType(myl, myListInfo);
                                    }
                                   
                                    
                                    ctrFormatList++;
                                }
                                
                                
                                mylist = mylist.NextBlock;
                            }
                            else
                            {
                                mylist = null;
                            }
                    }
                    
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
            return doc;
        }

        /// <summary>
        /// Items indented further than li are moved into a new sub list under li, formatted from
        /// the next unused nested format info, and processed recursively.
        /// </summary>
        private static void FixConvertedPPSubLists(ref ListFormatInfo mylistinfo, ref ListItem li, ref ListItem nextli)
        {
            // List items whose margin is greater than the margin of the current item belong to a sub list of that item.
            // Those items are moved into a new list, which is formatted from the matching list format info,
            // fixed recursively and added to the current item.

            List mylist = null;
            ListFormatInfo myfmtinfo = mylistinfo;
            List<ListFormatInfo> setByConvention = new List<ListFormatInfo>();
            ListFormatInfo lastspecialink = null;

            do
            {
                if(nextli != null)
                {
                    
                    if (nextli.Margin.Left > li.Margin.Left)
                        {
                            if (mylist == null)
                                mylist = new List();
                            List ili = li.List;
                            ListItem prevli = nextli.PreviousListItem;
                            ili.ListItems.Remove(nextli);
                            mylist.ListItems.Add(nextli);
                            // The removed item's previous sibling gives the item that now follows
                            // it.
                            nextli = prevli.NextListItem;
                            
                            if (lastspecialink == null)
                            {
                                if (myfmtinfo.ListItems != null)
                                {
                                    
                                    foreach (ListItemStyle item in myfmtinfo.ListItems)
                                    {
                                        if (item.List != null && item.List.ListItems != null && item.List.ListItems.Count > 0 && !setByConvention.Contains(item.List))
                                        {//The nested presentation contains a sublist that needs to be tied into that nested list as well
                                            lastspecialink = item.List;
                                            setByConvention.Add(item.List);
                                            break;
                                        }
                                    }
                                }

                            }
                            // When the list ends while a sub list is still being collected, it is
                            // finished and attached here.
                            if (nextli == null && mylist != null)
                            {
                                ListFormatInfo lalistinfo = null;
                                if (setByConvention.Count > 0)
                                {
                                    lalistinfo = setByConvention.Last();
                                }
                                else
                                {
                                    lalistinfo = new ListFormatInfo();
                                }
                                FixConvertedPPListType(mylist, lalistinfo);
                                
                                ListItem mylistli = mylist.ListItems.First();
                                ListItem mylistlinext = mylistli.NextListItem;
                                FixConvertedPPSubLists(ref lalistinfo, ref mylistli, ref mylistlinext);
                                foreach (ListItem _item in mylist.ListItems)
                                {
                                    _item.Margin = new Thickness(0, 0, 0, 0);
                                }
                                li.Blocks.Add(mylist);
                            }
                        }
                    else
                            {
                        // A return to a smaller indent closes the sub list being collected and
                        // attaches it to li.
                        if (mylist != null)
                        {
                            if (lastspecialink == null && myfmtinfo.ListItems != null)
                            {
                                foreach (ListItemStyle item in myfmtinfo.ListItems)
                                {
                                    if (item.List != null && item.List.ListItems != null && item.List.ListItems.Count > 0 && !setByConvention.Contains(item.List))
                                    {//The nested presentation contains a sublist that needs to be tied into that nested list as well
                                        lastspecialink = item.List;
                                        setByConvention.Add(item.List);
                                        break;
                                    }
                                }
                            }
                            ListFormatInfo lalistinfo = null;

                            if (setByConvention.Count > 0)
                            {
                                lalistinfo = setByConvention.Last();
                            }
                            else
                            {
                                lalistinfo = new ListFormatInfo();
                            }

                            FixConvertedPPListType(mylist, lalistinfo);
                            
                            ListItem mylistli = mylist.ListItems.First();
                            ListItem mylistlinext = mylistli.NextListItem;
                            FixConvertedPPSubLists(ref lalistinfo, ref mylistli, ref mylistlinext);
                            foreach (ListItem _item in mylist.ListItems)
                            {
                                _item.Margin = new Thickness(0, 0, 0, 0);
                            }
                            li.Blocks.Add(mylist);
                            mylist = null;
                            lastspecialink = null;
                        }
                        // Only an item at the same indent becomes the new parent for following
                        // deeper items.
                        if (nextli.Margin.Left == li.Margin.Left)
                        {
                            li = nextli;

                        }
                        nextli = nextli.NextListItem;
                    }
                }
            }while(nextli != null);
        }


        private static bool getConvertedPPListsNumberedStatus(List<ListFormatInfo> listsformatinfo)
        {
            // algorithm to determine whether this is a numbered list
            bool typeIsNumbered = false;
            try
            {
                foreach (ListFormatInfo mListInfo in listsformatinfo)
                {
                    ppBulletType bullettype = (ppBulletType)mListInfo.MasterListType;
                    // A list counts as numbered unless its type is unnumbered or picture. Nested
                    // format infos are also checked, so one numbered level anywhere is enough.
                    bool isNumbered = bullettype != ppBulletType.ppBulletUnnumbered && bullettype != ppBulletType.ppBulletPicture;
                    if (!isNumbered && mListInfo.ListItems.Count > 0)
                    {
                        foreach (ListItemStyle item in mListInfo.ListItems)
                        {
                            if (item.List != null)
                                isNumbered = getConvertedPPListsNumberedStatus((new List<ListFormatInfo>() { item.List }));
                            if (isNumbered)
                                break;
                        }
                    }
                    if (isNumbered)
                    {
                        typeIsNumbered = true;
                        break;
                    }

                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
            return typeIsNumbered;
        }

        /// <summary>
        /// Fixes a given list to have the correct font properties from rtf formatting.  The font is taken
        /// from the last inline of the first list item and overridden by the parsed rtf list font.
        /// It will NOT match individual list items.
        /// </summary>
        /// <param name="list"></param>
        /// <param name="fontprops"></param>
        public static void FixListFontProperties(List list, RTFListFont fontprops)
        {
            if (list == null)
                return;
            FontFamily fam = null;
            double size = -1;
            bool bold = false;
            bool italic = false;
            bool underline = false;
            SolidColorBrush colorBrush = null;
            
            bool lineSpacingFix = false;

            List<Inline> l = new List<Inline>();
            // The base font comes from the last inline of the first item only.
            getInlinesHelper(list.ListItems.FirstListItem, ref l);
            if (l.Count > 0)
            {
                GetFontDetails(l[l.Count - 1], out fam, out size, out bold, out italic, out underline, out colorBrush);
            }

            if (fontprops != null)
            {
                // Each paragraph keeps its own font before the list-level values are set.
                PreserveParagraphProperties(list);


                if (!string.IsNullOrEmpty(fontprops.FontName))
                {
                    fam = new FontFamily(fontprops.FontName);
                }
                if (fontprops.FontSize != -1)
                {
                    // RTF sizes are half-points. Half-points / 2 * 96 / 72 = * 96 / 144, so \fs24
                    // gives 16. The extra 0.01 matches the bump in FixBadRtfConversion.
                    double fontsize = fontprops.FontSize * 96f / 144f + 0.01;
                    // Spacing is recomputed only when the rounded size actually changes.
                    if (Math.Round(size) == Math.Round(fontsize))
                        lineSpacingFix = false;
                    else
                        lineSpacingFix = true;
                    size = fontsize;
                }

                if (fontprops.Bold != FontSet.Unset)
                {
                    bold = fontprops.Bold == FontSet.Set;
                }
                if (fontprops.Italic != FontSet.Unset)
                {
                    italic = fontprops.Italic == FontSet.Set;
                }

                if (fontprops.Color != null)
                {

                    colorBrush = new SolidColorBrush(fontprops.Color.Value);

                    if (colorBrush.CanFreeze)
                    {
                        colorBrush.Freeze();
                    }
                }

            }

            if (fam != null)
                list.SetValue(Paragraph.FontFamilyProperty, fam);
            if (size != -1)
                list.SetValue(Paragraph.FontSizeProperty, size);
            list.SetValue(Paragraph.FontWeightProperty, bold ? FontWeights.Bold : FontWeights.Normal);
            list.SetValue(Paragraph.FontStyleProperty, italic ? FontStyles.Italic : FontStyles.Normal);
            if(colorBrush != null)
                list.SetValue(Paragraph.ForegroundProperty, colorBrush);

            if (lineSpacingFix)
                SetLineSpacing(list);
        }

        public static void PreserveParagraphProperties(List list)
        {
            List<Paragraph> paragraphs = new List<Paragraph>();
            getParagraphHelper(list, ref paragraphs);

            foreach (Paragraph p in paragraphs)
            {
                // Copying each effective value into a local value keeps paragraphs from inheriting
                // the list-level font set afterwards.
                p.SetValue(Paragraph.FontFamilyProperty, p.FontFamily);
                p.SetValue(Paragraph.FontSizeProperty, p.FontSize);
                p.SetValue(Paragraph.FontWeightProperty, p.FontWeight);
                p.SetValue(Paragraph.FontStyleProperty, p.FontStyle);
                p.SetValue(Paragraph.ForegroundProperty, p.Foreground);
            }
        }

        /// <summary>
        /// Performs an update to every item in a list's font properties based on the font of the
        /// first list item it can find.
        /// </summary>
        /// <param name="list"></param>
        /// <returns></returns>
        public static bool MatchListFontToContent(List list)
        {
            List<Inline> all = new List<Inline>();
            getInlinesHelper(list, ref all);

            if (all.Count > 0)
            {
                // A first inline with no content has no font worth copying, so nothing changes and
                // false is returned.
                if (all[0].ContentStart.GetOffsetToPosition(all[0].ContentEnd) != 0)
                {
                    PreserveParagraphProperties(list);
                    FontFamily fam = null;
                    double size = 12;
                    bool bold = false;
                    bool italic = false;
                    bool underline = false;
                    SolidColorBrush colorBrush = new SolidColorBrush();
                    if (colorBrush.CanFreeze)
                    {
                        colorBrush.Freeze();
                    }

                    // The placeholder values above are overwritten by GetFontDetails.
                    GetFontDetails(all[0], out fam, out size, out bold, out italic, out underline, out colorBrush);

                    list.SetValue(Paragraph.FontFamilyProperty, fam);
                    list.SetValue(Paragraph.FontSizeProperty, size);
                    list.SetValue(Paragraph.FontWeightProperty, bold ? FontWeights.Bold : FontWeights.Normal);
                    list.SetValue(Paragraph.FontStyleProperty, italic ? FontStyles.Italic : FontStyles.Normal);
                    list.SetValue(Paragraph.ForegroundProperty, colorBrush);

                    return true;

                }
            }
            return false;
        }

        

        public static List<List> GetFirstOrderLists(TextRange range)
        {
            //first get the highest common element which is a direct parent of the textrange start and textrange end
            FrameworkContentElement ListParent = GetHighestElement(range);
            List<List> lists = new List<List>();
            if (ListParent is FlowDocument)
            {
                foreach (var list in ((FlowDocument)ListParent).Blocks)
                {   
                    // Only blocks that start inside the range are included.
                    if (range.Contains(list.ContentStart))
                    {
                        if (list is List)
                        {
                            lists.Add(list as List);
                        }
                        else
                        {
                            GetFirstOrderListsHelper(list, ref lists);
                        }
                    }
                }
                
                
            }
            else if(!(ListParent is List) && ListParent is ListItem)
            {
                foreach(var b in ((ListItem)ListParent).Blocks)
                {
                    if (range.Contains(b.ContentStart))
                    {
                        if (b is List)
                        {
                            lists.Add(b as List);
                        }
                        else
                        {
                            GetFirstOrderListsHelper(b, ref lists);
                        }
                    }
                }
            }
            
            return lists;
        }

        private static FrameworkContentElement GetHighestElement(TextRange range)
        {

            //this should just be as simple as getting list at start, getting list at end, and looking down recursively with a pivot being
            //the show block you are doing a logical down check on

            List startList = FlowDocumentHelper.getList(range.Start);
            List endList = FlowDocumentHelper.getList(range.End);
            if (endList != null && startList != null)
            {
                // When both ends are in the same list, the list's parent is the container.
                if (startList == endList) //the same item, just return that items in context element(ie the parent)
                    return startList.Parent as FrameworkContentElement;

                    if(FlowDocumentHelper.isInHere(startList, endList))
                        return endList as FrameworkContentElement;

                    if(FlowDocumentHelper.isInHere(endList, startList))
                        return startList as FrameworkContentElement;
                      
                    if (startList.SiblingBlocks.Contains(endList))
                    {
                        DependencyObject d = LogicalTreeHelper.GetParent(startList);
                        if (d != null)
                            return d as FrameworkContentElement;
                        else
                        {
                            
                            Log.WriteError("Sibling parent was null in GetHighestElement, returning document");
                            return FlowDocumentHelper.GetDocument(range.Start);
                        }
                    }
                    DependencyObject parentStart = LogicalTreeHelper.GetParent(startList);
                    while (parentStart != null && !(parentStart is FlowDocument))
                    {
                        if (parentStart is Block)
                        {
                            if (FlowDocumentHelper.isInHere(endList, parentStart as Block))
                                return parentStart as FrameworkContentElement;
                        }
                        parentStart = LogicalTreeHelper.GetParent(parentStart);
                    }
                    DependencyObject parentEnd = LogicalTreeHelper.GetParent(endList);
                    while (parentEnd != null && !(parentEnd is FlowDocument))
                    {
                        if (parentEnd is Block)
                        {
                            if (FlowDocumentHelper.isInHere(startList, parentEnd as Block))
                                return  parentEnd as FrameworkContentElement;
                        }
                        parentEnd = LogicalTreeHelper.GetParent(parentEnd);
                    }
            }
            // When no shared container is found, the whole document is searched.
            return FlowDocumentHelper.GetDocument(range.Start); //if we can't find a pivot within 2 blocks of the range, use the whole document
        }

        public static List<List> GetFirstOrderLists(FlowDocument theDoc)
        {
            List<List> lists = new List<List>();
            
            // Lists inside sections and tables are included; paragraphs cannot contain lists, so
            // they are skipped.
            foreach (Block children in LogicalTreeHelper.GetChildren(theDoc).OfType<Block>())
            {
                if (children is List)
                {
                    lists.Add(children as List);
                }
                else if (children is Section)
                {
                    GetFirstOrderListsHelper((Block)children, ref lists);
                }else if (children is Table)
                {
                    GetFirstOrderListsHelper((Block)children, ref lists);
                }
            }
            return lists;
        }

        /// <summary>
        /// Fixes the margin property of the list so that bullets and text don't show up of the richeditorpanels visible screen.
        /// Shifts the text over a fixed amount if the fontsize of the list is >= 22 pts.
        /// </summary>
        /// <param name="theList">List to fix</param>
        /// <param name="fontSize">FontSize of the Bullet (List)</param>
        public static void FixListMarginForFontSize(List theList, double fontSize)
        {
            try
            {
                if (theList != null)
                {
                    // Padding and margin are reset so the per-item margins below alone decide
                    // where the marker sits.
                    theList.Padding = new Thickness(0, 0, 0, 0); //ensure the padding isn't removing iteself from our necessary margin adjustments
                    theList.Margin = new Thickness(0, 0, 0, 0);
                    theList.MarkerOffset = 17;
                    var currentMargin = GetMarginForFontSize(fontSize); //get margin based on font size
                    var lastMargin = double.NaN;
                    var listCount = theList.StartIndex;
                    foreach (ListItem item in theList.ListItems) //compare to each list item, because they may be different from global list font
                    {
                        double offsetPadding = 0;
                        // A top-level list whose first text is smaller than the list font gets top
                        // padding of 0.75 times the list font. For example, 24 gives 18.
                        if (item == theList.ListItems.FirstListItem
                            && !(theList.Parent is ListItem)
                            && item.Blocks.FirstBlock is Paragraph
                            && ((Paragraph)item.Blocks.FirstBlock).Inlines.FirstInline != null
                            && Math.Round(((Paragraph)item.Blocks.FirstBlock).Inlines.FirstInline.FontSize) < Math.Round(theList.FontSize))
                            offsetPadding = theList.FontSize * .75;

                        item.Padding = new Thickness(0, offsetPadding, 0, 0);

                        bool doForce = false;
                        // This applies at item 10 of a decimal list, and at item 100 for any
                        // style. The margin grows by half the font size; for example, 20 gives 10
                        // more.
                        if (theList.MarkerStyle == TextMarkerStyle.Decimal && listCount == 10 || listCount == 100) //account for single to double digits change
                        {
                            currentMargin += .5 * fontSize;
                        }
                        else if (!double.IsNaN(lastMargin))
                        {
                            // An item already shifted by half a font width from the previous
                            // margin keeps that previous margin, and the value is forced.
                            if (Math.Truncate(item.Margin.Left) == Math.Truncate(lastMargin + .5 * fontSize))
                            {
                                currentMargin = lastMargin;
                                doForce = true;
                            }
                        }
                        var newMargin = item.Margin;
                        // Margins are only ever widened here, unless forced.
                        if (item.Margin.Left < currentMargin || doForce == true)
                            newMargin.Left = currentMargin;
                        item.Margin = newMargin;
                        
                        listCount++;
                        lastMargin = item.Margin.Left;
                    }
                }

            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Sets the margins of all the List items in the list to 0
        /// Used whenever Fix or Match need to redo the correct font settings
        /// </summary>
        /// <param name="theList"></param>
        public static void UndoMarginForFontSize(List theList, double fontSize)
        {
            // fontSize is not used; every item's left margin is simply set to 0.
            foreach (ListItem li in theList.ListItems)
            {
                Thickness m = li.Margin;
                m.Left = 0;
                li.Margin = m;
            }
        }

        /// <summary>
        /// Returns the margin that we uses to correctly display the bullets in the richeditorpanel 
        /// with respect to the font size that they bullets appear at.  Right now it is a fixed amount 
        /// shift to the right if the font size is over 22 pts. 
        /// </summary>
        /// <param name="fontSize">Measured in pts</param>
        /// <returns></returns>
        public static double GetMarginForFontSize(double fontSize)
        {
            // The base margin is 38.33, widened one unit per unit of font size above the
            // threshold. For example, 6 over the threshold gives 44.33.
            double marginLeft = 38.33;

            double threshhold = GetFontThreshhold();
            if (fontSize > threshhold)
                marginLeft += fontSize - threshhold;
            return marginLeft;
        }

        /// <summary>
        /// comparable to 22 pt font in standard systems dot
        /// </summary>
        /// <returns></returns>
        public static double GetFontThreshhold()
        {
            double scaledFontThreshold = FlowDocumentHelper.ToWPFFont(22);
            
            return scaledFontThreshold;
        }


        /// <summary>
        /// Replaces super and subscript typography variants with baseline alignment and a font size of two thirds.
        /// </summary>
        /// <param name="theDoc"></param>
        public static FlowDocument FixBaseAlignment(FlowDocument theDoc)
        {
            List<Inline> inlines = getInlines(theDoc);
            foreach (var theChild in inlines) 
            {
                // Fonts often lack true super- and subscript glyph variants. Baseline alignment
                // renders on any font, so the size is reduced by hand instead.
                if (theChild.Typography.Variants == System.Windows.FontVariants.Superscript) 
                {
                    theChild.Typography.Variants = System.Windows.FontVariants.Normal;
                    theChild.BaselineAlignment = System.Windows.BaselineAlignment.Superscript;  
                    
                    // NaN sizes are left alone. Otherwise the size becomes two thirds; for
                    // example, 18 becomes 12.
                    if(!double.IsNaN(theChild.FontSize))
                       theChild.FontSize = theChild.FontSize * (2.0/3.0);
                }
                else if (theChild.Typography.Variants == System.Windows.FontVariants.Subscript) 
                {
                    theChild.Typography.Variants = System.Windows.FontVariants.Normal;
                    theChild.BaselineAlignment = System.Windows.BaselineAlignment.Subscript;
                    if (!double.IsNaN(theChild.FontSize))
                        theChild.FontSize = theChild.FontSize * (2.0 / 3.0);
                }
            }

            return theDoc;
        }
        #endregion

        public static FlowDocument AddHyperlinks(FlowDocument theDoc, IEnumerable<HyperlinkInfo> hyperlinks)
        {
            int accumulator = 0;
            // The RichTextBox only hosts the document so its Selection can apply colour. Creating
            // it makes that box the document's owner.
            RichTextBox clone = new RichTextBox(theDoc);

            foreach (var link in hyperlinks)
            {
                try
                {
                    if (!string.IsNullOrEmpty(link.address) && !string.IsNullOrEmpty(link.linkText))
                    {
                        TextRange tr = new TextRange(theDoc.ContentStart, theDoc.ContentEnd);

                        // Link start indexes are text offsets in the original. accumulator adds
                        // the extra positions gained from skipped context positions, and 4 more
                        // after each link is created.
                        TextPointer ptrStart = tr.Start.GetPositionAtOffset(link.startIndex + accumulator);
                        TextPointer tp = ptrStart;
                        do
                        {
                            string checkMatch = tp.GetTextInRun(LogicalDirection.Forward);
                            // The scan moves forward one context position at a time until a run
                            // containing the link text is found. If none is found, the link is
                            // skipped.
                            if (checkMatch.Length > 0 && checkMatch.Contains(link.linkText))
                            {

                                try
                                {
                                    Uri temp = null;
                                    if (Uri.TryCreate(link.address, UriKind.RelativeOrAbsolute, out temp))
                                    {
                                        // The link starts at the found position, not at the match
                                        // inside the run, and spans linkTextLength positions.
                                        System.Windows.Documents.Hyperlink theLink = new System.Windows.Documents.Hyperlink(tp, tp.GetPositionAtOffset(link.linkTextLength));
                                        theLink.NavigateUri = temp;

                                        ToolTip tooltip = new ToolTip();
                                        tooltip.Content = String.Format("{0}\n{1}", temp.IsAbsoluteUri ? temp.AbsoluteUri : temp.OriginalString, "Ctrl + Click to follow link");

                                        theLink.ToolTip = tooltip;

                                        
                                        // The selection goes one insertion position past the
                                        // link's end so the whole link text turns blue.
                                        clone.Selection.Select(theLink.ContentStart, theLink.ContentEnd.GetNextInsertionPosition(LogicalDirection.Forward));
                                        clone.Selection.ApplyPropertyValue(TextBox.ForegroundProperty, Brushes.Blue);
                                        

                                        Log.WriteFormatted("URL Conversion", String.Format("Converted Powerpoint Hyperlink to URI: {0}", link.address));
                                        
                                    }
                                    else
                                    {
                                        Log.WriteFormatted("URL Conversion", String.Format("Failed To convert Powerpoint Hyperlink to URI: {0}", link.address));
                                    }
                                    // The offset advances whether or not the address parsed.
                                    accumulator += 4;
                                }
                                catch (Exception ex)
                                {
                                    Log.WriteException(ex);
                                }

                                tp = null; //break out of the while, because we found our match
                                break;
                            }
                            else
                            {
                                accumulator++;
                                tp = tp.GetNextContextPosition(LogicalDirection.Forward);
                            }
                        } while (tp != null);

                    }
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                }
            }
            clone = null;
            
            return theDoc;
        }

        #region List Fix Methods
      

        /// <summary>
        /// Returns a list of all lists in a text element that are first order.
        /// </summary>
        /// <param name="text"></param>
        /// <param name="lists"></param>
        private static void GetFirstOrderListsHelper(TextElement text, ref List<List> lists)
        {
            
            if (text is Table)
            {
                Table t = text as Table;
                foreach (TableRowGroup row_group in t.RowGroups)
                {
                    foreach (TableRow row in row_group.Rows)
                    {
                        foreach (TableCell cell in row.Cells)
                        {
                            foreach (Block b in cell.Blocks)
                            {
                                if (b is List)
                                    lists.Add(b as List);
                                else
                                    GetFirstOrderListsHelper((TextElement)b, ref lists);
                            }
                        }
                    }
                }
            }
            foreach (Block t in LogicalTreeHelper.GetChildren((FrameworkContentElement)text).OfType<Block>())
            {
                if (t is List)
                {
                    lists.Add(t as List);
                }
                else if (t is Section)
                {
                    GetFirstOrderListsHelper(t as Section, ref lists);
                }
            }
        }

        public static void GetFontDetails(TextElement text, out FontFamily FontFamily, out double FontSize, out bool IsBold, out bool IsItalic, out bool IsUnderlined, out SolidColorBrush Forecolor)
        {
            // An empty range at the end reports the formatting in effect at the element's last
            // position.
            TextRange tr = new TextRange(text.ContentEnd, text.ContentEnd);

            
            
            FontFamily = (FontFamily)tr.GetPropertyValue(TextBlock.FontFamilyProperty);
            IsBold = tr.GetPropertyValue(TextBlock.FontWeightProperty).Equals(FontWeights.Bold);
            IsItalic = tr.GetPropertyValue(TextBlock.FontStyleProperty).Equals(FontStyles.Italic);
            IsUnderlined = tr.GetPropertyValue(Run.TextDecorationsProperty).Equals(TextDecorations.Underline);
            if (tr.GetPropertyValue(Run.FontSizeProperty) is double)
                FontSize = (double)tr.GetPropertyValue(Run.FontSizeProperty);
            else
                FontSize = 12;
            if (!IsUnderlined)
            {
                TextDecorationCollection test = tr.GetPropertyValue(Run.TextDecorationsProperty) as TextDecorationCollection;
                if (test != null && test.Count != 0)
                {
                    foreach (TextDecoration item in test)
                    {
                        if (TextDecorations.Underline[0].Equals(item))
                        {
                            IsUnderlined = true;
                            break;
                        }
                    }
                }

                if (!IsUnderlined)
                {
                    DependencyObject startP = tr.Start.Parent;
                    DependencyObject endP = tr.End.Parent;
                    // Ancestor inlines are walked up from both ends. When they meet in a common
                    // inline, that Span's decorations are also checked for underline.
                    while (LogicalTreeHelper.GetParent(startP) is Inline)
                    {
                        startP = LogicalTreeHelper.GetParent(startP);
                        endP = LogicalTreeHelper.GetParent(endP);
                        if (startP == endP)
                        {
                            test = ((Inline)startP).TextDecorations;
                            foreach (TextDecoration item in test)
                            {
                                if (TextDecorations.Underline[0].Equals(item))
                                {
                                    IsUnderlined = true;
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            
            // This cast expects a solid brush; mixed or other brushes fail the cast.
            Forecolor = (SolidColorBrush)tr.GetPropertyValue(TextBlock.ForegroundProperty);
        }
        #endregion

       
        #region RTF Fix Methods
        private static string RemoveNestedBracketedTypeFromRTF(string rtf, string startString)
        {
            // Each group from startString to its matching closing brace is replaced by a single
            // space, repeatedly, until none remain. Nested braces are matched by depth counting.
            for (int index = rtf.IndexOf(startString); index > -1; index = rtf.IndexOf(startString))
            {
                int counter = 0;
                int count = 0;

                for (int i = index; i > 0 && i < rtf.Length; i++)
                {
                    if (rtf[i] == '{')
                    {
                        counter++;
                    }
                    else if (rtf[i] == '}')
                    {
                        counter--;
                    }
                    count++;

                    if (counter == 0)
                    {
                        break;
                    }
                }
                rtf = rtf.Remove(index, count);
                rtf = rtf.Insert(index, " ");
            }
            return rtf;
        }

        public static String RemoveObjectsFromRTF(string rtf)
        {

            // Embedded objects and pictures are removed; the space keeps the neighbouring control
            // words apart.
            rtf = RemoveNestedBracketedTypeFromRTF(rtf, "{\\object");

            rtf = RemoveNestedBracketedTypeFromRTF(rtf, "{\\*\\shppict");

            rtf = RemoveNestedBracketedTypeFromRTF(rtf, "{\\pict");
            
            return rtf;
        }
        #endregion

        /// <summary>
        /// Call on a string containing RTF, returns the Xaml version
        /// inRTF - string containing RTF data
        /// </summary>
        public static String ConvertRTFtoXaml(String inRTF)
        {
            return ConvertRTFtoXaml(inRTF, null, null);
        }

        public static String ConvertRTFtoXaml(String inRTF, NordeDor.Common.PowerPointImportHelper.Hyperlink? hyperlinks, List<ListFormatInfo> listsformatinfo)
        {
            FlowDocument doc = new FlowDocument();
            try
            {

                // Everything from the last '}' onward is dropped before loading. Input with no '}'
                // throws here; the error is caught below and an empty document is serialized.
                int lastCurlyBrace = inRTF.LastIndexOf('}');
                inRTF = inRTF.Substring(0, lastCurlyBrace);

                using (var rtfMemoryStream = new MemoryStream(Encoding.UTF8.GetBytes(inRTF)))
                {
                    TextRange range = new TextRange(doc.ContentStart, doc.ContentEnd);
                    range.Load(rtfMemoryStream, DataFormats.Rtf);
                }
                // Without a colour table or colour references, all text is made explicitly black
                // rather than inheriting the host's foreground. The brush is frozen so it can be
                // shared.
                if (!inRTF.Contains(@"\colortbl") || !inRTF.Contains(@"\cf"))
                {
                    Brush brush = new SolidColorBrush(Colors.Black);
                    if (brush.CanFreeze)
                    {
                        brush.Freeze();
                    }
                    var range = new TextRange(doc.ContentStart, doc.ContentEnd);
                    range.ApplyPropertyValue(Inline.ForegroundProperty, brush);
                    range = null;
                }

                // FixConvertedPPLists sets skipFix when lists must be revisited after the other
                // fixes.
                bool skipFix = false;
                
                if (listsformatinfo != null)
                {
                    try
                    {
                        // PowerPoint lists are reshaped before line spacing is applied, because
                        // FixBadRtfConversion pairs paragraphs with \par tags by position.
                        doc = RichTextConverter.FixConvertedPPLists(doc, listsformatinfo, ref skipFix);
                    }
                    catch (Exception ex)
                    {
                        Log.WriteException(ex);
                    }
                }
                try
                {
                    doc = RichTextConverter.FixBadRtfConversion(inRTF, doc,0);
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                }

                try
                {
                    // List fonts are applied after spacing so that spacing can be recomputed when
                    // the list's font size changes.
                    doc = RichTextConverter.FixListFontProperties(FlowDocumentHelper.GetRange(doc), inRTF);
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                }
                try
                {
                    doc = RichTextConverter.FixBaseAlignment(doc);
                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                }
                //Bug Fix for CEN-1854 - PP hack, calls list fix again after the first fix
                if (skipFix)
                {
                    try
                    {
                        // The second pass runs with skipFix already true, so single-list documents
                        // only get their margins zeroed instead of being re-nested.
                        doc = RichTextConverter.FixConvertedPPLists(doc, listsformatinfo, ref skipFix);
                    }
                    catch (Exception ex)
                    {
                        Log.WriteException(ex);
                    }
                }
                if (hyperlinks != null)
                {
                    if (hyperlinks.Value.containsHyperlink && hyperlinks.Value.Hyperlinks != null &&
                        hyperlinks.Value.Hyperlinks.Count() > 0)
                    {
                        try
                        {
                            // Hyperlinks come last, because their offsets refer to the text and
                            // later restructuring would move them.
                            doc = RichTextConverter.AddHyperlinks(doc, hyperlinks.Value.Hyperlinks);
                        }
                        catch (Exception ex)
                        {
                            Log.WriteException(ex);
                        }
                    }
                }
                
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
            
            // The document is always serialized, even after a failure, so callers get XAML for
            // whatever state was reached.
            string xamlout = XamlWriter.Save(doc);
            doc = null;
            return xamlout;
        }

    }
}

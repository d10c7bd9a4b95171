using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Markup;
using System.Windows.Media;
using NordeDor.Common;
using NordeDor.ElviLio.Enums;
using NordeDor.ElviLio.Graphics;
using NordeDor.ElviLio.WPFUtilities;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// The rich text box of the inbox: free text boxes, the full-panel text-mode boxes, find,
    /// print and replay. Content goes in and out as RTF or as a serialized FlowDocument (Xaml);
    /// formatting commands act on the selection and report it back through
    /// RichTextBoxSelectionChanged.
    /// </summary>
    public class NordeDorRichTextBox : RichTextBox, INordeDorControl, IAnimatable
    {
        public delegate void SelectionFontChangedHandler(String ftFamily, System.Drawing.Color c, bool b, bool i, bool u, float size, int jStyle, int bulletStyle, int lineSpacing);
        public delegate void AutoScrollToCaretHandler(System.Drawing.Point thePos);
        public delegate void TextBarVisibilityChangedEventHandler(bool toggle, bool showTab);
        public delegate void RequestBlockDynamicRendererDelegate(bool doBlock);

        /// <summary>
        /// Font family, size, style and alignment of the selection (see FindSelectionFontDetails).
        /// </summary>
        public event SelectionFontChangedHandler RichTextBoxSelectionChanged;
        /// <summary>
        /// Caret position on the canvas while the box has keyboard focus.
        /// </summary>
        public event AutoScrollToCaretHandler AutoScrollToCaret;
        public event TextBarVisibilityChangedEventHandler ChangeTextBarVisible;
        /// <summary>
        /// True while the pointer is over an editable box, so the canvas draws no ink over it.
        /// </summary>
        public event RequestBlockDynamicRendererDelegate RequestBlockDynamicRenderer;
        public event EventHandler DySizeChanged;

        /// <summary>
        /// Font of new boxes; the client sets it from the user's preferences.
        /// </summary>
        public static System.Drawing.Font locFont = new System.Drawing.Font("Arial", 22);

        private const double MIN_FONT_SIZE = 8;

        private Guid m_UniqueID;
        private ObjectUserType m_UserType;
        private bool b_removable = true;
        private bool b_selectable = true;
        private int i_animationIndex = -1;
        private List<Animation> m_AnimationList = new List<Animation>();
        private bool b_handlersAttached;
        private bool b_loading;
        private TextMarkerStyle? m_persistedMarker;

        public NordeDorRichTextBox()
        {
            AcceptsReturn = true;
            AcceptsTab = true;
            IsUndoEnabled = true;
            FontFamily = new FontFamily(locFont.Name);
            FontSize = locFont.SizeInPoints.ToWPFFont();
            FontWeight = locFont.Bold ? FontWeights.Bold : FontWeights.Normal;
            FontStyle = locFont.Italic ? FontStyles.Italic : FontStyles.Normal;
            SpellCheck.IsEnabled = WPFInbox.CheckSpelling;
            AttachHandlers();
        }

        #region INordeDorControl, IAnimatable

        public Guid UniqueID { get { return m_UniqueID; } set { m_UniqueID = value; } }
        public ObjectUserType UserType { get { return m_UserType; } set { m_UserType = value; } }
        public bool Removable { get { return b_removable; } set { b_removable = value; } }
        public bool Selectable { get { return b_selectable; } set { b_selectable = value; } }
        public bool HasAnimation { get { return m_AnimationList != null && m_AnimationList.Count > 0; } }
        public List<Animation> AnimationList { get { return m_AnimationList; } set { m_AnimationList = value ?? new List<Animation>(); } }
        public int AnimationIndex { get { return i_animationIndex; } set { i_animationIndex = value; } }

        /// <summary>
        /// Detaches the box's own handlers and empties it before it goes back to TextBoxCache;
        /// ReviveFromCleanup makes it usable again.
        /// </summary>
        public void CleanUpForDisposal()
        {
            DetachHandlers();
            ClearText();
            ContextMenu = null;
        }

        #endregion

        #region State

        /// <summary>Set by every text change; text mode sends a box only while it is set.</summary>
        public bool isModified { get; set; }
        /// <summary>Cleared by every text change, set once the contents were sent.</summary>
        public bool HasBeenSaved { get; set; }
        /// <summary>A full-panel box shrinks its text to fit while this is on.</summary>
        public bool ResizeIsOn { get; set; }
        /// <summary>False while the box grows with its text; true once it has a fixed size.</summary>
        public bool Resized { get; set; }
        public bool isSelected { get; set; }
        public bool containsHighlight { get; set; }
        public bool IsFullPanel { get; set; }
        public BaseBox.BoxType OwnerType { get; set; }
        /// <summary>Contents the find box loads only when it searches this box.</summary>
        public string SearchRTF { get; set; }
        public string SearchXaml { get; set; }

        public bool IsEmpty
        {
            get { return string.IsNullOrWhiteSpace(Text) && !Document.Blocks.Any(b => b is BlockUIContainer); }
        }

        /// <summary>
        /// Brings a box from TextBoxCache back to the state of a new one.
        /// </summary>
        public void ReviveFromCleanup()
        {
            AttachHandlers();
            ClearText();
            m_UniqueID = Guid.Empty;
            b_removable = true;
            b_selectable = true;
            i_animationIndex = -1;
            m_AnimationList = new List<Animation>();
            isModified = false;
            HasBeenSaved = false;
            ResizeIsOn = false;
            Resized = false;
            isSelected = false;
            containsHighlight = false;
            IsFullPanel = false;
            SearchRTF = null;
            SearchXaml = null;
            IsReadOnly = false;
            Visibility = Visibility.Visible;
            SpellCheck.IsEnabled = WPFInbox.CheckSpelling;
        }

        #endregion

        #region Content

        private TextRange AllText
        {
            get { return new TextRange(Document.ContentStart, Document.ContentEnd); }
        }

        public string Text
        {
            get { return AllText.Text; }
            set { AllText.Text = value ?? string.Empty; }
        }

        public string RTF
        {
            get { return Save(AllText, DataFormats.Rtf); }
            set
            {
                if (string.IsNullOrEmpty(value))
                    ClearText();
                else
                    Load(AllText, value, DataFormats.Rtf);
            }
        }

        /// <summary>
        /// The document as a serialized FlowDocument, the form RichTextConverter produces.
        /// </summary>
        public string Xaml
        {
            get { return XamlWriter.Save(Document); }
            set
            {
                if (string.IsNullOrEmpty(value))
                {
                    ClearText();
                    return;
                }
                b_loading = true;
                try
                {
                    object o = XamlReader.Parse(value);
                    if (o is FlowDocument)
                        Document = (FlowDocument)o;
                    else
                        Load(AllText, value, DataFormats.Xaml);
                }
                finally
                {
                    b_loading = false;
                }
            }
        }

        /// <summary>
        /// Setting replaces the selection with the given Xaml (a FlowDocument or a Xaml section).
        /// </summary>
        public string SelectionXAML
        {
            get { return Save(Selection, DataFormats.Xaml); }
            set
            {
                string section = value;
                object o = XamlReader.Parse(value);
                if (o is FlowDocument)
                {
                    FlowDocument doc = (FlowDocument)o;
                    section = Save(new TextRange(doc.ContentStart, doc.ContentEnd), DataFormats.Xaml);
                }
                Load(new TextRange(Selection.Start, Selection.End), section, DataFormats.Xaml);
            }
        }

        private static string Save(TextRange range, string format)
        {
            using (MemoryStream ms = new MemoryStream())
            {
                range.Save(ms, format);
                return Encoding.UTF8.GetString(ms.ToArray());
            }
        }

        private void Load(TextRange range, string data, string format)
        {
            b_loading = true;
            try
            {
                using (MemoryStream ms = new MemoryStream(Encoding.UTF8.GetBytes(data)))
                    range.Load(ms, format);
            }
            finally
            {
                b_loading = false;
            }
        }

        public void ClearText()
        {
            Document.Blocks.Clear();
            Document.Blocks.Add(new Paragraph());
        }

        /// <summary>
        /// Pastes the clipboard with its formatting, then reports the new selection.
        /// </summary>
        public void PasteRichText()
        {
            Paste();
            FindSelectionFontDetails();
        }

        /// <summary>
        /// Purple is the private ink colour: all-purple text is private, none is public, both is
        /// mixed; a box without text is transparent.
        /// </summary>
        public ContentsColor getContentsColor()
        {
            bool anyPrivate = false, anyPublic = false;
            foreach (Run run in Runs())
            {
                if (string.IsNullOrEmpty(run.Text))
                    continue;
                SolidColorBrush b = run.Foreground as SolidColorBrush;
                if (b != null && b.Color == Colors.Purple)
                    anyPrivate = true;
                else
                    anyPublic = true;
            }
            if (anyPrivate && anyPublic)
                return ContentsColor.isMix;
            if (anyPrivate)
                return ContentsColor.Purple;
            return anyPublic ? ContentsColor.isPublic : ContentsColor.Transparent;
        }

        private IEnumerable<Run> Runs()
        {
            for (TextPointer p = Document.ContentStart; p != null && p.CompareTo(Document.ContentEnd) < 0; p = p.GetNextContextPosition(LogicalDirection.Forward))
            {
                if (p.GetPointerContext(LogicalDirection.Backward) == TextPointerContext.ElementStart && p.Parent is Run)
                    yield return (Run)p.Parent;
            }
        }

        #endregion

        #region Formatting

        /// <summary>
        /// Colours the selection, or the text typed next; an empty box takes the colour whole.
        /// </summary>
        public void setColor(System.Drawing.Color color)
        {
            SolidColorBrush brush = new SolidColorBrush(color.ConvertFromDrawingColor());
            if (brush.CanFreeze)
                brush.Freeze();
            if (IsEmpty)
            {
                Foreground = brush;
                Document.Foreground = brush;
            }
            Selection.ApplyPropertyValue(TextElement.ForegroundProperty, brush);
        }

        /// <summary>
        /// Alignment of the selected paragraphs; Stretch justifies them.
        /// </summary>
        public HorizontalAlignment SelectionAlignment
        {
            get
            {
                object align = Selection.GetPropertyValue(Paragraph.TextAlignmentProperty);
                switch (align is TextAlignment ? (TextAlignment)align : TextAlignment.Left)
                {
                    case TextAlignment.Right: return HorizontalAlignment.Right;
                    case TextAlignment.Center: return HorizontalAlignment.Center;
                    case TextAlignment.Justify: return HorizontalAlignment.Stretch;
                    default: return HorizontalAlignment.Left;
                }
            }
            set
            {
                TextAlignment align = value == HorizontalAlignment.Right ? TextAlignment.Right
                    : value == HorizontalAlignment.Center ? TextAlignment.Center
                    : value == HorizontalAlignment.Stretch ? TextAlignment.Justify
                    : TextAlignment.Left;
                Selection.ApplyPropertyValue(Paragraph.TextAlignmentProperty, align);
                FindSelectionFontDetails();
            }
        }

        public void SetBold()
        {
            EditingCommands.ToggleBold.Execute(null, this);
            FindSelectionFontDetails();
        }

        public void SetItalic()
        {
            EditingCommands.ToggleItalic.Execute(null, this);
            FindSelectionFontDetails();
        }

        public void SetUnderline()
        {
            EditingCommands.ToggleUnderline.Execute(null, this);
            FindSelectionFontDetails();
        }

        /// <summary>
        /// size is in points when inPoints is set, else in WPF units.
        /// </summary>
        public void SetFontSize(double size, bool inPoints)
        {
            Selection.ApplyPropertyValue(TextElement.FontSizeProperty, inPoints ? size.ToWPFFont() : size);
            FindSelectionFontDetails();
        }

        public void SetFontFace(string fontFamily)
        {
            Selection.ApplyPropertyValue(TextElement.FontFamilyProperty, new FontFamily(fontFamily));
            FindSelectionFontDetails();
        }

        /// <summary>
        /// 1 toggles a bulleted list, 2 a numbered one.
        /// </summary>
        public void SetBullets(int style)
        {
            if (style == 1)
                EditingCommands.ToggleBullets.Execute(null, this);
            else if (style == 2)
                EditingCommands.ToggleNumbering.Execute(null, this);
            FindSelectionFontDetails();
        }

        /// <summary>
        /// 0 single, 1 one and a half, 2 double spacing for the selected paragraphs.
        /// </summary>
        public void SetLineSpacing(int spacing)
        {
            foreach (Paragraph p in SelectedParagraphs())
                RichTextConverter.SetLineSpacing((LineSpacing)spacing, p);
            FindSelectionFontDetails();
        }

        public void UpdateLineSpacingUI()
        {
            FindSelectionFontDetails();
        }

        public void Indent()
        {
            EditingCommands.IncreaseIndentation.Execute(null, this);
        }

        public void Outdent()
        {
            EditingCommands.DecreaseIndentation.Execute(null, this);
        }

        public void InsertTab()
        {
            Selection.Text = "\t";
            Selection.Select(Selection.End, Selection.End);
        }

        private IEnumerable<Paragraph> SelectedParagraphs()
        {
            Paragraph first = Selection.Start.Paragraph, last = Selection.End.Paragraph;
            if (first == null)
                yield break;
            bool inside = false;
            foreach (Paragraph p in RichTextConverter.getParagraphs(Document))
            {
                if (p == first)
                    inside = true;
                if (inside)
                    yield return p;
                if (p == last || last == null)
                    break;
            }
        }

        /// <summary>
        /// Reports the selection's font, colour, style, size in points, alignment (0 left, 1 right,
        /// 2 centre, -1 mixed), list (0 none, 1 bullets, 2 to 5 numbered) and line spacing. Mixed
        /// values come as an empty family, an empty colour and size -1.
        /// </summary>
        public void FindSelectionFontDetails()
        {
            if (RichTextBoxSelectionChanged == null)
                return;
            TextSelection s = Selection;
            object family = s.GetPropertyValue(TextElement.FontFamilyProperty);
            object fg = s.GetPropertyValue(TextElement.ForegroundProperty);
            object weight = s.GetPropertyValue(TextElement.FontWeightProperty);
            object style = s.GetPropertyValue(TextElement.FontStyleProperty);
            object decorations = s.GetPropertyValue(Inline.TextDecorationsProperty);
            object size = s.GetPropertyValue(TextElement.FontSizeProperty);
            object align = s.GetPropertyValue(Paragraph.TextAlignmentProperty);

            string ftFamily = family is FontFamily ? family.ToString() : string.Empty;
            System.Drawing.Color color = fg is SolidColorBrush ? ((SolidColorBrush)fg).Color.ConvertFromMediaColor() : System.Drawing.Color.Empty;
            bool bold = weight is FontWeight && (FontWeight)weight == FontWeights.Bold;
            bool italic = style is FontStyle && (FontStyle)style == FontStyles.Italic;
            bool underline = decorations is TextDecorationCollection && ((TextDecorationCollection)decorations).Any(d => d.Location == TextDecorationLocation.Underline);
            float points = size is double ? (float)((double)size * 72.0 / 96.0) : -1;
            int jStyle = -1;
            if (align is TextAlignment)
            {
                switch ((TextAlignment)align)
                {
                    case TextAlignment.Left: jStyle = 0; break;
                    case TextAlignment.Right: jStyle = 1; break;
                    case TextAlignment.Center: jStyle = 2; break;
                }
            }
            int bulletStyle = 0;
            List list = s.Start.Paragraph != null ? s.Start.Paragraph.Parent is ListItem ? ((ListItem)s.Start.Paragraph.Parent).List : null : null;
            if (list != null)
                bulletStyle = list.IsBulletted() ? 1 : list.IsNumbered() ? 2 : 0;
            int lineSpacing = (int)RichTextConverter.getLineSpacingMultiplier(s.Start.Paragraph);

            RichTextBoxSelectionChanged(ftFamily, color, bold, italic, underline, points, jStyle, bulletStyle, lineSpacing);
        }

        /// <summary>
        /// Text mode keeps the list style of the caret while it is paused, so an emptied box
        /// starts in the same list when it resumes.
        /// </summary>
        public void PersistListState()
        {
            Paragraph p = CaretPosition.Paragraph;
            m_persistedMarker = p != null && p.Parent is ListItem ? ((ListItem)p.Parent).List.MarkerStyle : (TextMarkerStyle?)null;
        }

        public void LoadPersistedListState()
        {
            if (m_persistedMarker == null)
                return;
            if (m_persistedMarker == TextMarkerStyle.Disc || m_persistedMarker == TextMarkerStyle.Circle || m_persistedMarker == TextMarkerStyle.Square || m_persistedMarker == TextMarkerStyle.Box)
                EditingCommands.ToggleBullets.Execute(null, this);
            else if (m_persistedMarker != TextMarkerStyle.None)
                EditingCommands.ToggleNumbering.Execute(null, this);
        }

        /// <summary>
        /// Puts the spelling suggestions for the word at the caret at the top of the context menu.
        /// </summary>
        public void SetSpellingSuggestions()
        {
            if (ContextMenu == null)
                return;
            foreach (MenuItem old in ContextMenu.Items.OfType<MenuItem>().Where(m => "spelling".Equals(m.Tag)).ToList())
                ContextMenu.Items.Remove(old);
            foreach (Separator old in ContextMenu.Items.OfType<Separator>().Where(m => "spelling".Equals(m.Tag)).ToList())
                ContextMenu.Items.Remove(old);

            SpellingError error = GetSpellingError(CaretPosition);
            if (error == null)
                return;
            int index = 0;
            foreach (string suggestion in error.Suggestions.Take(5))
            {
                MenuItem item = new MenuItem();
                item.Header = suggestion;
                item.FontWeight = FontWeights.Bold;
                item.Command = EditingCommands.CorrectSpellingError;
                item.CommandParameter = suggestion;
                item.CommandTarget = this;
                item.Tag = "spelling";
                ContextMenu.Items.Insert(index++, item);
            }
            if (index > 0)
                ContextMenu.Items.Insert(index, new Separator() { Tag = "spelling" });
        }

        #endregion

        #region Handlers

        private void AttachHandlers()
        {
            if (b_handlersAttached)
                return;
            b_handlersAttached = true;
            TextChanged += NordeDorRichTextBox_TextChanged;
            SelectionChanged += NordeDorRichTextBox_SelectionChanged;
            SizeChanged += NordeDorRichTextBox_SizeChanged;
            GotKeyboardFocus += NordeDorRichTextBox_GotKeyboardFocus;
            MouseEnter += NordeDorRichTextBox_PointerEnter;
            MouseLeave += NordeDorRichTextBox_PointerLeave;
            StylusEnter += NordeDorRichTextBox_PointerEnter;
            StylusLeave += NordeDorRichTextBox_PointerLeave;
        }

        private void DetachHandlers()
        {
            if (!b_handlersAttached)
                return;
            b_handlersAttached = false;
            TextChanged -= NordeDorRichTextBox_TextChanged;
            SelectionChanged -= NordeDorRichTextBox_SelectionChanged;
            SizeChanged -= NordeDorRichTextBox_SizeChanged;
            GotKeyboardFocus -= NordeDorRichTextBox_GotKeyboardFocus;
            MouseEnter -= NordeDorRichTextBox_PointerEnter;
            MouseLeave -= NordeDorRichTextBox_PointerLeave;
            StylusEnter -= NordeDorRichTextBox_PointerEnter;
            StylusLeave -= NordeDorRichTextBox_PointerLeave;
        }

        private void NordeDorRichTextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            isModified = true;
            HasBeenSaved = false;
            if (b_loading)
                return;
            try
            {
                if (!Resized && !IsFullPanel && !double.IsNaN(Height))
                {
                    double needed = ExtentHeight + Padding.Top + Padding.Bottom + BorderThickness.Top + BorderThickness.Bottom;
                    if (needed > Height)
                        Height = needed;
                }
                else if (ResizeIsOn && IsFullPanel)
                {
                    ShrinkToFit();
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Steps every font size down by a tenth until the text fits the panel or reaches the
        /// smallest size.
        /// </summary>
        private void ShrinkToFit()
        {
            UpdateLayout();
            for (int i = 0; i < 20 && ExtentHeight > ViewportHeight && ViewportHeight > 0; i++)
            {
                bool changed = false;
                foreach (Run run in Runs().ToList())
                {
                    if (run.FontSize > MIN_FONT_SIZE)
                    {
                        run.FontSize = Math.Max(MIN_FONT_SIZE, run.FontSize * 0.9);
                        changed = true;
                    }
                }
                if (!changed)
                    break;
                UpdateLayout();
            }
        }

        private void NordeDorRichTextBox_SelectionChanged(object sender, RoutedEventArgs e)
        {
            if (!IsKeyboardFocused)
                return;
            FindSelectionFontDetails();
            if (AutoScrollToCaret != null)
            {
                Rect caret = CaretPosition.GetCharacterRect(LogicalDirection.Forward);
                double left = InkCanvas.GetLeft(this), top = InkCanvas.GetTop(this);
                if (double.IsNaN(left)) left = 0;
                if (double.IsNaN(top)) top = 0;
                if (!caret.IsEmpty)
                    AutoScrollToCaret(new System.Drawing.Point((int)(left + caret.X), (int)(top + caret.Bottom)));
            }
        }

        private void NordeDorRichTextBox_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (DySizeChanged != null)
                DySizeChanged(this, new DySizeChangedEventArgs(e.NewSize));
        }

        private void NordeDorRichTextBox_GotKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            if (!IsReadOnly && ChangeTextBarVisible != null)
                ChangeTextBarVisible(true, true);
        }

        private void NordeDorRichTextBox_PointerEnter(object sender, EventArgs e)
        {
            if (!IsReadOnly && RequestBlockDynamicRenderer != null)
                RequestBlockDynamicRenderer(true);
        }

        private void NordeDorRichTextBox_PointerLeave(object sender, EventArgs e)
        {
            if (RequestBlockDynamicRenderer != null)
                RequestBlockDynamicRenderer(false);
        }

        #endregion
    }
}

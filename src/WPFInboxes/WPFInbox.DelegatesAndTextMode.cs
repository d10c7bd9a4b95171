/*
 * Part of the WPFInbox canvas control: declares its event delegate types and static settings, and
 * handles the full-panel text mode, pointer broadcasting, search highlighting and the context
 * menu. In text mode, setTextModeVisible enables fullScreenTextBoxMod for the instructor or
 * fullScreenTextBoxPart for anyone else, and disables the other one. A text-mode timer calls
 * sendTextModeUpdate when either box is modified, which copies its RTF and Xaml onto
 * dScroll.CurrentPage, marks the book and page dirty, and raises ModifiedEvent and NewObjectEvent.
 * The pointer timer and the paste handler share _ptEnd, which holds the point a pointer command or
 * a paste uses.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Reflection;
using System.Windows;
using System.Windows.Media;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Input;
using System.Resources;
using System.Runtime.InteropServices;
using System.Windows.Media.Animation;
using System.Windows.Automation.Peers;
using System.Windows.Automation.Provider;
using System.Windows.Threading;
using System.Windows.Documents;

using NordeDor.Interop;

using NordeDor;

using NordeDor.Common;

using NordeDor.ElviLio;
using NordeDor.ElviLio.Commands;
using NordeDor.ElviLio.Enums;
using NordeDor.ElviLio.Graphics;
using NordeDor.ElviLio.WPFUtilities;
using NordeDor.ElviLio.Media;


using Pointer = NordeDor.ElviLio.Commands.Pointer;
namespace NordeDor.ElviLio.Controls
{
    public partial class WPFInbox : BaseBox
    {
        #region Events

        public delegate void ModifiedEventHandler();
        
        public delegate void PageChangedEventHandler(int CurPage, int TotalPages);
        public delegate void PageChangingEventHandler(int currentPage);
        public delegate void ActiveInboxOwnerChangedEventHandler();
        public delegate void NavigationKeyPressedEventHandler(System.Windows.Forms.Keys keyPressed);
        public delegate void SelectedChangedEventHandler(bool selected);
        enum ContentType
        {
            Text,
            RTF,
            Xaml,
            XamlPackage,
        }
        public delegate void editLabelEventHandler(string sAddress, string sAlias, System.Drawing.Color theColor, bool bUseToolTip, Guid gTagID);

        public delegate void SelectionContainsAnimatableChangedEventHandler(bool enabled, bool multiSelected, int index);

        public delegate void PreviewAnimationEnabledChangedEventHandler(bool enabled);

        public delegate void NextAnimationEnabledChangedEventHandler(bool enabled);

        public delegate void ChangedToolEventHandler(toolType newTool, bool setValues);

        public delegate void PageAddedEventHandler(int CurPage, int TotalPage);
        
        public delegate void RequestExitPreviewAnimationHandler();
        
        public delegate void BrowserFlagChangedEventHandler();
        
        public delegate void WebPanelVisibleChangedEventHandler(bool isVisible, bool isTag, System.Windows.Point ptLocation);
        
        public delegate void RichTextBox_GotFocusEventHandler();

        public delegate void PenInversionChangedHandler(BoxType sender, bool value);

        public delegate void CheckSpellingChangedHandler(bool value);

        private delegate void IgnorePressureChangedHandler(bool value);
        private delegate void RealTimeSmoothingChangedHandler(bool value);

        public delegate void LostNodeEventHandler();

        public delegate void AddPageToSessionEventHandler(Page p);

        public delegate void RequestDefaultPrivateNotesBackgroundPreferenceChangeEventHandler(string bg);

        public delegate void LaunchPollDelegate(DPoll poll);

        public delegate void RichTextCursorLocationEventHandler(System.Drawing.Point curLoc);

        public delegate void RichTextFontChangedEventHandler(String ftFamily, System.Drawing.Color c, bool b, bool i, bool u, float size, int jStyle, int bulletStyle, int lineNumbering);

        public delegate void cmRefreshClickedEventHandler();

        public delegate void InboxBackgroundChangedEventHandler();
        
        public delegate void InboxDeletePanel();

        public delegate void RequestInsertBackgroundEventHandler();

        public delegate void NewCommandEventHandler(CommandsObject cmd);

        public delegate void NewObjectEventHandler(NordeDorObject o, int pNum);

        public delegate void NewObjectsEventHandler(List<GraphicsObject> arrList, int pNum);

        public delegate void PanelLinkClickEventHandler(int destPanel);

        /// <summary>
        /// Both parameters are ref, so a handler can replace the DPoll instance and set Cancelled
        /// for the caller to read back afterwards.
        /// </summary>
        public delegate void EditPollRequestedHandler(ref DPoll d, ref bool Cancelled);

        public delegate void SetEmbeddedPollBarVisibleEventHandler(bool toggle, System.Drawing.Color color, int fontSize);
        public delegate void SetTextBarVisibleEventHandler(bool toggle, bool showTab);

        public delegate void PageCompleteEventHandler(string imageLocation, Guid filmstripID, Guid pageID, int pageNumber);
        #endregion
        
        # region Members
        /// <summary>
        /// These fields are static, so every WPFInbox in the process shares them; a change made
        /// through one inbox is seen by all others.
        /// </summary>
        private static BoxType _bActiveInboxOwner = BoxType.Document;
        private static bool _bIgnorePressure = false;
        private static bool _bRealTimeSmoothing = false;
        private static bool _bCheckSpelling = true;
        private static NordeDor.ElviLio.Enums.BrowserFlag bf_BrowserFlag = NordeDor.ElviLio.Enums.BrowserFlag.dkBrowserFlag_FireFox;

        #region Private Functions
        /// <summary>
        /// Forwards the rich text box's font state unchanged to this inbox's subscribers; the null
        /// check skips the call when nobody has subscribed.
        /// </summary>
        private void RichTextBox_RichTextFontChanged(String ftFam, System.Drawing.Color color, bool bold, bool italic, bool underline, float size, int jStyle, int bulletStyle, int lineSpacing)
        {
            if (RichTextFontChangedEvent != null)
                RichTextFontChangedEvent(ftFam, color, bold, italic, underline, size, jStyle, bulletStyle, lineSpacing);
        }

        private void richTB_IsKeyboardFocusedChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
        }
        /// <summary>
        /// Sets the box width so its right edge lands at canvas x 1012 before pasting; for example,
        /// a box whose InkCanvas.Left is 200 becomes 812 wide.
        /// </summary>
        private void pasteResizingRichTextBox(NordeDorRichTextBox richTB)
        {

            double width = richTB.Width;
            TextPointer currentPointer = richTB.Selection.Start.GetNextContextPosition(LogicalDirection.Backward);
            richTB.Width = 1012 - (double)richTB.GetValue(InkCanvas.LeftProperty);
            richTB.PasteRichText();
        }
        /// <summary>
        /// True only when the change came from the active rich text box; a change in any other box
        /// resets the flag to false.
        /// </summary>
        private void richTB_TextChanged(object sender, TextChangedEventArgs e)
        {
            _bSelectionChanged = (sender == activeRichTextBox);
        }
        /// <summary>
        /// Does nothing unless this inbox is Active. Focus moves to the enabled box only if this
        /// inbox already owns focus, and ink editing is set to None so the canvas stops taking
        /// strokes while text mode is on.
        /// </summary>
        private void setTextModeVisible()
        {
            if (Active)
            {
                if (m_UserType == ObjectUserType.Instructor)
                {
                    DisableFullPanelText(fullScreenTextBoxPart);
                    EnableFullPanelText(fullScreenTextBoxMod);
                    if (IsFocusOwner)
                    {
                        FocusManager.SetFocusedElement(FocusManager.GetFocusScope(fullScreenTextBoxMod), fullScreenTextBoxMod);
                    }
                }
                else
                {
                    DisableFullPanelText(fullScreenTextBoxMod);
                    EnableFullPanelText(fullScreenTextBoxPart);
                    if (IsFocusOwner)
                    {
                        FocusManager.SetFocusedElement(FocusManager.GetFocusScope(fullScreenTextBoxPart), fullScreenTextBoxPart);
                    }
                }
                localTool.activeTextMode = true;
                MyCanvas.EditingMode = InkCanvasEditingMode.None;
            }
        }

        /// <summary>
        /// Each box is handled on its own and only while its HasBeenSaved is false; the flag is set
        /// first, so a second call before it is reset sends nothing. Each save wraps the box's RTF
        /// and Xaml in an EditDet keyed by g_TextModeModID or g_TextModePartID, inside a new
        /// EditObj with a fresh GUID, then raises ModifiedEvent and NewObjectEvent with the active
        /// page.
        /// </summary>
        private void sendTextModeUpdate()
        {
            if (!fullScreenTextBoxMod.HasBeenSaved)
            {
                fullScreenTextBoxMod.HasBeenSaved = true;
                dScroll.CurrentPage.TextModeContentsMod = fullScreenTextBoxMod.RTF;
                dScroll.CurrentPage.TextModeContentsModXaml = fullScreenTextBoxMod.Xaml;
                EditObj eo = new EditObj(Guid.NewGuid(), (int)userType, true);
                EditDet ed = new EditDet(g_TextModeModID, dScroll.CurrentPage.TextModeContentsMod, dScroll.CurrentPage.TextModeContentsModXaml);
                eo.EditList.Add(ed);
                dScroll.Book.isModified = true;
                dScroll.CurrentPage.IsDirty = true;
                dScroll.CurrentPage.canResizeFontMod = fullScreenTextBoxMod.ResizeIsOn;
                if (ModifiedEvent != null) ModifiedEvent();
                // The instructor box counts as private when its contents colour is Red; the flag
                // goes onto both the page and the edit object before the event is raised, while
                // the Part block sets no privacy flag.
                eo.isPrivate = fullScreenTextBoxMod.getContentsColor() == ContentsColor.Red;
                dScroll.CurrentPage.isTextModePrivate = eo.isPrivate;
                if (NewObjectEvent != null)
                    NewObjectEvent(eo, dScroll.activePage);
            }
            if (!fullScreenTextBoxPart.HasBeenSaved)
            {
                fullScreenTextBoxPart.HasBeenSaved = true;
                dScroll.CurrentPage.TextModeContentsPart = fullScreenTextBoxPart.RTF;
                dScroll.CurrentPage.TextModeContentsPartXaml = fullScreenTextBoxPart.Xaml;
                EditObj eo = new EditObj(Guid.NewGuid(), (int)userType, true);
                EditDet ed = new EditDet(g_TextModePartID, dScroll.CurrentPage.TextModeContentsPart, dScroll.CurrentPage.TextModeContentsPartXaml);
                eo.EditList.Add(ed);
                dScroll.Book.isModified = true;
                dScroll.CurrentPage.canResizeFontPart = fullScreenTextBoxPart.ResizeIsOn;
                dScroll.CurrentPage.IsDirty = true;
                if (ModifiedEvent != null) ModifiedEvent();
                if (NewObjectEvent != null)
                    NewObjectEvent(eo, dScroll.activePage);
            }
        }

        /// <summary>
        /// Both boxes must exist before either is checked; a change in just one of them is enough
        /// to start the save.
        /// </summary>
        private void OnTextModeUpdateTimer_Tick(object sender, EventArgs e)
        {
            if (fullScreenTextBoxMod != null && fullScreenTextBoxPart != null)
            {
                if (fullScreenTextBoxMod.isModified || fullScreenTextBoxPart.isModified)
                {
                    sendTextModeUpdate();
                }
            }
        }
        /// <summary>
        /// While the pointer tool is active and the user is the instructor, at most one Pointer
        /// command goes out per tick, and only if the pointer moved since the last one. In any
        /// other state the timer clears the moved flag and stops itself.
        /// </summary>
        private void timPointer_Tick(object sender, EventArgs e)
        {		    

		    if (localTool.activePointer && userType == ObjectUserType.Instructor)
			{
				if (_bPointerHasMoved)
				{
                    // While the mouse is over the canvas, the adorner stops drawing its own
                    // pointer and is redrawn without it.
                    if (MyCanvas.IsMouseOver && m_CanvasAdorner.DrawPointer)
                    {
                        m_CanvasAdorner.DrawPointer = false;
                        m_CanvasAdorner.InvalidateVisual();
                    }
                    // X is shifted left by 32, so _ptEnd at (500, 300) sends (468, 300), the same
                    // point saved below. The command is built with LastPanelPointered before that
                    // is updated to the active page, so it carries the panel of the previous
                    // pointer.
                    Pointer p = new Pointer(new NordeDor.ElviLio.DPoint((int)_ptEnd.X - 32, (int)_ptEnd.Y), localTool.LastPanelPointered, 2, DEFAULT_WIDTH, DEFAULT_HEIGHT);
                    localTool.LastPanelPointered = dScroll.activePage;
		            
					if( NewCommandEvent != null)
						NewCommandEvent(p);
                    _dptLastPointerSpot = new System.Windows.Point(_ptEnd.X - 32, _ptEnd.Y);
					_bPointerHasMoved = false;
				}
			}
			else
			{
				_bPointerHasMoved = false;
				timPointer.Stop();
			}
		}

        /// <summary>
        /// A null box is allowed, and the text bar is hidden either way; exceptions are logged and
        /// not rethrown.
        /// </summary>
        private void DisableFullPanelText(NordeDorRichTextBox richTB)
        {
            try
            {
                if (richTB != null)
                {
                    richTB.Focusable = false;
                    richTB.IsReadOnly = true;
                    richTB.isSelected = false;
                    richTB.Selectable = false;
                    richTB.IsTabStop = false;
                }
                callSetTextBarVisible(false,false);
                
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// A box whose whole text is a single "\r\n" is cleared first. A null box throws inside the
        /// try and ends up in the log. Focus is set without checking IsFocusOwner, and the text bar
        /// is shown with its tab.
        /// </summary>
        private void EnableFullPanelText(NordeDorRichTextBox richTB)
        {
            try
            {
                if (richTB.Text == "\r\n")
                {
                    richTB.ClearText();
                }
                //to enable the text editing:
                richTB.Focusable = true;
                richTB.IsReadOnly = false;
                richTB.isSelected = true;
                richTB.Selectable = true;
                richTB.InvalidateVisual();
                FocusManager.SetFocusedElement(FocusManager.GetFocusScope(richTB), richTB);
                callSetTextBarVisible(true,true);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }
        #endregion

        #region SearchBoxCode
        /// <summary>
        /// Finds the rich text box by GUID, clears every background in it, then lists its non-empty
        /// Runs in document order. iCurrentRun picks one run, and index is the character offset
        /// inside it where the search starts. For example, with run text "cat Cat", toSelect "cat",
        /// index 1 and no MatchCase, IndexOf starting at 1 ignores case, finds 4, and offsets 4 to
        /// 7 get a GreenYellow background. If the box is found but index is 504 or more,
        /// backgrounds are cleared only when the box is already modified.
        /// </summary>
        public void highlightFoundText(System.Guid inGuid, int iCurrentRun, string toSelect, int index, FindOptions options)
        {
            NordeDorRichTextBox toFind = null;
            toFind = findRichTextBox(inGuid);
            if (toFind != null && index < 504)
            {
                TextRange rangeOfText = new TextRange(toFind.Document.ContentStart, toFind.Document.ContentEnd);
                rangeOfText.ApplyPropertyValue(TextElement.BackgroundProperty, null);
                List<Run> runs = new List<Run>();
                // A position whose backward context is ElementStart and whose parent is a Run sits
                // just inside that run's start, so each non-empty Run is added once.
                for (TextPointer nextPointer = toFind.Document.ContentStart; nextPointer.CompareTo(toFind.Document.ContentEnd) < 0; nextPointer = nextPointer.GetNextContextPosition(LogicalDirection.Forward))
                {
                    TextPointerContext context = nextPointer.GetPointerContext(LogicalDirection.Backward);
                    if (context == TextPointerContext.ElementStart && nextPointer.Parent is Run && !string.IsNullOrEmpty(((Run)nextPointer.Parent).Text))
                    {
                        runs.Add((Run)nextPointer.Parent);
                    }
                }
                if (iCurrentRun < runs.Count)
                {
                    Run currentRun = runs[iCurrentRun];
                    currentRun.ContentStart.GetPositionAtOffset(index);
                    string currentText = currentRun.Text;
                    // When iCurrentRun or index is out of range, only the earlier clearing has any
                    // effect and the flags below are left unchanged.
                    if (index < currentText.Length)
                    {
                        int startingIndex = currentText.IndexOf(toSelect, index, options.HasFlag(FindOptions.MatchCase) ? StringComparison.CurrentCulture : StringComparison.CurrentCultureIgnoreCase);
                        if (startingIndex > -1)
                        {
                            // SearchBox.IsWholeWord takes the run by ref and may replace it, so
                            // the highlight offsets are measured from the run it leaves in
                            // currentRun.
                            if (options.HasFlag(FindOptions.MatchWholeWord))
                            {
                                TextRange wholeWordRange = new TextRange(currentRun.ContentStart.GetPositionAtOffset(startingIndex, LogicalDirection.Forward),
                                                                         currentRun.ContentStart.GetPositionAtOffset(startingIndex + toSelect.Length, LogicalDirection.Backward));
                                if (SearchBox.IsWholeWord(wholeWordRange, ref currentRun))
                                {
                                    TextPointer selStart = currentRun.ContentStart.GetPositionAtOffset(startingIndex, LogicalDirection.Forward);
                                    TextPointer selEnd = currentRun.ContentStart.GetPositionAtOffset(startingIndex + toSelect.Length, LogicalDirection.Backward);
                                    TextRange range = new TextRange(selStart, selEnd);
                                    range.ApplyPropertyValue(TextElement.BackgroundProperty, System.Windows.Media.Brushes.GreenYellow);
                                }
                            }
                            else
                            {
                                TextPointer selStart = currentRun.ContentStart.GetPositionAtOffset(startingIndex, LogicalDirection.Forward);
                                TextPointer selEnd = currentRun.ContentStart.GetPositionAtOffset(startingIndex + toSelect.Length, LogicalDirection.Backward);
                                TextRange range = new TextRange(selStart, selEnd);
                                range.ApplyPropertyValue(TextElement.BackgroundProperty, System.Windows.Media.Brushes.GreenYellow);
                            }
                        }
                        // This runs whether or not a match was found: the selection collapses to
                        // the document start, and the box is marked modified and highlighted so
                        // ClearTextBoxHighlight will find it.
                        toFind.Selection.Select(toFind.Document.ContentStart.GetPositionAtOffset(0), toFind.Document.ContentStart.GetPositionAtOffset(0));
                        toFind.isModified = true;
                        toFind.containsHighlight = true;
                        return;
                    }
                }
            }
            else if (toFind != null && toFind.isModified)
            {
                TextRange rangeOfText = new TextRange(toFind.Document.ContentStart, toFind.Document.ContentEnd);
                rangeOfText.ApplyPropertyValue(TextElement.BackgroundProperty, null);
            }
        }
        /// <summary>
        /// removes the highlighting from the first rich text box that has it
        /// </summary>
        public void ClearTextBoxHighlight() 
        {
            foreach (NordeDorRichTextBox item in MyCanvas.Children.OfType<NordeDorRichTextBox>())
            {
                if (item != null && item.containsHighlight)
                {
                    TextRange rangeOfText = new TextRange(item.Document.ContentStart, item.Document.ContentEnd);
                    rangeOfText.ApplyPropertyValue(TextElement.BackgroundProperty, null);
                    if (!item.Removable)
                    {
                        if (item.UserType == ObjectUserType.Instructor)
                        {
                            dScroll.Book.GetPages(PageNo).TextModeContentsMod = item.RTF;
                            dScroll.Book.GetPages(PageNo).TextModeContentsModXaml = item.Xaml;
                        }
                        else
                        {
                            dScroll.Book.GetPages(PageNo).TextModeContentsPart = item.RTF;
                            dScroll.Book.GetPages(PageNo).TextModeContentsPartXaml = item.Xaml;
                        }
                    }
                    item.containsHighlight = false;
                    break;
                }
            }
        }
       #endregion
        #endregion
        #region Context Menu

        private void cmItemCut_Click(object sender, RoutedEventArgs e)
        {
            Cut();
        }
        private void cmItemCopy_Click(object sender, RoutedEventArgs e)
        {
            Copy();
        }
        /// <summary>
        /// The paste point is the spot where the context menu opened. Only the item named
        /// "cmTBPaste" calls Paste(false); every other paste item calls Paste(true).
        /// </summary>
        private void cmItemPaste_Click(object sender, RoutedEventArgs e)
        {
            _ptEnd = _ptContext;
            if (((MenuItem)sender).Name == "cmTBPaste")
                Paste(false);           
            else            
                Paste(true);

        }
        private void cmItemDelete_Click(object sender, RoutedEventArgs e)
        {
            Delete();
        }
        /// <summary>
        /// Commit runs before the panel is selected, so Selected applies to the panel after any
        /// pending edit has been committed.
        /// </summary>
        private void cmItemSelectPanel_Click(object sender, RoutedEventArgs e)
        {
            Commit();
            Selected = true;
        }
        /// <summary>
        /// Copy runs after Selected is set, so it acts on the panel selection.
        /// </summary>
        private void cmItemCopyPanel_Click(object sender, RoutedEventArgs e)
        {
            Commit();
            Selected = true;
            Copy();
        }
        /// <summary>
        /// The same GUID strings appear in the default-background handlers and in the check marks
        /// in cmDefault_Opened, so all of them must stay in step.
        /// </summary>
        private void cmItemLined_Click(object sender, RoutedEventArgs e)
        {
            insertBackground("22F0DACB-E74A-4F3E-AFA5-F580FC79EAD7");
        }
        private void cmItemGraph_Click(object sender, RoutedEventArgs e)
        {
            insertBackground("5C9A4156-3F7F-417B-B37D-46E03E7EE188");
        }
        private void cmItemOther_Click(object sender, RoutedEventArgs e)
        {
            // Choosing the background is left to the subscriber; without one, the click does
            // nothing.
            if( RequestInsertBackgroundEvent != null)
                RequestInsertBackgroundEvent();
        }
        /// <summary>
        /// An empty string goes to insertBackground in place of a GUID.
        /// </summary>
        private void cmItemBlank_Click(object sender, RoutedEventArgs e)
        {
            insertBackground("");
        }
        /// <summary>
        /// The scroller refresh is skipped in projector mode, but cmRefreshClickedEvent is raised
        /// in every mode.
        /// </summary>
        private void cmItemRefresh_Click(object sender, RoutedEventArgs e)
        {
            if (MyBoxType != BoxType.ProjectorMode)
            {
                dScroll.refresh();
            }
            if (cmRefreshClickedEvent != null)
                cmRefreshClickedEvent();
        }
        /// <summary>
        /// An empty string gives Guid.Empty. Any other string is parsed by new Guid, which throws
        /// FormatException for text that is not a GUID. Subscribers receive the string exactly as
        /// passed in.
        /// </summary>
        private void SetDefaultPrivateNotesBG(string bgString)
        {
            if (bgString != "")
            {
                dScroll.PrivateNotesBG = new Guid(bgString);
            }
            else
            {
                dScroll.PrivateNotesBG = Guid.Empty;
            }
            if (RequestDefaultPrivateNotesBackgroundPreferenceChangeEvent != null)
                RequestDefaultPrivateNotesBackgroundPreferenceChangeEvent(bgString);
        }
        /// <summary>
        /// The default-background items act only in a PrivateNotes inbox; in any other box type
        /// they do nothing.
        /// </summary>
        private void cmItemDefLined_Click(object sender, RoutedEventArgs e)
        {
            if (MyBoxType == BoxType.PrivateNotes)
            {
                SetDefaultPrivateNotesBG("22F0DACB-E74A-4F3E-AFA5-F580FC79EAD7");
            }
        }
        private void cmItemDefGraph_Click(object sender, RoutedEventArgs e)
        {
            if (MyBoxType == BoxType.PrivateNotes)
            {
                SetDefaultPrivateNotesBG("5C9A4156-3F7F-417B-B37D-46E03E7EE188");
            }
        }
        private void cmItemDefBlank_Click(object sender, RoutedEventArgs e)
        {
            if (MyBoxType == BoxType.PrivateNotes)
            {
                // Passes the zero GUID's text rather than "", so it takes the parse branch and
                // still sets Guid.Empty; the event receives the zero-GUID string.
                SetDefaultPrivateNotesBG(Guid.Empty.ToString());
            }
        }

        /// <summary>
        /// RemoveAudioReferences is applied to the result of Copy() and not to CurrentPage itself,
        /// and that page is what AddPageToSessionEvent receives.
        /// </summary>
        private void cmItemSendToSession_Click(object sender, RoutedEventArgs e)
        {
            Page CoPage = (Page)dScroll.CurrentPage.Copy();
            CoPage.RemoveAudioReferences();
            if (AddPageToSessionEvent != null)
                AddPageToSessionEvent(CoPage);
        }
        #region cmPopupMenu
        /// <summary>
        /// Acts only on the ContextMenu named "cmDefault"; the paste item is found at the index
        /// given by ContextMenuItemNames.Paste. When the clipboard holds the "NordeDorPage" format,
        /// the item reads PastePanel and is enabled outside a session or for the instructor. A
        /// clipboard error disables it. The three default-background items are then checked to
        /// match dScroll.PrivateNotesBG.
        /// </summary>
        private void cmDefault_Opened(object sender, RoutedEventArgs e)
        {
            if (sender is ContextMenu == false) return;
            ContextMenu cm = (ContextMenu)sender;
            if (cm.Name == "cmDefault")
            {
                MenuItem cmItemPaste = (MenuItem)cm.Items[(int)ContextMenuItemNames.Paste];
                try
                {
                    if (Clipboard.GetDataObject().GetDataPresent("NordeDorPage"))
                    {
                        cmItemPaste.Header = NordeDor.ElviLio.Controls.Properties.Resources.PastePanel;
                        cmItemPaste.IsEnabled = !dScroll.InSession || userType == ObjectUserType.Instructor;
                    }
                    else
                    {
                        cmItemPaste.Header = NordeDor.ElviLio.Controls.Properties.Resources.Paste;
                        cmItemPaste.IsEnabled = true;
                    }
                }
                catch(Exception ex)
                {
                    Log.WriteException(ex);
                    cmItemPaste.Header = NordeDor.ElviLio.Controls.Properties.Resources.Paste;
                    cmItemPaste.IsEnabled = false;
                }
                if (cmDefaultPrivateNotesBackground != null)
                {
                    ((MenuItem)cmDefaultPrivateNotesBackground.Items[0]).IsChecked = dScroll.PrivateNotesBG.Equals(new Guid("22F0DACB-E74A-4F3E-AFA5-F580FC79EAD7"));
                    ((MenuItem)cmDefaultPrivateNotesBackground.Items[1]).IsChecked = dScroll.PrivateNotesBG.Equals(new Guid("5C9A4156-3F7F-417B-B37D-46E03E7EE188"));
                    ((MenuItem)cmDefaultPrivateNotesBackground.Items[2]).IsChecked = dScroll.PrivateNotesBG.Equals(Guid.Empty);
                }
            }
        }
        #endregion
        #endregion
        #region Public Functions

        
        /// <summary>
        /// Sets the drawing colour and the foreground of both text boxes and their documents; the
        /// instructor box's document is given the Part box's brush, which carries the same colour.
        /// </summary>
        public void SetInitialDefaultColor(System.Drawing.Color theColor)
        {
            localTool.drawingColor = theColor;
            fullScreenTextBoxPart.Foreground = new System.Windows.Media.SolidColorBrush(ColorConversion.ConvertFromDrawingColor(theColor));
            fullScreenTextBoxMod.Foreground = new System.Windows.Media.SolidColorBrush(ColorConversion.ConvertFromDrawingColor(theColor));
            fullScreenTextBoxMod.Document.Foreground = fullScreenTextBoxPart.Foreground;
            fullScreenTextBoxPart.Document.Foreground = fullScreenTextBoxPart.Foreground;
            fullScreenTextBoxMod.setColor(theColor);
            fullScreenTextBoxPart.setColor(theColor);
        }
        /// <summary>
        /// A null list gives an empty string. With useName, each entry is split on commas and its
        /// second part is placed before its first, a blank part becomes "None", and entries are
        /// joined by "," with no space. For example, ["Last,First", ",X"] gives "First Last,X
        /// None". Otherwise entries are joined with ", " and the last two characters are cut.
        /// </summary>
        public static string ReorderNameList(List<string> names, bool useName)
        {

            string s = string.Empty;
            if (names != null)
            {
                if (useName)
                {
                    string[] nLast; 
                    foreach (string name in names)
                    {
                        nLast = name.Split(new[] { ',' });
                        s += (string.IsNullOrEmpty(nLast[1].Trim()) ? "None" : nLast[1])
                             + " "
                             + (string.IsNullOrEmpty(nLast[0].Trim()) ? "None" : nLast[0])
                             + ",";
                    }
                    if (s.Length > 0)
                        s = s.Remove(s.Length - 1, 1);
                }
                else
                {
                    foreach (string name in names)
                        s += name + ", ";
                    if (s.Length > 1)
                        s = s.Remove(s.Length - 2, 2);
                }
            }
            // Trim removes only outer spaces: ["Last, First"] first becomes " First Last", then
            // "First Last"; inner spaces of later entries stay.
            return s.Trim();
        }
#endregion
    }
}

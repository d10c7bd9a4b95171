/*
 * Handles clearing, snapshotting and pasting for the inbox canvas, along with the editing hooks
 * for link labels and embedded polls drawn on it. Clear wipes a page's text-mode contents and
 * animations and records a ClrObj marker in the page model, while ClearPanelHistory rebuilds the
 * active page from what the canvas currently shows and passes it to dScroll. Paste checks the
 * clipboard in a fixed order of formats (ink strokes, rich or plain text, serialized page,
 * serialized object list, bitmap, PNG, metafile) and sends the first match to its insert path.
 * After most inserts, offsetPaste shifts the new selection by a step counted in _iPasteOffset;
 * together with _goldFirstGuid, this makes repeated pastes of the same content cascade instead of
 * landing on top of each other. Most methods that change the canvas or the model call Commit
 * first.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows;
using System.Windows.Annotations;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Xml;
using System.Xml.Serialization;
using NordeDor.Common;
using NordeDor.ElviLio.Enums;
using NordeDor.ElviLio.Graphics;
using NordeDor.ElviLio.WPFUtilities;
using NordeDor.Interop;
using Animation = NordeDor.ElviLio.Graphics.Animation;
using DrawingColor = System.Drawing.Color;
using DrawingImage = System.Drawing.Image;
using DrawingPoint = System.Drawing.Point;
using DrawingSize = System.Drawing.Size;
using Group = NordeDor.ElviLio.Graphics.Group;
using MessageBox = System.Windows.MessageBox;
using Point = System.Windows.Point;
using Timer = System.Timers.Timer;

namespace NordeDor.ElviLio.Controls
{
    public partial class WPFInbox : BaseBox
    {
        /// <summary>
        /// Applies the specified changes to the specified hypertext label.
        /// </summary>
        public void applyLinkEdit(
            string newURI, string newDisplayText, DrawingColor newTextColor, bool newUseTooltip, Guid linkUniqueID)
        {
            // find the canvas child that corresponded with the passed in model
            foreach (var theLinkLabel in MyCanvas.Children.OfType<LinkLabel>())
            {
                // Labels and model links are matched only by UniqueID. If no label on the canvas
                // has this ID, the method changes nothing and does not mark the page dirty.
                if (theLinkLabel.UniqueID == linkUniqueID)
                {
                    // Apply the edits
                    theLinkLabel.URI = newURI;
                    // The label is updated first. The model branch below then copies values from
                    // the label, except the colour, which comes from newTextColor.Name.
                    theLinkLabel.DisplayText = newDisplayText;
                    theLinkLabel.TextColor = newTextColor.ConvertFromDrawingColor();
                    theLinkLabel.UseTooltip = newUseTooltip;

                    // Change the inactive page model
                    // if this is the selected link, you don't have to do this because we're already working with the model object
                    if (theLinkLabel != localTool.theActiveElement)
                    {
                        // find the model object that corresponds with this label
                        var activeModelPage = dScroll.Book.GetPages(dScroll.activePage);
                        // Only the active page's model is searched, so this only works for a label
                        // on the page being shown. The search stops at the first Link with a
                        // matching UniqueID.
                        foreach (
                            var theHyperText in
                                activeModelPage.GetItems().OfType<Link>())
                        {
                            // When found, update its values
                            if (theHyperText.UniqueID == theLinkLabel.UniqueID)
                            {
                                // The model stores the URI in Caption and the shown text in Alias.
                                theHyperText.Caption = theLinkLabel.URI;
                                theHyperText.Alias = theLinkLabel.DisplayText;
                                theHyperText.UseTooltip = theLinkLabel.UseTooltip;
                                // The model keeps the colour by name, not as a WPF colour, so it
                                // is taken from the System.Drawing value passed in.
                                theHyperText.kColor = newTextColor.Name;
                                break;
                            }
                        }
                    }

                    // The dirty flag is set on the current page whether or not the model branch
                    // ran.
                    dScroll.CurrentPage.IsDirty = true;
                    // Stops after the first matching label, so at most one label is edited per
                    // call.
                    break;
                }
            }
            
        }

        /// <summary>
        /// IsKeyboardFocusWithin is also true when focus is on any child of the box, such as a rich
        /// text box on the canvas, and not only on the box itself.
        /// </summary>
        public bool ContainsFocus
        {
            get { return IsKeyboardFocusWithin; }
        }

        /// <summary>
        /// Builds a new Page from the canvas as it is now and pastes it over the active panel. The
        /// new item list holds only the current content between a start Group and an end Group, not
        /// the earlier sequence of items.
        /// </summary>
        public void ClearPanelHistory()
        {
            try
            {
                // Commit runs first so that any shape still being edited is on the canvas before
                // the strokes and children are captured.
                Commit();
                var pageToPaste = new Page();
                pageToPaste.AddItem(new Group(GroupType.Start));
                // The children are copied into an array so createGraphicsObjArrayFromStrokes gets
                // a fixed snapshot of the canvas children.
                var castChildren=new UIElement[MyCanvas.Children.Count];
                MyCanvas.Children.CopyTo(castChildren,0);
                pageToPaste.AddItem(createGraphicsObjArrayFromStrokes(MyCanvas.Strokes, castChildren));
                pageToPaste.TextModeContentsMod = fullScreenTextBoxMod.RTF;
                pageToPaste.TextModeContentsModXaml = fullScreenTextBoxMod.Xaml;
                pageToPaste.TextModeContentsPart = fullScreenTextBoxPart.RTF;
                pageToPaste.TextModeContentsPartXaml = fullScreenTextBoxPart.Xaml;
                // The web panel is kept when it has embedded content or a non-empty URL. In any
                // other case it is left out of the rebuilt page.
                if (localTool.theWebPanel.EmbeddedContentSpecified)
                {
                    pageToPaste.AddItem(localTool.theWebPanel);
                }
                else
                {
                    if (!string.IsNullOrEmpty(localTool.theWebPanel.URL))
                    {
                        pageToPaste.AddItem(localTool.theWebPanel);
                    }
                }
                pageToPaste.AddItem(new Group(GroupType.End));
                // Page-level properties, including UID and Owner, are copied from the model page
                // so the rebuilt page takes the place of the same page.
                var currentPage = dScroll.Book.GetPages(dScroll.activePage);
                pageToPaste.Background = currentPage.Background;
                pageToPaste.IsAnonymous = currentPage.IsAnonymous;
                pageToPaste.IsDirty = currentPage.IsDirty;
                pageToPaste.AnimationList = currentPage.AnimationList;
                pageToPaste.UID = currentPage.UID;
                pageToPaste.Owner = currentPage.Owner;
                currentPage = null;
                dScroll.PastePageToActivePanel(pageToPaste);
            }catch(Exception ex) {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Clears the page currently shown in dScroll.
        /// </summary>
        public void Clear()
        {
            Clear(dScroll.activePage);
        }

        /// <summary>
        /// Clears page pNum in the model. The canvas is redrawn only when pNum is the active page.
        /// Nothing happens unless the box is Active.
        /// </summary>
        public void Clear(int pNum)
        {
            if (Active)
            {
                if (pNum == dScroll.activePage)
                {
                    // Commit runs only for the active page, because only that page has uncommitted
                    // work on the canvas.
                    Commit();
                }
                // A new ClrObj gets a fresh Guid and the user type as an int. It is created even
                // when it is not added to the page, and it is still passed to DrawClrObj and
                // NewObjectEvent below.
                var theClrObj = new ClrObj(Guid.NewGuid(), (int)m_UserType);
                if (!dScroll.InSession)
                {
                    // Outside a session, the animation list is copied before it is cleared. The
                    // copy comes from dScroll.CurrentPage, not from pageToClear, so it matches the
                    // cleared page only when pNum is the current page.
                    if (theClrObj.SavedAnimationListForUndo == null)
                    {
                        theClrObj.SavedAnimationListForUndo = dScroll.CurrentPage.AnimationList.ToList();
                    }
                }
                var pageToClear = dScroll.Book.GetPages(pNum);
                pageToClear.TextModeContentsMod = "";
                pageToClear.TextModeContentsPart = "";
                pageToClear.TextModeContentsModXaml = "";
                pageToClear.TextModeContentsPartXaml = "";
                
                pageToClear.AnimationList.Clear();
                // The AdvanceAnimation items are first collected into a separate list with ToList,
                // because removing items from iList while enumerating it would throw.
                var listOfAdvanceAnimations = pageToClear.iList.OfType<AdvanceAnimation>().ToList();
                foreach (var theAdvanceAnimation in listOfAdvanceAnimations)
                {
                    pageToClear.iList.Remove(theAdvanceAnimation);
                }
                // A ClrObj is added only when the page still has items and the last one is not
                // already a ClrObj. An empty page, or two clears in a row, add no new marker.
                if (pageToClear.iList.Count > 0)
                {
                    if (pageToClear.iList[pageToClear.iList.Count - 1].GetType() != typeof(ClrObj))
                    {
                        dScroll.addObject(theClrObj, pNum);
                    }
                }
                
                if (pNum == dScroll.activePage)
                {
                    DrawClrObj(theClrObj);
                    // On the active page, listeners are told that animation preview is off, and
                    // the animation list shown is refreshed to match the cleared AnimationList.
                    if (PreviewAnimationEnabledChangedEvent != null)
                    {
                        PreviewAnimationEnabledChangedEvent(false);
                    }
                    UpdateAnimationList();
                }

                // In text mode on the active page with input enabled, the full-screen text box is
                // shown again after the canvas is cleared.
                if (localTool.currentTool == toolType.TextModeTool && pNum == dScroll.activePage && EnableInput)
                    setTextModeVisible();
                
                if (NewObjectEvent != null)
                {
                    NewObjectEvent(theClrObj, pNum);
                }
            }
        }
        

        /// <summary>
        /// Draws a Link on the Canvas and configures all the necessary properties.
        /// </summary>
        /// <param name="o">The model object that this object will be drawn from.</param>
        protected override LinkLabel DrawHyperText(ref Link o)
        {
            // Each newly drawn label gets the inbox's handlers for navigation, editing, render
            // blocking and control-key state. These handlers are attached once per drawn label.
            var theLink = base.DrawHyperText(ref o);
            theLink.RequestNavigate += LinkClicked;
            theLink.EditLabelClicked += LinkEdit_Clicked;
            theLink.RequestBlockDynamicRenderer += Object_RequestBlockDynamicRenderer;
            theLink.RequestLinkLabelSetControl += LinkLabel_RequestLinkLabelSetControlDelegate;
            return theLink;
        }

        protected override EmbeddedPoll DrawEmbeddedPoll(ref NordeDorEmbeddedPoll o)
        {
            // Same pattern as for links: base draws the poll, then the inbox subscribes to its
            // render-blocking, launch and edit requests.
            var newPoll = base.DrawEmbeddedPoll(ref o);
            newPoll.RequestBlockDynamicRenderer += Object_RequestBlockDynamicRenderer;
            newPoll.LaunchPollRequested += newPoll_LaunchPollRequested;
            newPoll.EditPollRequested += newPoll_EditPollRequested;
            return newPoll;
        }

        public void ChangeEmbeddedPollFontSize(int fontSize)
        {
            try
            {
                // Only the first selected element is used. The call does nothing unless that
                // element is an EmbeddedPoll.
                var selectedCollection = MyCanvas.GetSelectedElements();
                if (selectedCollection.Count > 0)
                {
                    var selectedPoll = selectedCollection[0] as EmbeddedPoll;
                    if (selectedPoll != null)
                    {
                        // Sizes of 1 or less are rejected and logged. Any larger value is applied.
                        if (fontSize > 1)
                        {
                            // The selection-changed and font-changed flags are set only when the
                            // requested size differs from the current one. Setting the same size
                            // again still re-runs ResizeToFitContent.
                            if (fontSize != selectedPoll.TextFontSize)
                            {
                                _bSelectionChanged = true;
                                selectedPoll.TextFontSizeChanged = true;
                            }
                            selectedPoll.TextFontSize = fontSize;
                            selectedPoll.ResizeToFitContent();
                            // ResizeToFitContent may change the requested size. When the final
                            // size differs from the requested one, the real size is reported back
                            // through SetEmbeddedPollBarVisibleEvent.
                            if (selectedPoll.TextFontSize != fontSize)
                            {
                                // Show minimum size fontSize
                                if (SetEmbeddedPollBarVisibleEvent != null)
                                {
                                    SetEmbeddedPollBarVisibleEvent(true, selectedPoll.Color.ConvertFromMediaColor(), selectedPoll.TextFontSize);
                                }
                            }
                        }
                        else
                        {
                            Log.WriteError("Poll font size was not valid.");
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Forwards the poll's edit request to EditPollRequestedEvent. The poll and the cancel flag
        /// are passed by ref so the handler's changes reach the poll that asked.
        /// </summary>
        void newPoll_EditPollRequested(ref DPoll poll, ref bool Cancelled)
        {
            if (EditPollRequestedEvent != null)
            {
                EditPollRequestedEvent(ref poll, ref Cancelled);
            }
        }

        /// <summary>
        /// Edits the first selected element as a poll through EditPollRequestedEvent and then
        /// resizes it to fit the result.
        /// </summary>
        public void editSelectedPoll()
        {
            var selectedCollection = MyCanvas.GetSelectedElements();
            if (selectedCollection.Count > 0)
            {
                var selectedPoll = selectedCollection[0] as EmbeddedPoll;
                // A reference to the poll is passed by ref to the handler. The handler may replace
                // it, and whatever it returns is assigned back even when Cancelled is true.
                var newPoll = selectedPoll.Poll;
                var Cancelled = false;
                if (EditPollRequestedEvent != null)
                {
                    EditPollRequestedEvent(ref newPoll, ref Cancelled);
                }
                selectedPoll.Poll = newPoll;
                // Only an edit that was not cancelled marks the selection as changed.
                if (!Cancelled)
                {
                    _bSelectionChanged = true;
                }
                if (selectedPoll.Height != Double.NaN)
                {
                    // A NaN Height gives a WPF element automatic height. This clears any fixed
                    // height before ResizeToFitContent measures the edited poll.
                    selectedPoll.Height = Double.NaN;
                }
                selectedPoll.ResizeToFitContent();
            }
        }

        /// <summary>
        /// Raised with the poll when an embedded poll on this canvas asks to be launched.
        /// </summary>
        public event LaunchPollDelegate LaunchPollRequested;
        private void newPoll_LaunchPollRequested(DPoll poll)
        {
            if (LaunchPollRequested != null)
            {
                LaunchPollRequested(poll);
            }
        }

        /// <summary>
        /// Links and polls call this to turn canvas rendering off or back on through
        /// MyCanvas.DoNotRender while they handle input.
        /// </summary>
        private void Object_RequestBlockDynamicRenderer(bool doBlock)
        {
            MyCanvas.DoNotRender = doBlock;
        }

        /// <summary>
        /// Records whether the pointer is inside a link label, as reported by the label.
        /// </summary>
        private void LinkLabel_RequestLinkLabelSetControlDelegate(bool setControl)
        {
            MouseInLinkLabel = setControl;
        }

        /// <summary>
        /// Does nothing while the canvas has mouse or stylus capture, so a paste cannot land in the
        /// middle of a drag or a stroke. Otherwise it pastes at the default position rather than at
        /// the context-menu point.
        /// </summary>
        public void Paste()
        {
            if(!MyCanvas.IsMouseCaptured && !MyCanvas.IsStylusCaptured)
                Paste(false);
        }

        /// <summary>
        /// Pastes the clipboard content into the canvas. When useMouseLoc is true, the content is
        /// placed at contextMenuPaste, the point where the context menu was opened; otherwise it
        /// goes at a fixed offset from the top-left.
        /// </summary>
        public void Paste(bool useMouseLoc)
        {
            if (!Active)
                return;

            if (!EnableInput)
                return;

            // Worked out once, because a clipboard that passes checkMathTypeFromWord also carries
            // RTF. When it is true, both text paths are skipped and the content reaches the image
            // branches further down.
            bool mathTypeXps = checkMathTypeFromWord();

            #region Text
            if (localTool.activeTextMode)
            {
                // When the embedded page host has focus, the paste is handed to its document's own
                // Paste command and nothing else happens.
                if (EmbeddedPage != null && EmbeddedPageHost != null && EmbeddedPageHost.IsFocused)
                {
                    EmbeddedPage.Document.ExecCommand("Paste", false, null);
                    return;
                }
                if (Clipboard.GetDataObject().GetDataPresent(DataFormats.Xaml)
                        ||
                        Clipboard.GetDataObject().GetDataPresent(DataFormats.Rtf)
                       || Clipboard.GetDataObject().GetDataPresent(DataFormats.UnicodeText)
                    || (Clipboard.ContainsData(DataFormats.MetafilePicture) && Clipboard.ContainsData("MathType EF")))
                {
                    // The clipboard size check can stop the whole paste, not just the text part.
                    if (!checkClipboardDataSize())
                    {
                        return;
                    }
                    if (!mathTypeXps)
                    {
                        // In text mode, text is pasted into activeRichTextBox and the method
                        // returns, so the general branches below never see this paste.
                        activeRichTextBox.PasteRichText();
                        return;
                    }
                }
            }
            #endregion

            #region General Purpose
            try
            {
                // The order of these else-if tests decides which format wins when the clipboard
                // holds several. Ink strokes are checked first, and the metafile picture last.
                if (Clipboard.GetDataObject().GetDataPresent(StrokeCollection.InkSerializedFormat))
                {
                    #region Strokes
                    try
                    {
                        // Pasted content cannot stay in text mode, so the tool is switched to the
                        // preferred selection tool and listeners are told through
                        // ToolChangedEvent.
                        Commit();
                        if (localTool.activeTextMode)
                        {
                            // Non-text content cannot go into text mode, so the tool switches to
                            // the preferred selection tool and listeners are told through ToolChangedEvent.
                            localTool.currentTool = localTool.PreferredSelectionTool;
                            if (ToolChangedEvent != null)
                            {
                                ToolChangedEvent(localTool.currentTool, true);
                            }
                        }
                        Point paste;
                        if (useMouseLoc)
                        {
                            // Strokes start at the context-menu point, or else at (15, 15).
                            // offsetPaste below then moves or cascades them further.
                            paste = contextMenuPaste;
                        }
                        else
                        {
                            paste = new Point(15, 15);
                        }
                        StrokeCollection pasteStrokes;
                        using (var ms = Clipboard.GetData(System.Windows.Ink.StrokeCollection.InkSerializedFormat) as MemoryStream)
                        {
                            // The clipboard stream holds the ink in the ink-serialized format,
                            // which the StrokeCollection constructor reads.
                            pasteStrokes = new StrokeCollection(ms);
                        }
                        foreach (var s in pasteStrokes)
                        {
                            // A pasted stroke narrower or shorter than 1 is widened to 2. For
                            // example, a stroke 0.5 high and 3 wide becomes 2 high and 3 wide.
                            if (s.DrawingAttributes.Height < 1)
                                s.DrawingAttributes.Height = 2;
                            if (s.DrawingAttributes.Width < 1)
                                s.DrawingAttributes.Width = 2;
                        }
                        // The matrix moves every pasted stroke by the paste point. For (15, 15), a
                        // point at (100, 40) ends up at (115, 55).
                        var translation = new System.Windows.Media.Matrix();
                        translation.Translate(paste.X, paste.Y);
                        pasteStrokes.Transform(translation, false);
                        MyCanvas.Strokes.Add(pasteStrokes);
                        // The pasted strokes are added and selected under the selection tool, so
                        // offsetPaste and the resize adorner act on exactly these strokes.
                        localTool.currentTool = toolType.SelectionTool;
                        MyCanvas.Select(pasteStrokes);
                        localTool.activePasteorDrop = true;
                        
                        try
                        {
                            // When the first stroke carries the same g_UniqueID as the last paste,
                            // the cascade step goes up by one; otherwise the count restarts at 0
                            // for the new content. If the property is missing, the exception is
                            // logged and the step is left as it was.
                            if (_goldFirstGuid.Equals(new Guid((string)pasteStrokes[0].GetPropertyData(g_UniqueID))))
                            {
                                _iPasteOffset++;
                            }
                            else
                            {
                                _iPasteOffset = 0;
                                _goldFirstGuid = new Guid((string)pasteStrokes[0].GetPropertyData(g_UniqueID));
                            }
                        }
                        catch (Exception ex) {
                            Log.WriteException(ex);
                        }
                        // Here _iPasteOffset has already been set or raised, and offsetPaste
                        // raises it once more. For example, a first paste goes 0 to 1 and moves
                        // 14; a repeat goes 1 to 2 here, then to 3 in offsetPaste, and moves 42.
                        offsetPaste(useMouseLoc);
                        foreach (var tStroke in pasteStrokes)
                        {
                            try
                            {
                                // The copied ID and type properties are removed before
                                // createPenObject sees each stroke. When a property is not there,
                                // the ArgumentException is ignored.
                                tStroke.RemovePropertyData(g_UniqueID);
                                tStroke.RemovePropertyData(g_UTypeID);
                                tStroke.RemovePropertyData(g_OTypeID);
                            }
                            catch (ArgumentException) { } //If this property doesn't exist, don't worry about it

                            createPenObject(tStroke);
                        }

                        if (localTool.currentTool == toolType.TextModeTool)
                        {
                            if(userType == ObjectUserType.Moderator)
                                MyCanvas.Select(new UIElement[]{fullScreenTextBoxMod});
                            else    
                                MyCanvas.Select(new UIElement[] { fullScreenTextBoxPart });
                        }
                        
                    }
                    catch (Exception ex)
                    {
                        Log.WriteException(ex);
                        // When a stroke paste fails, the error is logged and the user may choose
                        // to open the knowledge-base search. If that page cannot be opened, a
                        // fallback message box is shown.
                        var result = MessageBox.Show(Properties.Resources.ErrTringToPasteSelection, Properties.Resources.Error, MessageBoxButton.YesNo, MessageBoxImage.Asterisk);
                        if (result == MessageBoxResult.Yes)
                        {
                            try
                            {
                                Process.Start("https://support.example/kb/search?q=paste");
                            }
                            catch (Exception)
                            {
                                MessageBox.Show("We're sorry, but we were unable to open the page. Please go to the NordeDor Knowledgebase and search 'Paste' to find the fix.");
                            }
                        }
                    }
                    #endregion
                }
                #region Textbox Paste

                else if (!mathTypeXps && (Clipboard.GetDataObject().GetDataPresent(DataFormats.Xaml)
                       ||
                       Clipboard.GetDataObject().GetDataPresent(DataFormats.Rtf)
                       || Clipboard.GetDataObject().GetDataPresent(DataFormats.UnicodeText)
                       || (Clipboard.ContainsData(DataFormats.MetafilePicture) && Clipboard.ContainsData("MathType EF"))))
                {
                    // When the embedded page host has focus, its document gets the paste as well.
                    // This branch does not return, so the rich text box handling below still runs.
                    if (EmbeddedPageHost != null && EmbeddedPage != null && EmbeddedPageHost.IsFocused)
                    {
                        EmbeddedPage.Document.ExecCommand("Paste", false, null);
                    }
                    if (activeRichTextBox != null)
                    {
                        // A text box whose Resized flag is set takes the text directly. Any other
                        // box goes through pasteResizingRichTextBox.
                        if (activeRichTextBox.Resized)
                        {
                            if (!checkClipboardDataSize())
                            {
                                return;
                            }
                            activeRichTextBox.PasteRichText();
                        }
                        else
                        {
                            if (!checkClipboardDataSize())
                            {
                                return;
                            }
                            pasteResizingRichTextBox(activeRichTextBox);
                        }
                        activeRichTextBox.Focus();
                    }
                    else
                    {
                        // With no active text box, a new empty one is created and filled with the
                        // clipboard text. Its position is _ptEnd, which is set to (15, 15) unless
                        // the context-menu location is used.
                        Commit();
                        if (!checkClipboardDataSize())
                        {
                            return;
                        }
                        if (!useMouseLoc)
                        {
                            _ptEnd = new Point(15, 15);
                        }
                        var richTxtBox = insertRichTextBox(string.Empty, ContentType.Text);
                        richTxtBox.PasteRichText();
                    }
                    // Setting -1 means offsetPaste raises the step only to 0 and skips the
                    // diagonal shift. Pasted text is therefore never cascaded, though it is still
                    // moved to the context-menu point when useMouseLoc is true.
                    _iPasteOffset = -1;
                    offsetPaste(useMouseLoc);

                }
                #endregion
                else if (Clipboard.GetDataObject().GetDataPresent("NordeDorPage"))
                {
                    #region NordeDorPage Paste
                    if (localTool.activeTextMode)
                    {
                        localTool.currentTool = localTool.PreferredSelectionTool;
                        if (ToolChangedEvent != null)
                        {
                            ToolChangedEvent(localTool.currentTool, true);
                        }
                    }
                    // Whole-page paste is refused only for a participant during a session. The
                    // warning dialog is shown unless frmPasteWarning.Supress is set.
                    if (!dScroll.InSession || userType != ObjectUserType.Participant)
                    {
                        // make sure that we aren't going to paste to a page with audio covered
                        // ask user first
                        var result = System.Windows.Forms.DialogResult.OK;
                        if (!frmPasteWarning.Supress)
                        {
                            using (var frmWarn = new frmPasteWarning())
                            {
                                result = frmWarn.ShowDialog();
                            }
                        }
                        if (result == System.Windows.Forms.DialogResult.OK)
                        {
                            // Even after the user confirms, CancelPanelPasteFromExistingAudio can
                            // still stop the paste when it returns true.
                            if (CancelPanelPasteFromExistingAudio())
                            {
                                return;
                            }
                            MyCanvas.Cursor = Cursors.Wait;
                            var iData = Clipboard.GetDataObject();
                            var tempString = (string)iData.GetData("NordeDorPage");
                            // The serializer is built for the runtime type of the current page.
                            // Setting XmlResolver to null stops the reader from resolving any
                            // external resources named in the clipboard XML.
                            var serializer = new XmlSerializer(dScroll.CurrentPage.GetType());
                            var reader = new StringReader(tempString);
                            var xmlTextReader = new XmlTextReader(reader);
                            xmlTextReader.XmlResolver = null;
                            var tempPage = (Page)serializer.Deserialize(xmlTextReader);
                            // A page with no Version is upgraded: stripTabs is run on its
                            // text-mode contents, on each RichText without a Version and on each
                            // EditObj delta without a Version. Each upgraded part is then stamped
                            // with the product version, so it is not processed twice.
                            if (string.IsNullOrEmpty(tempPage.Version))
                            {
                                tempPage.TextModeContentsMod = RichText.stripTabs(tempPage.TextModeContentsMod, DEFAULT_WIDTH, DEFAULT_HEIGHT,false, 1);
                                tempPage.TextModeContentsPart = RichText.stripTabs(tempPage.TextModeContentsPart, DEFAULT_WIDTH, DEFAULT_HEIGHT,false, 1);
                                tempPage.Version = System.Windows.Forms.Application.ProductVersion;
                                foreach (GraphicsObject obj in tempPage.iList)
                                {
                                    if (obj is RichText)
                                    {
                                        var tempRich = (RichText)obj;
                                        if (string.IsNullOrEmpty(tempRich.Version))
                                        {
                                            tempRich.RTF = RichText.stripTabs(tempRich.RTF, tempRich.Width, tempRich.Height, false, 1);
                                            tempRich.Version = System.Windows.Forms.Application.ProductVersion;
                                        }
                                    }
                                    else if (obj is EditObj)
                                    {
                                        var theEdit = (EditObj)obj;
                                        foreach (EditDet delta in theEdit.EditList)
                                        {
                                            if (string.IsNullOrEmpty(delta.Version))
                                            {
                                                // Removable edits are stripped at the default page
                                                // size. Other edits use their own start-to-end
                                                // extent, with true and a scale of 1024 divided by
                                                // pWidth.
                                                if(theEdit.isRemovable)
                                                    delta.Rtf = RichText.stripTabs(delta.Rtf, DEFAULT_WIDTH, DEFAULT_HEIGHT, false, 1);
                                                else
                                                    delta.Rtf = RichText.stripTabs(delta.Rtf, theEdit.ptEnd.X - theEdit.ptStart.X, theEdit.ptEnd.Y - theEdit.ptStart.Y, true, 1024d/theEdit.pWidth);
                                                delta.Version = System.Windows.Forms.Application.ProductVersion;
                                            }
                                        }
                                    }
                                }
                            }
                            dScroll.PastePageToActivePanel(tempPage);
                            // The undo limit of the current page is set to the number of pasted
                            // items.
                            dScroll.CurrentPage.UndoLimit = tempPage.iList.Count;
                            // In text mode, the full-screen text boxes are loaded from the pasted
                            // page's XAML contents after the page is pasted.
                            if (localTool.activeTextMode)
                            {
                                fullScreenTextBoxMod.Xaml = tempPage.TextModeContentsModXaml;
                                fullScreenTextBoxPart.Xaml = tempPage.TextModeContentsPartXaml;
                            }
                            if (NewObjectEvent != null)
                            {
                                NewObjectEvent(tempPage, dScroll.activePage);
                            }
                            MyCanvas.Cursor = null;
                        }
                    }
                    #endregion
                }
                else if (Clipboard.GetDataObject().GetDataPresent("NordeDorArrList"))
                {
                    #region NordeDorArrList Paste
                    if (localTool.activeTextMode)
                    {
                        localTool.currentTool = localTool.PreferredSelectionTool;
                        if (ToolChangedEvent != null)
                        {
                            ToolChangedEvent(localTool.currentTool, true);
                        }
                    }
                    var iData = Clipboard.GetDataObject();
                    var tempString = (string)iData.GetData("NordeDorArrList");
                    var serializer = new XmlSerializer(dScroll.CurrentPage.GetType());
                    var reader = new StringReader(tempString);
                    var xmlTextReader = new XmlTextReader(reader);
                    xmlTextReader.XmlResolver = null;
                    var tempPage = (Page)serializer.Deserialize(xmlTextReader);
                    // Uses the same cascade rule as stroke paste, matched on the UniqueID of the
                    // first deserialized item. The list then goes to InsertNordeDorObjectArray,
                    // which is given useMouseLoc for placement.
                    if (tempPage.iList[0].UniqueID.Equals(_goldFirstGuid))
                    {
                        _iPasteOffset++;
                    }
                    else
                    {
                        _iPasteOffset = 0;
                        _goldFirstGuid = tempPage.iList[0].UniqueID;
                    }
                    InsertNordeDorObjectArray(useMouseLoc, tempPage.iList);
                    #endregion
                }
                else if (Clipboard.ContainsData(DataFormats.Bitmap))
                {
                    #region Bitmap Paste
                    if (localTool.activeTextMode)
                    {
                        localTool.currentTool = localTool.PreferredSelectionTool;
                        if (ToolChangedEvent != null)
                        {
                            ToolChangedEvent(localTool.currentTool, true);
                        }
                    }
                    // The image is read through the Windows Forms clipboard. A null result is only
                    // logged.
                    var img = System.Windows.Forms.Clipboard.GetImage();
                    if (img != null)
                    {
                        InsertImageFromDataObj(useMouseLoc,img);
                        // InsertImageFromDataObj has already stored the image through PasteImage,
                        // so it can be disposed right away. Setting the step to 0 makes
                        // offsetPaste move the new image by 14 when no context-menu location is
                        // used.
                        img.Dispose();
                        img = null;
                        _iPasteOffset = 0;
                        offsetPaste(useMouseLoc);
                    }
                    else
                    {
                        Log.WriteError("Pasted bitmap was nothing");
                    }
                    #endregion
                }
                else if (Clipboard.ContainsData("PNG"))
                {
                    #region PNG Paste
                    if (localTool.activeTextMode)
                    {
                        localTool.currentTool = localTool.PreferredSelectionTool;
                        if (ToolChangedEvent != null)
                        {
                            ToolChangedEvent(localTool.currentTool, true);
                        }
                    }
                    DrawingImage img;
                    // GDI+ needs the stream to stay open for as long as an image loaded with
                    // FromStream is alive. The image is therefore copied into a new Bitmap before
                    // both usings dispose the stream and the source image.
                    using (var ms = Clipboard.GetDataObject().GetData("PNG") as MemoryStream)
                    using (var srcImg = DrawingImage.FromStream(ms))
                    {
                        img = new Bitmap(srcImg);
                    }
                    if (img != null)
                    {
                        InsertImageFromDataObj(useMouseLoc, img);
                        img.Dispose();
                        img = null;
                        _iPasteOffset = 0;
                        offsetPaste(useMouseLoc);
                    }
                    else
                    {
                        Log.WriteError("Pasted PNG was nothing");
                    }
                    #endregion
                }
                else if (Clipboard.ContainsData(DataFormats.MetafilePicture))
                {
                    #region EMF/WMF pasting
                    if (localTool.activeTextMode)
                    {
                        localTool.currentTool = localTool.PreferredSelectionTool;
                        if (ToolChangedEvent != null)
                        {
                            ToolChangedEvent(localTool.currentTool, true);
                        }
                    }
                    // The enhanced metafile is read through the Win32 helper rather than the WPF
                    // clipboard API. It is then inserted, disposed and offset the same way as the
                    // bitmap and PNG branches.
                    var img = Win32.GetEnhMetafileOnClipboard();
                    if (img != null)
                    {
                        InsertImageFromDataObj(useMouseLoc, img);
                        img.Dispose();
                        img = null;
                        _iPasteOffset = 0;
                        offsetPaste(useMouseLoc);
                    }
                    else
                    {
                        Log.WriteError("Pasted metafile was nothing");
                    }
                    #endregion
                }
            }
            catch (Exception ex)
            {
                // Any failure outside the stroke branch is logged and swallowed, so a failed paste
                // leaves the canvas without the new content and shows no message.
                Log.WriteException(ex);
            }
            #endregion
        }

        /// <summary>
        /// True only when the clipboard holds RTF, a metafile picture and HTML together, and
        /// Page.ContainsMathType accepts the RTF text. Any other mix gives false without reading
        /// the data.
        /// </summary>
        private bool checkMathTypeFromWord()
        {
            if (Clipboard.ContainsData(DataFormats.Rtf)
                && Clipboard.ContainsData(DataFormats.MetafilePicture)
                    && Clipboard.ContainsData(DataFormats.Html))
            {
                var pastedRtf = Clipboard.GetData(DataFormats.Rtf) as string;
                return Page.ContainsMathType(pastedRtf);
            }
            return false;
        }

        private void offsetPaste(bool useMouseLoc)
        {
            // With nothing selected, there is nothing to move, so neither the step nor any
            // position changes.
            if (MyCanvas.GetSelectedElements().Count != 0 || MyCanvas.GetSelectedStrokes().Count != 0)
            {
                var curPaste = MyCanvas.GetSelectionBounds();
                // The step goes up only if one more step still keeps the selection's right and
                // bottom edges inside DEFAULT_WIDTH and DEFAULT_HEIGHT. For example, with the step
                // at 2, the test allows 42 more pixels; if that fits, the step becomes 3 and the
                // move below is 42, and if not, the step drops back to 0 and no move is made.
                if (curPaste.Right + (14 * (_iPasteOffset + 1)) <= DEFAULT_WIDTH && curPaste.Bottom + (14 * (_iPasteOffset + 1)) <= DEFAULT_HEIGHT)
                {
                    _iPasteOffset++;
                }
                else
                {
                    _iPasteOffset = 0;
                }
                if (useMouseLoc)
                {
                    var tempPos = contextMenuPaste;
                    var selectionBounds = MyCanvas.GetSelectionBounds();
                    // The shift is the gap from the selection's top-left corner to the
                    // context-menu point, so the whole selection ends up with its corner at that
                    // point.
                    var xdif = tempPos.X - selectionBounds.Left;
                    var ydif = tempPos.Y - selectionBounds.Top;
                    var translation = new System.Windows.Media.Matrix();
                    translation.Translate(xdif, ydif);
                    // Strokes are moved with a matrix transform, while elements are moved through
                    // their InkCanvas Left and Top attached properties. Both are needed to move a
                    // mixed selection together.
                    MyCanvas.GetSelectedStrokes().Transform(translation, false);
                    foreach (var elem in MyCanvas.GetSelectedElements())
                    {
                        elem.SetValue(InkCanvas.LeftProperty, ((double)elem.GetValue(InkCanvas.LeftProperty)) + xdif);
                        elem.SetValue(InkCanvas.TopProperty, ((double)elem.GetValue(InkCanvas.TopProperty)) + ydif);
                    }
                    _bSelectionChanged = true;
                } // Translate selection to wherever the context menu was clicked
                else if (_iPasteOffset > 0) // Only translate _iPasteOffset if offset is greater than 0, no functional change but more efficient
                {
                    var translation = new System.Windows.Media.Matrix();
                    // Each step is 14 pixels along both axes. For example, a step of 3 moves the
                    // selection by (42, 42).
                    translation.Translate((14 * _iPasteOffset), (14 * _iPasteOffset));
                    MyCanvas.GetSelectedStrokes().Transform(translation, false);
                    foreach (var elem in MyCanvas.GetSelectedElements())
                    {
                        elem.SetValue(InkCanvas.LeftProperty, ((double)elem.GetValue(InkCanvas.LeftProperty)) + (14 * _iPasteOffset));
                        elem.SetValue(InkCanvas.TopProperty, ((double)elem.GetValue(InkCanvas.TopProperty)) + (14 * _iPasteOffset));
                    }
                    _bSelectionChanged = true;
                }
                
                // The adorner is redrawn so its handles follow the moved selection.
                if (resizeAdorner != null)
                    resizeAdorner.RedrawSelectionAdorner();
            }
        }

        public void ResetEmbeddedPolls(bool isSessionScroll)
        {
            // Each poll on the canvas may be launched only when isSessionScroll is true.
            foreach (var poll in MyCanvas.Children.OfType<EmbeddedPoll>())
            {
                poll.LaunchAllowed = isSessionScroll;
            }
        }

        public void setLinkCM(bool InSession)
        {
            foreach (var link in MyCanvas.Children.OfType<LinkLabel>())
            {
                // Each link's own context menu is turned on outside a session and off during one.
                link.UseLinkContextMenu = !InSession;
            }
        }

        public void deleteStrokesWithGuid(Guid theGuid)
        {
            // Matching strokes are gathered into a separate collection first, because removing
            // from MyCanvas.Strokes while enumerating it would throw. Strokes without a g_UniqueID
            // property are never removed.
            var tempStrokeCollection = new StrokeCollection();
            foreach(var theStroke in MyCanvas.Strokes)
            {
                if (DoesPropertyExist(theStroke, g_UniqueID)
                    && getUniqueIDFromStroke(theStroke) == theGuid.ToString())
                {
                    tempStrokeCollection.Add(theStroke);
                }
            }
            MyCanvas.Strokes.Remove(tempStrokeCollection);
        }

        public void ClearAudio()
        {
            dScroll.Book.ClearAudio();
        }

        public void StartSyncingObjects(Guid audioID)
        {
            // The audio ID, the sync flag and the start time are all set on dScroll together.
            dScroll.Book.AudioID = audioID;
            dScroll.syncObjects = true;
            dScroll.syncStart = DateTime.Now;
        }
        

        public void StopSyncingObjects()
        {
            // Only the sync flag is cleared. The audio ID and syncStart set by StartSyncingObjects
            // are kept.
            dScroll.syncObjects = false;
        }

        public void pasteDemoShot(DrawingImage img)
        {
            try
            {
                // The image is stored through PasteImage, which fills binaryKey by ref. An image
                // box is then placed at (10, 10) and the active graphic is finished, with false
                // passed to FinishActiveGraphic.
                Commit();
                var binaryKey = string.Empty;
                var thePoint = new Point(10, 10);
                ElviLio.Graphics.Image.PasteImage(img, ref binaryKey);
                insertImageBox(binaryKey, thePoint);
                FinishActiveGraphic(false);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Stores the image and inserts an image box for it. The caller still owns the image and
        /// disposes it after this returns.
        /// </summary>
        private void InsertImageFromDataObj(bool useMouseLoc, DrawingImage image)
        {
            try
            {
                Commit();
                if (image != null)
                {
                    var binaryLoc = "";
                    Point thePoint;
                    // findScaleFactorHelper may change both the size and the factor by ref; only
                    // the factor is used below.
                    var theSize = new System.Windows.Size(image.Width, image.Height);
                    double factor = 1;
                    findScaleFactorHelper(ref theSize, ref factor, 0.95);
                    // get the binary from the DataObject
                    if (useMouseLoc && IsMouseOver)
                    {
                        // paste where it was right-clicked
                        thePoint = contextMenuPaste;
                    }
                    else
                    {
                        // This centres the scaled image on (512, 384). For example, a 400×300
                        // image with factor 1 gets its top-left corner at (312, 234).
                        thePoint = new Point(512 - (image.Width * factor) / 2, 384 - (image.Height * factor) / 2);   
                    }
                    ElviLio.Graphics.Image.PasteImage(image, ref binaryLoc);
                    // activeGraphic is set before insertImageBox, so the new box is created while
                    // the tool marks a graphic as in progress.
                    localTool.activeGraphic = true;
                    insertImageBox(binaryLoc, thePoint);
                }
                else
                {
                    Log.WriteError("Image was null in InsertImageFromDataObj");
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }
    }
}

/*
 * Carries out the editing commands of the ink panel: context menus, pen and highlighter
 * attributes, embedded web pages, commit and cancel, cut, copy, delete, keyboard moves and
 * drag-and-drop. Commit is the common finishing step. It completes in-progress shapes, turns a
 * changed selection into an edit object, clears the selection and ends paste or drop modes. Cancel
 * drops in-progress work instead, resetting every localTool active flag and reference. Changes
 * that must reach the page, such as inserted web panels, captured pages and deletions, are stored
 * with dScroll.addObject and then announced through NewObjectEvent. Several shared flags steer
 * Commit: _bSelectionChanged, _bCancelMove and Selected.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Ink;
using System.Windows;
using NordeDor.ElviLio.Graphics;
using System.Xml.Serialization;
using System.IO;
using NordeDor.Common;
using Ink = System.Windows.Ink.Stroke;
using NordeDor.ElviLio.Client;
using NordeDor.Interop;
using Bitmap = System.Drawing.Bitmap;
using Image = NordeDor.ElviLio.Graphics.Image;

namespace NordeDor.ElviLio.Controls
{
    public partial class WPFInbox : BaseBox
    {
        #region Private Member Methods

        /// <summary>
        /// Empties and releases the four context menus. The fields are null afterwards, so
        /// setContextMenus and OnContextMenuOpening, which read them, cannot run until they are
        /// assigned again.
        /// </summary>
        private void RemoveContextMenus()
        {
            cmSelection.Items.Clear();
            cmSelection = null;
            cmTextBox.Items.Clear();
            cmTextBox = null;
            cmFullPanel.Items.Clear();
            cmFullPanel = null;
            cmDefault.Items.Clear();
            cmDefault = null;
        }

        /// <summary>
        /// Watches for the user to change the drawing attributes, other than the colors.
        /// </summary>
        private void localTool_thicknessChanged()
        {   //takes care of app pen thickness changing
            // Pen thickness is applied only while the highlighter is not the current tool, so a
            // pen change never overwrites the highlighter's width.
            if (localTool.currentTool != toolType.HighlighterTool)
            {
                System.Windows.Ink.DrawingAttributes drawingAttr = MyCanvas.DefaultDrawingAttributes;
                drawingAttr.Height = localTool.DrawingThickness;
                drawingAttr.Width = localTool.DrawingThickness;
                // The modified attributes object is assigned back so the canvas uses it for new
                // strokes.
                MyCanvas.DefaultDrawingAttributes = drawingAttr;
            }
        }

        /// <summary>
        /// Watches for the user to change the highlighter drawing attributes, other than the colors.
        /// </summary>
        private void localTool_highlighterThicknessChanged()
        {   //takes care of app highlighter thickness changing
            // Mirrors localTool_thicknessChanged: highlighter thickness is applied only while the
            // highlighter is the current tool.
            if (localTool.currentTool == toolType.HighlighterTool)
            {
                System.Windows.Ink.DrawingAttributes drawingAttr = MyCanvas.DefaultDrawingAttributes;
                drawingAttr.Height = localTool.HighlighterThickness;
                drawingAttr.Width = localTool.HighlighterThickness;
                MyCanvas.DefaultDrawingAttributes = drawingAttr;
            }
        }

        /// <summary>
        /// Public entry point that recomputes which context menu items are visible for the current
        /// box type and session state.
        /// </summary>
        public void ResetContextMenu()
        {
            setContextMenus();
        }
        /// <summary>
        /// Sets the correct context menus to show
        /// </summary>
        private void setContextMenus()
        {
            // The page counts as read-only outside a session or for a Tutor user. For example, a
            // Student in session gets pageReadOnly false, which hides the insert-background item
            // below.
            bool pageReadOnly = !dScroll.InSession || userType == NordeDor.ElviLio.Enums.ObjectUserType.Tutor;
            cmDefaultPrivateNotesBackground.Visibility = MyBoxType == BoxType.PrivateNotes
                                                         ? Visibility.Visible
                                                         : Visibility.Collapsed;
            // The insert-background item is shown only when pageReadOnly is true.
            cmItemInsertBack.Visibility = pageReadOnly ? Visibility.Visible : Visibility.Collapsed;

            // The other-background item is shown only for Document or ProjectorMode boxes, and
            // only when the page is read-only.
            cmItemOtherBack.Visibility =
                (MyBoxType == BoxType.Document && pageReadOnly) ||
                MyBoxType == BoxType.ProjectorMode && pageReadOnly
                ? Visibility.Visible
                : Visibility.Collapsed;

            //Only be able to send a panel to the tutor when, in class and a not the tutor and this isn't a read only page
            cmItemSendToSession.Visibility = !dScroll.InSession &&
                ServerConnection.Online &&
                ServerConnection.User.nDUserTypeID > 0 &&
                SessionClass.InSession &&
                MyBoxType != BoxType.ProjectorMode &&
            MyBoxType != BoxType.PrivateNotes ? Visibility.Visible : Visibility.Collapsed;

            // Items in the full-panel menu are matched by exact runtime type and by Name. Items
            // with other names, or of other types, keep whatever visibility they already have.
            foreach (Object item in cmFullPanel.Items)
            {
                if (item.GetType() == typeof(Separator))
                {
                    switch (((Separator)item).Name)
                    {
                        // The separator before the background choices follows the same rule as the
                        // Lined, Graph and Blank items: always visible in PrivateNotes, and in
                        // Document or ProjectorMode only when read-only.
                        case "cmFPSeparator3":
                            ((Separator)item).Visibility = MyBoxType == BoxType.PrivateNotes ||
                               (MyBoxType == BoxType.Document && pageReadOnly) ||
                            MyBoxType == BoxType.ProjectorMode && pageReadOnly
                            ? Visibility.Visible
                            : Visibility.Collapsed;
                            break;
                    }
                }
                else if (item.GetType() == typeof(MenuItem))
                {
                    switch (((MenuItem)item).Name)
                    {
                        case "cmFPItemLined":
                            ((MenuItem)item).Visibility = MyBoxType == BoxType.PrivateNotes ||
                               (MyBoxType == BoxType.Document && pageReadOnly) ||
                            MyBoxType == BoxType.ProjectorMode && pageReadOnly
                            ? Visibility.Visible
                            : Visibility.Collapsed;
                            break;
                        case "cmFPItemGraph":
                            ((MenuItem)item).Visibility = MyBoxType == BoxType.PrivateNotes ||
                               (MyBoxType == BoxType.Document && pageReadOnly) ||
                            MyBoxType == BoxType.ProjectorMode && pageReadOnly
                            ? Visibility.Visible
                            : Visibility.Collapsed;
                            break;
                        case "cmFPItemBlank":
                            ((MenuItem)item).Visibility = MyBoxType == BoxType.PrivateNotes ||
                                                          (MyBoxType == BoxType.Document && pageReadOnly) ||
                                                          MyBoxType == BoxType.ProjectorMode && pageReadOnly
                                                              ? Visibility.Visible
                                                              : Visibility.Collapsed;
                            break;
                        // Because && binds tighter than ||, this reads as (not PrivateNotes and
                        // Document and read-only) or (ProjectorMode and read-only).
                        case "cmFPItemOther":
                            ((MenuItem)item).Visibility = MyBoxType != BoxType.PrivateNotes &&
                                                          (MyBoxType == BoxType.Document && pageReadOnly) ||
                                                          MyBoxType == BoxType.ProjectorMode && pageReadOnly
                                                              ? Visibility.Visible
                                                              : Visibility.Collapsed;
                            break;
                    }
                }
            }
        }

        //determines which context menu will be opened
        protected override void OnContextMenuOpening(System.Windows.Controls.ContextMenuEventArgs e)
        {
            // While input is disabled the event is marked handled, so no menu opens at all.
            if (!EnableInput)
            {
                e.Handled = true;
                return;
            }
            // During animation preview a right-click opens no menu. It asks listeners of
            // RequestExitPreviewAnimationEvent to leave preview instead.
            if (PreviewAnimations)
            {
                e.Handled = true;
                if (RequestExitPreviewAnimationEvent != null)
                {
                    RequestExitPreviewAnimationEvent(); // RequestExitPreviewAnimation event
                }
                return;
            }

            // Store the mouse position
            System.Windows.Point pt = Mouse.GetPosition(MyCanvas);

            // The click point is kept in contextMenuPaste, in canvas coordinates, for menu
            // commands that need the spot where the menu was opened.
            contextMenuPaste = pt;

            //If the point where the user right clicked is not on the selection
            if (MyCanvas.HitTestSelection(pt) == InkCanvasSelectionHitResult.None)
            {
                // A click that neither hits the selection adorner nor falls inside the selection
                // bounds gets the default menu. If the only selected thing is a rich text box with
                // no strokes, it is committed first so it loses its selection.
                if (!MyCanvas.GetSelectionBounds().Contains(pt)) //The point isnt within the bounds
                {   //Default
                    if (MyCanvas.GetSelectedStrokes().Count == 0 && MyCanvas.GetSelectedElements().Count == 1 &&
                        MyCanvas.GetSelectedElements()[0].GetType() == typeof(NordeDorRichTextBox))
                        Commit();
                    MyCanvas.ContextMenu = cmDefault;
                    return;
                }
            }

            //If the user right clicks on an rtb, they could want to edit the rtb
            if (activeRichTextBox == null)
                MyCanvas.ContextMenu = cmSelection;
        }

        /// <summary>
        /// Exceptions from setting the attribute are logged and not rethrown, so the handler never
        /// breaks the caller.
        /// </summary>
        private void WPFInbox_IgnorePressureChanged(bool value)
        {
            try
            {
                MyCanvas.DefaultDrawingAttributes.IgnorePressure = value;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Same pattern as the pressure handler: FitToCurve is toggled on the default attributes,
        /// and any failure is only logged.
        /// </summary>
        private void WPFInbox_RealTimeSmoothingChanged(bool value)
        {
            try
            {
                MyCanvas.DefaultDrawingAttributes.FitToCurve = value;
            }
            catch (Exception er)
            {
                Common.Log.WriteException(er);
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Finishing a palette is the same as a full Commit.
        /// </summary>
        public void FinishPalette()
        {
            Commit();
        }

        /// <summary>
        /// Inserts an embedded page into the active panel.
        /// </summary>
        /// <param name="url">The url of the embedded file.</param>
        /// <param name="embeddedContent">The content of the embedded file.</param>
        /// <param name="pos">The normalized position at which to put the file.</param>
        /// <param name="drawIt">Whether or not to actually draw the file</param>
        /// <returns>Whether or not the operation was successful.</returns>
        public bool insertEmbeddedPage(string url, string embeddedContent, int pos, bool drawIt)
        {
            try
            {
                // An inactive panel rejects the insert before anything changes.
                if (!Active) return false;

                // Committing first finishes any pending selection or insert, so the new panel is
                // not mixed into an earlier edit.
                Commit();

                // Each inserted web panel gets a fresh GUID, and localTool.activeWebPanel is
                // raised to mark a web panel as active.
                WebPanel temp = new WebPanel(pos, url);
                temp.UniqueID = Guid.NewGuid();
                temp.EmbeddedContent = embeddedContent;

                localTool.activeWebPanel = true;

                // CommitBrowser passes false here because the live browser host is already on
                // screen; only the data object is recorded.
                if (drawIt) DrawObject(temp);

                // Record the object on the active page before raising NewObjectEvent, so handlers see it
                // already stored.
                dScroll.addObject(temp, dScroll.activePage);
                if (NewObjectEvent != null)
                {
                    NewObjectEvent(temp, dScroll.activePage);
                }
            }
            catch (Exception e)
            {
                // Any failure is logged and reported as false. Steps that ran before the failure,
                // such as drawing, are not undone.
                Log.WriteException(e);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Commits the embedded page to the panel 
        /// </summary>
        public void CommitBrowser()
        {
            if (this.EmbeddedPage != null && this.EmbeddedPage.Url != null)
            {
                // The host's InkCanvas Left and Top attached values give its position.
                // BrowPointToPos turns that point and the host's size into the integer position
                // that insertEmbeddedPage expects.
                Point position = new Point((double)EmbeddedPageHost.GetValue(InkCanvas.LeftProperty), (double)EmbeddedPageHost.GetValue(InkCanvas.TopProperty));
                // The embedded content is left empty, and drawIt is false, so only the URL and
                // position are stored.
                this.insertEmbeddedPage(EmbeddedPage.Url.ToString(), string.Empty, (int)BrowPointToPos(position, EmbeddedPageHost.Width, EmbeddedPageHost.Height), false);
            }
            else
                Common.Log.WriteError(String.Format("Could not commit browser: page is null? {0}. Url is null {1}",EmbeddedPage==null, EmbeddedPage == null || EmbeddedPage.Url == null));
        }

        /// <summary>
        /// After the base class removes the page, listeners are told the web panel is hidden, with
        /// a zero point. Failures are logged and not thrown.
        /// </summary>
        protected override void removeEmbeddedPage()
        {
            try
            {
                base.removeEmbeddedPage();
                if (WebPanelVisibleChangedEvent != null)
                {
                    WebPanelVisibleChangedEvent(false, false, new Point(0, 0));
                }
            }
            catch (Exception err)
            {
                Log.WriteException(err);
            }
        }

        /// <summary>
        /// Turns the live embedded browser into a static picture. It snapshots the browser to a
        /// file, draws that file as a background image at the browser's location and size, and
        /// records a WebPanel wrapping the image with the current panel's URL. It then removes the
        /// live browser and commits. It returns false on any exception, but the steps already done
        /// stay in place.
        /// </summary>
        public bool CaptureEmbeddedPage()
        {
            try
            {
                String url = GetBrowserCaptureLocation();

                Point[] pointArry = new Point[2];

                // The first point holds the browser's location and the second its width and
                // height, not a second corner. Both are converted from device-independent pixels
                // to ink space.
                pointArry[0] = new Point(InkSpaceConversion.DIPToInkSpace(webBrowserLocation.X), InkSpaceConversion.DIPToInkSpace(webBrowserLocation.Y));
                pointArry[1] = new Point(InkSpaceConversion.DIPToInkSpace(EmbeddedPageHost.Width), InkSpaceConversion.DIPToInkSpace(EmbeddedPageHost.Height));

                Image temp = new Image(Guid.NewGuid(), (int)NordeDor.ElviLio.Enums.ObjectUserType.Background, DEFAULT_WIDTH, DEFAULT_HEIGHT, new DPoint(Convert.ToInt32(pointArry[0].X), Convert.ToInt32(pointArry[0].Y)), url, Convert.ToInt32(pointArry[1].X), Convert.ToInt32(pointArry[1].Y), (int)dpi.X);
                DrawImage(temp);

                WebPanel capturedPanel = new WebPanel(temp, (int)NordeDor.ElviLio.Enums.ObjectUserType.Background);
                // The URL comes from localTool.theWebPanel. If that is null, the resulting
                // exception is caught below and the method returns false after the image has
                // already been drawn.
                capturedPanel.URL = localTool.theWebPanel.URL;

                DrawObject(capturedPanel);

                dScroll.addObject(capturedPanel, dScroll.activePage);
                if (NewObjectEvent != null)
                {
                    NewObjectEvent(capturedPanel, dScroll.activePage);
                }
                removeEmbeddedPage();
                Commit();
                return true;
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                return false;
            }
        }

        /// <summary>
        /// Copies the browser's current on-screen pixels into a bitmap, saves it through
        /// Image.PasteImage and returns the path that call writes into path.
        /// </summary>
        public string GetBrowserCaptureLocation()
        {
            //ADDED THE ABILITY TO TAKE A SNAPSHOT OF THE WEB PAGE.

            string path = "";

            System.Drawing.Graphics browserGraphics = EmbeddedPage.CreateGraphics();

            // The bitmap is sized to the browser control and created compatible with its graphics,
            // so the block copy needs no scaling.
            Bitmap MyBitMap = new Bitmap(EmbeddedPage.Width, EmbeddedPage.Height, browserGraphics); // Creates the bitmap
            System.Drawing.Graphics MainGraphics = System.Drawing.Graphics.FromImage(MyBitMap); // Creates the graphics

            IntPtr destinationHDC = browserGraphics.GetHdc();
            IntPtr sourceHDC = MainGraphics.GetHdc();

            // BitBlt takes the destination first. Here the bitmap's device context, sourceHDC,
            // receives the pixels, and the browser's context, destinationHDC, supplies them.
            Win32.BitBlt(sourceHDC, 0, 0, EmbeddedPage.Width, EmbeddedPage.Height, destinationHDC, 0, 0, 0x00CC0020); // SRCCOPY
            // Each device context is released before its Graphics object is disposed, as GDI+
            // requires after GetHdc.
            MainGraphics.ReleaseHdc(sourceHDC);
            MainGraphics.Dispose();
            browserGraphics.ReleaseHdc(destinationHDC);
            browserGraphics.Dispose();

            // PasteImage fills path by reference. The bitmap is disposed only after that call has
            // used it.
            Image.PasteImage(MyBitMap, ref path);
            MyBitMap.Dispose();

            return path;
        }


        #region RichTextBox Methods

        //generic function to commit any active object
        public void Commit()
        {
            //stops any drawing in progress
            FinishInProgressObjects();

            //if anything is selected should I deselect it
            if (MyCanvas.GetSelectedElements().Count > 0 || MyCanvas.GetSelectedStrokes().Count > 0)
            {
                //if anything has been changed
                if (_bSelectionChanged && !_bCancelMove && !localTool.activeRichText)
                {
                    // An edit object is created only when the selection was changed, the move was
                    // not cancelled, and no rich text is being edited. Drag-and-drop keeps
                    // _bCancelMove true while it commits, so restoring a dragged selection records
                    // no edit.
                    createEditObject();
                    _bSelectionChanged = false;
                }
                //and deselection
                clearCanvasSelection();
                // The flag is cleared again after deselecting, because the selection change raised
                // by clearing the canvas selection can set it.
                _bSelectionChanged = false;
                // Called directly so the selection-dependent UI updates even if the canvas raises
                // no selection event.
                MyCanvas_SelectionChanged();
                Selected = false;
            }

            //If there is an active palette (based a specific menu select) completes the palette
            if (localTool.activePasteorDrop)
            {
                // A paste or drop mode lasts for one placement. Afterwards the tool reverts to the
                // one used before it.
                localTool.activePasteorDrop = false;
                localTool.currentTool = localTool.lastUsedTool;
            }

            //to avoid determination which object was inserted, and create objects
            FinishInsertedObjects();

            // In text mode, committing also sends a text-mode update.
            if (localTool.activeTextMode)
            {
                //takes care of text mode animation
                sendTextModeUpdate();
            }

            // Per-edit state is reset, so the next selection starts with no offset and the canvas
            // cursor is no longer forced.
            _bOpenControls = false;
            if (Selected) Selected = false;

            selectionOffset = new System.Windows.Point(0, 0);
            MyCanvas.ForceCursor = false;
        }

        /// <summary>
        /// Stops any drawing that is in progress and removes the drawing objects from the page
        /// </summary>
        private void FinishInProgressObjects()
        {
            //To finish any palette objects when they have answer boxes
            if (localTool != null)
            {
                // Each shape tool is finished only when hasMouseMoved() reports movement. The
                // delete-object tool is finished whenever it is active.
                if (localTool.activeAnswerBox && hasMouseMoved())
                    FinishActiveAnswerBox();

                if (localTool.activeArrow && hasMouseMoved())
                    FinishActiveArrow();

                if (localTool.activeCircle && hasMouseMoved())
                    FinishActiveCircle();

                if (localTool.activeDelObj)
                    FinishActiveDelObj();

                if (localTool.activeLine && hasMouseMoved())
                    FinishActiveLine();

                if (localTool.activeRectangle && hasMouseMoved())
                    FinishActiveRectangle();

                if (localTool.activeStraightLine && hasMouseMoved())
                    FinishActiveStraightLine();

                if (localTool.activeTable && hasMouseMoved())
                    FinishActiveTable();

                if (localTool.activeEmbeddedPoll && hasMouseMoved())
                    FinishActiveEmbeddedPoll(true);
            }

            // A leftover rubber band is removed from the canvas, and its adorner reference is
            // dropped with it.
            if (RubberBand != null)
            {
                MyCanvas.Children.Remove(RubberBand);
                RubberBand = null;
                bandAdorner = null;
            }
        }

        /// <summary>
        /// Redraws the scroll view, then notifies listeners of cmRefreshClickedEvent.
        /// </summary>
        public void CauseRefresh()
        {
            dScroll.refresh();

            if (cmRefreshClickedEvent != null)
            {
                cmRefreshClickedEvent();
            }
        }

        /// <summary>
        /// Throws away everything in progress: the active element, every localTool active flag and
        /// reference, the rubber band and the canvas selection. Unlike Commit, it creates no edit
        /// object.
        /// </summary>
        public void Cancel()
        {
            try
            {
                // _bCancelMove is held true while cancelling and cleared near the end, so the
                // selection change raised below cannot record an edit.
                _bCancelMove = true;
                _bSelectionChanged = false;
                if (localTool.theActiveElement != null)
                {
                    removeElementFromList(localTool.theActiveElement);
                    MyCanvas_SelectionChanged();
                }
                localTool.theActiveElement = null;

                // Whether to restore the previous tool must be read now, because activePasteorDrop
                // is cleared a few lines further down.
                bool changeTools = false;
                if (ActiveInsertObject || localTool.activePasteorDrop)
                {
                    changeTools = true;
                }

                localTool.activeAnswerBox = false;
                localTool.activeArrow = false;
                localTool.activeCircle = false;
                localTool.activeDelObj = false;
                localTool.activeGraphic = false;
                localTool.activeHyperLink = false;
                localTool.activeLine = false;
                localTool.activePen = false;
                localTool.activePointer = false;
                localTool.activeRectangle = false;
                localTool.activeReplay = false;
                localTool.activeRichText = false;
                localTool.activeStraightLine = false;
                localTool.activeTable = false;
                localTool.activeText = false;
                localTool.activeTextMode = false;
                localTool.activeTimeStamp = false;
                localTool.activeWebPanel = false;
                localTool.activeEmbeddedPoll = false;
                localTool.activePasteorDrop = false;

                localTool.theActiveElement = null;
                localTool.theAnswerBox = null;
                localTool.theArrow = null;
                localTool.theCircle = null;
                localTool.theDelObj = null;
                localTool.theHyperLink = null;
                localTool.theImage = null;
                localTool.theLine = null;
                localTool.thePointer = null;
                localTool.theRectangle = null;
                localTool.theRichText = null;
                localTool.theStraightLine = null;
                localTool.theTable = null;
                localTool.theWebPanel = null;
                localTool.theEmbeddedPoll = null;

                MyCanvas.Children.Remove(RubberBand);
                RubberBand = null;

                // Selecting an empty element array clears both the element and the stroke
                // selection.
                if (MyCanvas.GetSelectedElements().Count > 0 || MyCanvas.GetSelectedStrokes().Count > 0)
                {
                    //deselect anything selected
                    MyCanvas.Select(new UIElement[0]);
                    MyCanvas_SelectionChanged();
                }

                if (changeTools)
                {
                    localTool.currentTool = localTool.lastUsedTool; //resets to last used pen
                }

                // In select mode the cursor is reset to the cross used for selecting.
                if (MyCanvas.EditingMode == InkCanvasEditingMode.Select)
                {
                    MyCanvas.Cursor = Cursors.Cross; //the default cursor for select
                }

                // Hides the text bar.
                callSetTextBarVisible(false, false);

                _bCancelMove = false;

                MyCanvas.ForceCursor = false;

                dScroll.refresh();
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Cuts the selection, the selected text or the whole panel to the clipboard.
        /// </summary>
        public void Cut()
        {
            try
            {
                if (!Active) return;

                // In text mode with selected text and no whole-panel selection, a focused embedded
                // browser takes the cut. Otherwise the active rich text box cuts its own text.
                if (localTool.activeTextMode && !Selected && this.activeRichTextBox.Selection.Text != String.Empty)
                {
                    if (EmbeddedPageHost != null && EmbeddedPage != null && EmbeddedPageHost.IsFocused)
                    {
                        EmbeddedPage.Document.ExecCommand("Cut", false, null);
                        return;
                    }

                    this.activeRichTextBox.Cut();

                    return;
                }

                // A single focused rich text box with no strokes cuts only its selected text. An
                // empty text selection cuts nothing.
                if (MyCanvas.GetSelectedElements().Count == 1 && MyCanvas.GetSelectedStrokes().Count == 0 && MyCanvas.GetSelectedElements()[0] is NordeDorRichTextBox && activeRichTextBox != null && activeRichTextBox.IsFocused)
                {
                    // Check to see if the selection contains any text, if not then abort
                    if (activeRichTextBox.Selection.IsEmpty)
                        return;

                    this.activeRichTextBox.Cut();

                    return;
                }

                if (MyCanvas.GetSelectedElements().Count > 0 || MyCanvas.GetSelectedStrokes().Count > 0)
                {
                    StrokeCollection selectedStrokes = MyCanvas.GetSelectedStrokes();
                    // The selected elements are copied into an array before the clipboard and
                    // delete steps run.
                    UIElement[] selectedElements = new UIElement[MyCanvas.GetSelectedElements().Count]; //store the array of the selected elements so that it can be deleted after they're copied
                    MyCanvas.GetSelectedElements().CopyTo(selectedElements, 0);

                    //copy to clipboard what is selected
                    //if there has been any text selected, it will prefer to have
                    //that over anything else
                    Clipboard.Clear();
                    // The clipboard is set only if the data object built from the selection has at
                    // least one format. Delete then runs either way.
                    DataObject dataObj = createDataObjectFromSelection(false);

                    if (dataObj.GetFormats().Length > 0)
                        Clipboard.SetDataObject(dataObj);

                    //deletes the selected drawing and text boxes
                    Delete();
                }
                else if (MyCanvas.GetSelectedElements().Count == 0 && MyCanvas.GetSelectedElements().Count == 0 && Selected && !dScroll.InSession)
                {
                    Clipboard.Clear();
                    Clipboard.SetDataObject(createDataObjectFromSelection(false));
                    dScroll.deleteCurrentPanel();
                }

                // A focused embedded browser also receives a Cut command after the steps above.
                if (EmbeddedPageHost != null && EmbeddedPage != null && EmbeddedPageHost.IsFocused)
                {
                    EmbeddedPage.Document.ExecCommand("Cut", false, null);
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Serializes the page with an XmlSerializer built for its runtime type and puts the XML on
        /// the clipboard under the format name given in type, with autoConvert off.
        /// </summary>
        public void sendToClipboard(string type, Page p)
        {
            XmlSerializer xSerial = new XmlSerializer(p.GetType());
            StringWriter writer = new StringWriter();
            DataObject data = new DataObject();
            xSerial.Serialize(writer, p);
            data.SetData(type, writer.ToString(), false);

            Clipboard.Clear();
            Clipboard.SetDataObject(data);
        }

        /// <summary>
        /// Follows the same priority as Cut: text in text mode, then a single rich text box's
        /// selected text, then the canvas selection or the whole panel, and finally a focused
        /// embedded browser. Nothing is deleted.
        /// </summary>
        public void Copy()
        {
            try
            {
                if (!Active) return;

                if (localTool.activeTextMode && !Selected && this.activeRichTextBox.Selection.Text != String.Empty)
                {
                    if (EmbeddedPageHost != null && EmbeddedPage != null && EmbeddedPageHost.IsFocused)
                    {
                        EmbeddedPage.Document.ExecCommand("Copy", false, null);

                        return;
                    }

                    this.activeRichTextBox.Copy();
                    return;
                }

                if (MyCanvas.GetSelectedStrokes().Count == 0 && MyCanvas.GetSelectedElements().Count == 1 &&
                    MyCanvas.GetSelectedElements()[0] is NordeDorRichTextBox && activeRichTextBox != null &&
                    !activeRichTextBox.Selection.IsEmpty)
                {
                    this.activeRichTextBox.Copy();
                    return;
                }

                // Selected alone, meaning the whole panel, is enough to copy here, unlike the
                // first branch in Cut.
                if (MyCanvas.GetSelectedElements().Count > 0 || MyCanvas.GetSelectedStrokes().Count > 0 || Selected)
                {
                    //if there has been any text selected, it will prefer to have
                    //that over anything else
                    Clipboard.Clear();
                    DataObject dataObj = createDataObjectFromSelection(false);

                    if (dataObj.GetFormats().Length > 0)
                        Clipboard.SetDataObject(dataObj);
                }
                else if (EmbeddedPage != null && EmbeddedPageHost != null && EmbeddedPageHost.IsFocused)
                {
                    EmbeddedPage.Document.ExecCommand("Copy", false, null);

                    return;
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Returns true when a panel paste must be cancelled. It is always cancelled in
        /// ProjectorMode, and in session while objects are syncing. If the book has audio the user
        /// is asked, with No as the default: any answer but Yes cancels, and Yes clears the audio
        /// and lets the paste go on.
        /// </summary>
        private bool CancelPanelPasteFromExistingAudio()
        {
            if (MyBoxType == BoxType.ProjectorMode)
            {
                MessageBox.Show(Properties.Resources.UsersCannotPasteProjectorMode, Properties.Resources.Warning,
                                            MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.OK);
                return true;
            }
            if (dScroll.InSession && dScroll.currentlySyncingObjects)
            {
                MessageBox.Show(Properties.Resources.UsersCannotPasteAudio, Properties.Resources.Warning,
                                            MessageBoxButton.OK, MessageBoxImage.Exclamation, MessageBoxResult.OK);
                return true;
            }
            if (dScroll.Book.HasAudio)
            {
                if (MessageBox.Show(NordeDor.ElviLio.Controls.Properties.Resources.BeforePerformingRemoveAudio, Properties.Resources.Warning,
                                            MessageBoxButton.YesNo, MessageBoxImage.Exclamation, MessageBoxResult.No) != MessageBoxResult.Yes)
                {
                    return true;
                }
                dScroll.Book.ClearAudio();
            }
            return false;
        }


        /// <summary>
        /// Reading the clipboard data is the test itself. It tries Xaml first, then Rtf, then
        /// UnicodeText; the text read is discarded. If the read throws, the user sees the too-large
        /// message and the result is false.
        /// </summary>
        private bool checkClipboardDataSize()
        {
            bool result = false;

            try
            {
                if (Clipboard.ContainsData(DataFormats.Xaml))
                {
                    string temp = (string)Clipboard.GetDataObject().GetData(DataFormats.Xaml);
                    result = true;
                }
                else if (Clipboard.GetDataObject().GetDataPresent(DataFormats.Rtf))
                {
                    string temp = (string)Clipboard.GetDataObject().GetData(DataFormats.Rtf);
                    result = true;
                }
                else
                {
                    string temp = (string)Clipboard.GetDataObject().GetData(DataFormats.UnicodeText);
                    result = true;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(Properties.Resources.ContentPastingTooLargeTB, Properties.Resources.NordeDor, MessageBoxButton.OK, MessageBoxImage.Information);
                result = false;
                Log.WriteError("Getting data from clipboard failed: " + ex.Message);
            }
            return result;

        }

        /// <summary>
        /// Returns true when something was deleted or cancelled, or when nothing was selected. It
        /// returns false when the panel is inactive, in text mode, when DeleteObjects refuses, or
        /// on an exception.
        /// </summary>
        public bool Delete()
        {
            try
            {
                // A selected whole panel is removed through RequestInboxDeletePanelEvent, except during a session. Execution
                // continues so any active insert is cancelled as well.
                if (Selected && !dScroll.InSession)
                {
                    //Removes the panel from the parent inbox
                    if (RequestInboxDeletePanelEvent != null)
                        RequestInboxDeletePanelEvent();
                }

                // With an active element or an insert in progress, Delete just cancels that work
                // and reports success.
                if (localTool.theActiveElement != null || ActiveInsertObject)
                {
                    Cancel();
                    return true;
                }

                if (!Active || localTool.activeTextMode) return false;

                if (!hasSelection) return true;

                //Ask animatibles if they wish to remain or be deleted
                bool animationChanged;
                // The elements are passed as a list copy. DeleteObjects returns false, leaving
                // everything in place, when any selected text box has focus.
                if (!DeleteObjects(out animationChanged, MyCanvas.GetSelectedElements().ToList(),
                                 MyCanvas.GetSelectedStrokes())) return false;
                Cancel();
                if (animationChanged)
                {
                    // When the last animation is gone, the parent is told via PreviewAnimationEnabledChangedEvent(false).
                    if (dScroll.CurrentPage.AnimationList.Count == 0)
                    {
                        //Notify the parent inbox of the change
                        if (PreviewAnimationEnabledChangedEvent != null) PreviewAnimationEnabledChangedEvent(false);
                    }

                    // The animation list is rebuilt once after all deletions, not per element.
                    UpdateAnimationList();
                }
            }
            catch (Exception e)
            {
                Log.WriteError("Unable to successfully call Delete()");
                Log.WriteException(e);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Builds one DelObj holding an EditDet for every deleted element and for the IDs of the
        /// deleted strokes. It removes them from the canvas, stores the DelObj on the active page
        /// and raises NewObjectEvent with it. animationChanged comes back true whenever at least
        /// one element was deleted.
        /// </summary>
        private bool DeleteObjects(out bool animationChanged, List<UIElement> elements, StrokeCollection strokes)
        {
            DelObj tempDelObj = new DelObj(Guid.NewGuid(), (int)m_UserType);
            tempDelObj.ignoreStartIndex = true;
            animationChanged = false;

            // A focused text box aborts the whole delete before anything is changed.
            if (elements.Any(el => el is NordeDorRichTextBox && ((NordeDorRichTextBox)el).IsFocused))
                return false;

            List<UIElement> elementsToDelete = new List<UIElement>();
            foreach (UIElement t in elements)
            {
                if (t is NordeDorRichTextBox)
                {
                    // Keeps the count of text boxes on the panel in step with the removals.
                    numberOfTextBoxes--;
                }

                // Every selected element is cast to INordeDorControl for its ID. An element that
                // is not one throws, and Delete catches this and returns false.
                EditDet ed = new EditDet(((INordeDorControl)t).UniqueID);
                tempDelObj.EditList.Add(ed);
                elementsToDelete.Add(t);

                //Handle Animations in Viewing Mode (Not in Presentation Mode)
                if (!dScroll.InSession && t is IAnimatable)
                {
                    // Outside a session, an animatable element is unanimated only when the page
                    // has no AdvanceAnimation objects. The animation list is copied once, before
                    // the first change, so an undo can restore it.
                    if (dScroll.CurrentPage.iList.Count(o => o is AdvanceAnimation) == 0)
                    {
                        if (tempDelObj.SavedAnimationListForUndo == null)
                            tempDelObj.SavedAnimationListForUndo = dScroll.CurrentPage.AnimationList.ToList();

                        UnAnimateElement(t as IAnimatable);
                    }
                }

                //No sense updating the animation list on every single element
                animationChanged = true;

                // Each deleted ID is added to IgnoreAnimationList at most once.
                if (!IgnoreAnimationList.Contains(ed.ObjectID))
                {
                    IgnoreAnimationList.Add(ed.ObjectID);
                }
            }

            //Handle removing from inbox
            foreach (UIElement t in elementsToDelete)
            {
                // Removal runs as a separate pass after every EditDet has been recorded.
                removeElementFromList(t);
            }

            StrokeCollection strokesToDelete = new StrokeCollection();
            foreach (Ink stroke in strokes)
            {
                // Strokes without a unique ID property are still removed, but they add no entry to
                // the delete record.
                if (DoesPropertyExist(stroke, g_UniqueID))
                {
                    // Table strokes may share an ID with one another, so the ID is added only
                    // if it is not already in the list. Other strokes add their own ID every time.
                    if (DoesPropertyExist(stroke, g_OTypeID) && getObjectTypeFromStroke(stroke) == (int)ObjectType.Table)
                        //This stroke better be apart of a highlighter or inkerase
                    {
                        // Table strokes are checked against IDs already recorded. For example,
                        // four selected strokes of one table produce a single EditDet.
                        bool notListed = true;
                        foreach (EditDet det in tempDelObj.EditList)
                        {
                            if (getUniqueIDFromStroke(stroke).Equals(det.ObjectID_String))
                            {
                                notListed = false;
                                break;
                            }
                        }
                        if (notListed)
                        {
                            EditDet temp = new EditDet(new Guid(getUniqueIDFromStroke(stroke)));
                            tempDelObj.EditList.Add(temp);
                        }
                    }
                    else
                    {
                        EditDet temp = new EditDet(new Guid(getUniqueIDFromStroke(stroke)));
                        tempDelObj.EditList.Add(temp);
                    }
                }
                strokesToDelete.Add(stroke);
            }
            // All selected strokes are removed in one call, after every ID has been collected.
            removeStrokesFromList(strokesToDelete);

            // Record the delete object on the page before raising NewObjectEvent, in the same way inserts are
            // recorded.
            dScroll.addObject(tempDelObj, dScroll.activePage);
            if (NewObjectEvent != null)
            {
                NewObjectEvent(tempDelObj, dScroll.activePage);
            }

            return true;
        }

        /// <summary>
        /// Clears the panel through the base class, after dropping the whole-panel selection. It
        /// then removes any ink highlight and restarts the paste offset at 0. Failures are only
        /// logged.
        /// </summary>
        public override void cls()
        {
            try
            {
                if (Selected)
                    Selected = false;

                base.cls();

                MyInkCanvas.RemoveInkHighlight();

                _iPasteOffset = 0;
            }
            catch (Exception er)
            {
                Common.Log.WriteException(er);
            }
        }

        #endregion

        #region Move Selection Method

        /// <summary>
        /// Nudges the selection by 8 units per call in the given direction. A direction outside the
        /// four handled cases leaves the offset at (0, 0). The selection is marked changed even
        /// when nothing moved, so the next Commit may record an edit.
        /// </summary>
        public void moveSelection(NordeDor.ElviLio.Enums.MoveDirection moveType)
        {
            #region test
            System.Windows.Point moveCoords = new System.Windows.Point();

            switch (moveType)
            {
                case NordeDor.ElviLio.Enums.MoveDirection.Down:
                    {
                        moveCoords = new System.Windows.Point(0, 8);
                        break;
                    }
                case NordeDor.ElviLio.Enums.MoveDirection.Up:
                    {
                        moveCoords = new System.Windows.Point(0, -8);
                        break;
                    }
                case NordeDor.ElviLio.Enums.MoveDirection.Right:
                    {
                        moveCoords = new System.Windows.Point(8, 0);
                        break;
                    }
                case NordeDor.ElviLio.Enums.MoveDirection.Left:
                    {
                        moveCoords = new System.Windows.Point(-8, 0);
                        break;
                    }
            }

            // The offsets are finite in every case above, so this test passes and the move always
            // runs.
            if (!Double.IsInfinity(moveCoords.X) && !Double.IsInfinity(moveCoords.Y))
                MoveSelectedChildren(moveCoords.X, moveCoords.Y);

            _bSelectionChanged = true;

            #endregion
        }


        /// <summary>
        /// Moves the selected strokes and elements by (x, y) but keeps a 12-unit margin inside the
        /// canvas. For example, with bounds.Top at 15 and y at -8, y becomes -3. With a canvas
        /// height of 500, bounds.Bottom at 485 and y at 8, the overshoot of 5 reduces y to 3.
        /// </summary>
        private void MoveSelectedChildren(double x, double y)
        {

            Rect bounds = MyCanvas.GetSelectionBounds();
            // An empty selection has Rect.Empty bounds, and nothing is moved.
            if (bounds == Rect.Empty)
            {
                return;
            }
            // Avoid moving left or up of inbox.
            if (bounds.Top + y < 12)
            {
                y = 12 - bounds.Top;
            }
            if (bounds.Left + x < 12)
            {
                x = 12 - bounds.Left;
            }
            // Avoid moving down or right of inbox.
            if (bounds.Bottom + y + 12 > MyCanvas.Height)
            {
                y -= (bounds.Bottom + y + 12) - MyCanvas.Height;
            }
            if (bounds.Right + x + 12 > MyCanvas.Width)
            {
                x -= (bounds.Right + x + 12) - MyCanvas.Width;
            }

            // A pure translation matrix. Strokes are transformed in place, without transforming
            // their stylus tips.
            Matrix matrix = new Matrix(1, 0, 0, 1, x, y);
            MyCanvas.GetSelectedStrokes().Transform(matrix, false);

            foreach (UIElement child in MyCanvas.GetSelectedElements())
            {
                // Elements are moved through their InkCanvas Left and Top attached values, which
                // must already hold doubles for the cast to work.
                child.SetValue(InkCanvas.LeftProperty,
                               (double)child.GetValue(InkCanvas.LeftProperty) + x);
                child.SetValue(InkCanvas.TopProperty,
                               (double)child.GetValue(InkCanvas.TopProperty) + y);
            }


            // The resize adorner is redrawn so its frame follows the moved selection.
            resizeAdorner.RedrawSelectionAdorner();
            _bSelectionChanged = true;
        }

        #endregion

        /// <summary>
        /// Stores the visible part of the canvas as a rectangle from the given integer bounds.
        /// </summary>
        public void setCanvasVisibleArea(int x, int y, int width, int height)
        {
            this.canvasVisibleArea = new System.Windows.Rect(x, y, width, height);
        }

        /// <summary>
        /// Starts a drag of the current selection, and does nothing when nothing is selected.
        /// DoDragDrop blocks until the drop ends, so the memory stream that backs the data object
        /// stays alive for the whole drag and is disposed afterwards.
        /// </summary>
        private void createDragDrop()
        {
            if (MyCanvas.GetSelectedElements().Count == 0 && MyCanvas.GetSelectedStrokes().Count == 0) return;

            using (System.IO.MemoryStream ms = new System.IO.MemoryStream())
            {
                DataObject data = createDataObjectFromSelection(true, ms);

                // While dragging, edits are suppressed and the canvas adorner ignores hit tests.
                // The selection bounds are kept in dragRect.
                _bCancelMove = true;
                m_CanvasAdorner.IsHitTestVisible = false;
                dragRect = new RectangleGeometry(MyCanvas.GetSelectionBounds());

                // Launch the drag-and-drop operation.
                DragDrop.DoDragDrop(this, data, DragDropEffects.Copy | DragDropEffects.Move);

                if (_bIsParent)
                {
                    // When _bIsParent is set, the selection is shifted back from its current
                    // bounds to originalSelectionLocation and then committed. Because _bCancelMove
                    // is still true at this point, that Commit records no edit object.
                    MoveSelectedChildren(originalSelectionLocation.X - MyCanvas.GetSelectionBounds().X, originalSelectionLocation.Y - MyCanvas.GetSelectionBounds().Y);
                    Commit();
                }

                // Drag state is cleared and the adorner redrawn without the drag rectangle. Then
                // edits are allowed again and _bIsParent is reset for the next drag.
                dragRect = null;
                m_CanvasAdorner.DragRectangle = null;
                m_CanvasAdorner.InvalidateVisual();
                _bCancelMove = false;
                _bIsParent = false;
            }
        }
	    #endregion
    }
}

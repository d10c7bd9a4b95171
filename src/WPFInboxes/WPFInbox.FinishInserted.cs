/*
 * Turns objects placed or pasted on the ink canvas into stored page objects.
 * InsertNordeDorObjectArray prepares a batch of graphics, draws them, adds them to the active
 * page, raises NewObjectsEvent and selects them for offset pasting. The FinishActive methods read
 * the pending object that localTool holds, sometimes together with the control in
 * theActiveElement. Where needed they convert its canvas position and size to stored coordinates,
 * add it to dScroll's active page and raise NewObjectEvent. Each one then clears its pending
 * fields and active flag in a finally block, so the next input starts fresh. The Palette methods
 * drag an image under a hidden cursor from down through move to up, and insertRichTextBox creates
 * and selects a text box that FinishActiveTextBox later commits.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Threading;
using System.Xml.Serialization;
using Ink = System.Windows.Ink;
using NordeDor.ElviLio.Enums;
using NordeDor.ElviLio.Graphics;
using NordeDor.Common;
using System.Runtime.Versioning;

using Convert = System.Convert;
namespace NordeDor.ElviLio.Controls
{
    public partial class WPFInbox : BaseBox
    {
        ///<summary>
        ///Adds a new NordeDor Object to the canvas
        ///</summary>
        private void InsertNordeDorObjectArray(bool useMouseLoc, List<GraphicsObject> iList)
        {
            // Makes sure the text box limit message is shown at most once per batch, however many
            // text boxes are dropped.
            bool tooMany = false;
            for (int i = 0; i < iList.Count; i++)
            {
                GraphicsObject theGraphic = iList[i];
                // Every inserted object gets a fresh id, so strokes and controls drawn for it can
                // be found again by that id further down.
                theGraphic.UniqueID = Guid.NewGuid();
                // The user type is stored as the decimal string of its enum value.
                theGraphic.sUserType = ((int)userType).ToString();

                if (theGraphic.MyType == NordeDorType.NordeDorLink)
                {
                    string captionString = ((Link)theGraphic).Caption;
                    string aliasString = ((Link)theGraphic).Alias;
                    // The single | makes both sanitizeString calls run, so the alias is cleaned
                    // even when the caption already changed; the message and write-back happen if
                    // either changed.
                    if (NoteBook.sanitizeString(ref captionString) | NoteBook.sanitizeString(ref aliasString))
                    {
                        System.Windows.MessageBox.Show(Properties.Resources.IllegalCharRemoved, Properties.Resources.NordeDor, System.Windows.MessageBoxButton.OK);
                        ((Link)theGraphic).Caption = captionString;
                        ((Link)theGraphic).Alias = aliasString;
                    }
                }

                else if (theGraphic is RichText)
                {
                    // At 100 or more text boxes, a rich text object is dropped from the batch
                    // instead of inserted.
                    if (numberOfTextBoxes < 100)
                    {
                        RichText rtb = (RichText)theGraphic;
                        // Scales the position by dpi over 96; at 144 dpi the factor is 1.5, so an
                        // X of 100 becomes 150.
                        rtb.ptStart.X = (int)(rtb.ptStart.X * (dpi.X / 96.0));
                        rtb.ptStart.Y = (int)(rtb.ptStart.Y * (dpi.X / 96.0));
                        // An empty Version marks text not yet passed through stripTabs; stamping
                        // ProductVersion afterwards stops it being processed again.
                        if (string.IsNullOrEmpty(rtb.Version))
                        {
                            // The last argument is 1024 over the object's pWidth, so text saved at
                            // a pWidth of 512 is passed a factor of 2.0.
                            rtb.RTF = RichText.stripTabs(rtb.RTF, rtb.Width, rtb.Height, true, (1024.0 / rtb.pWidth));
                            rtb.Version = System.Windows.Forms.Application.ProductVersion;
                        }
                    }
                    else
                    {
                        if (!tooMany)
                        {
                            System.Windows.MessageBox.Show(Properties.Resources.TextBoxLimit, Properties.Resources.NordeDor, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Hand);
                            tooMany = true;
                        }
                        // Removing the item shifts the rest down by one, so i is stepped back:
                        // after removing index 3 the loop visits the new index 3 next rather than
                        // skipping it.
                        iList.Remove(theGraphic);
                        i--;
                    }
                }
                else if (theGraphic is EditObj)
                {
                    EditObj editObj = (EditObj)theGraphic;
                    // Removable edit objects have their text stripped against the default page
                    // size with a factor of 1; others use their own box size and 1024 over pWidth.
                    if (editObj.isRemovable)
                    {
                        foreach (EditDet det in editObj.EditList)
                        {
                            if (string.IsNullOrEmpty(det.Version))
                            {
                                det.Rtf = RichText.stripTabs(det.Rtf, DEFAULT_WIDTH, DEFAULT_HEIGHT, false, 1);
                                det.Version = System.Windows.Forms.Application.ProductVersion;
                            }
                        }
                    }
                    else
                    {
                        foreach (EditDet det in editObj.EditList)
                        {
                            if (string.IsNullOrEmpty(det.Version))
                            {
                                // Box size comes from the end point minus the start point, so a
                                // box from (100,50) to (400,250) is passed 300 by 200.
                                det.Rtf = RichText.stripTabs(det.Rtf, (editObj.ptEnd.X - editObj.ptStart.X), (editObj.ptEnd.Y - editObj.ptStart.Y), true, (1024.0 / editObj.pWidth));
                                det.Version = System.Windows.Forms.Application.ProductVersion;
                            }
                        }
                    }
                }
            }
            // Commit runs before anything from the batch is drawn or stored, and also when every
            // item was dropped.
            Commit();
            if (iList.Count > 0)
            {
                // The batch is drawn, added to the active page and then reported through
                // NewObjectsEvent in a single call.
                DrawObject(iList);
                dScroll.addObject(iList, dScroll.activePage);
                if (NewObjectsEvent != null)
                {
                    NewObjectsEvent(iList, dScroll.activePage);
                }

                // Switching to the selection tool lets the selection made below be dragged and
                // offset as a paste.
                localTool.currentTool = toolType.SelectionTool;
                List<UIElement> elements = new List<UIElement>();
                StrokeCollection strokes = new StrokeCollection();

                // For each inserted object, looks for the stroke whose stored unique id matches,
                // then for a canvas control with the same UniqueID, collecting both for one
                // selection.
                foreach (GraphicsObject obj in iList)
                {
                    bool found = false;
                    foreach (Stroke s in MyCanvas.Strokes)
                    {
                        // Strokes without the unique id property are skipped before their id is
                        // read.
                        if (!DoesPropertyExist(s, g_UniqueID)) continue;
                        if (!getUniqueIDFromStroke(s).Equals(obj.UniqueID.ToString())) continue;
                        strokes.Add(s);
                        break;
                    }
                    if (!found)
                    {
                        foreach (UIElement child in MyCanvas.Children)
                        {
                            if (child is INordeDorControl)
                            {
                                if (((INordeDorControl)child).UniqueID.Equals(obj.UniqueID))
                                {
                                    elements.Add(child);
                                    break;
                                }
                            }
                        }
                    }
                }
                // Selects the inserted strokes and controls together, then marks a paste or drop
                // as active so offsetPaste can place them at the mouse or an offset.
                MyCanvas.Select(strokes, elements);
                localTool.activePasteorDrop = true;
                offsetPaste(useMouseLoc);
            }
        }

        /// <summary>
        /// Starts a palette image drag: inserts the image at _ptStart, turns off ink editing and
        /// lasso, and hides the cursor once so the image itself acts as the pointer. An empty path
        /// does nothing.
        /// </summary>
        private void PaletteDown(string file)
        {
            try
            {
                if (file != "")
                {
                    picPalette = insertImageBox(file, _ptStart);
                    MyCanvas.EditingMode = InkCanvasEditingMode.None;
                    MyCanvas.LassoTool = false;
                    // The flag keeps the cursor from being hidden twice and tells PaletteUp there
                    // is a cursor to restore.
                    if (!_bCursorHidden)
                    {
                        MyCanvas.Cursor = System.Windows.Input.Cursors.None;
                        _bCursorHidden = true;
                    }
                }
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
        }

        /// <summary>
        /// Moves the dragged palette image to the pointer and records that it moved, which
        /// PaletteUp turns into a selection change.
        /// </summary>
        private void PaletteMove(Point loc)
        {
            try
            {
                picPalette.SetValue(InkCanvas.LeftProperty, loc.X);
                picPalette.SetValue(InkCanvas.TopProperty, loc.Y);
                _bPaletteMoved = true;
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
        }

        /// <summary>
        /// Ends the palette drag: restores the cursor, selects the dropped image and releases
        /// picPalette, so a later PaletteMove needs a new PaletteDown first.
        /// </summary>
        private void PaletteUp()
        {
            try
            {
                MyCanvas.Cursor = null;
                _bCursorHidden = false;
                MyCanvas.Select(new UIElement[] { picPalette });
                // _bSelectionChanged is raised only when the image was moved between down and up;
                // a plain click leaves it untouched.
                if (_bPaletteMoved)
                {
                    _bPaletteMoved = false;
                    _bSelectionChanged = true;
                }
                picPalette = null;
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
        }

        /// <summary>
        /// Commits whichever of the image, hyperlink, text box, time stamp and poll placements are
        /// pending, passing false so each may restore the current tool.
        /// </summary>
        private void FinishInsertedObjects()
        {
            if (localTool.activeGraphic)
            {
                FinishActiveGraphic(false);
            }
            if (localTool.activeHyperLink)
            {
                FinishActiveHyperlink(false);
            }
            if (localTool.activeRichText)
            {
                FinishActiveTextBox(false);
            }
            if (localTool.activeTimeStamp)
            {
                FinishActiveTimeStamp(false);
            }
            if (localTool.activeEmbeddedPoll)
            {
                FinishActiveEmbeddedPoll(false);
            }
        }

        /// <summary>
        /// Draws the pending line unless it has zero length, such as a click without a drag; the
        /// pending line is cleared either way.
        /// </summary>
        private void FinishActiveLine()
        {
            try
            {
                if (_ptStart.X != _ptEnd.X || _ptStart.Y != _ptEnd.Y)
                {
                    DrawObject(localTool.theLine);
                }
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
            finally
            {
                localTool.theLine = null;
                localTool.activeLine = false;
            }
        }

        /// <summary>
        /// Draws the pending circle and clears it; unlike answer boxes and tables it is not added
        /// to the page or reported here.
        /// </summary>
        private void FinishActiveCircle()
        {
            try
            {
                DrawObject(localTool.theCircle);
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
            finally
            {
                localTool.theCircle = null;
                localTool.activeCircle = false;
            }
        }

        private void FinishActiveRectangle()
        {
            try
            {
                // DrawRectangle gets the field by reference, and the field is cleared in finally
                // whatever it did with it.
                DrawRectangle(ref localTool.theRectangle);
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
            finally
            {
                localTool.theRectangle = null;
                localTool.activeRectangle = false;
            }
        }

        private void FinishActiveArrow()
        {
            try
            {
                DrawObject(localTool.theArrow);
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
            finally
            {
                localTool.theArrow = null;
                localTool.activeArrow = false;
            }
        }

        private void FinishActiveAnswerBox()
        {
            try
            {
                // Unlike lines, circles and arrows, answer boxes and tables are also stored on the
                // page and reported to NewObjectEvent.
                dScroll.addObject(localTool.theAnswerBox, dScroll.activePage);
                DrawObject(localTool.theAnswerBox);
                if (NewObjectEvent != null)
                {
                    NewObjectEvent(localTool.theAnswerBox, dScroll.activePage);
                }
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
            finally
            {
                localTool.theAnswerBox = null;
                localTool.activeAnswerBox = false;
            }
        }

        /// <summary>
        /// Adds the pending table to the page, scales its corners by dpi over 96 per axis and draws
        /// it; at 120 dpi a start X of 400 becomes 500.
        /// </summary>
        private void FinishActiveTable()
        {
            try
            {
                dScroll.addObject(localTool.theTable, dScroll.activePage);
                localTool.theTable.ptStart.X = (int)(localTool.theTable.ptStart.X * (dpi.X / 96.0));
                localTool.theTable.ptStart.Y = (int)(localTool.theTable.ptStart.Y * (dpi.Y / 96.0));
                localTool.theTable.ptEnd.X = (int)(localTool.theTable.ptEnd.X * (dpi.X / 96.0));
                localTool.theTable.ptEnd.Y = (int)(localTool.theTable.ptEnd.Y * (dpi.Y / 96.0));
                DrawObject(localTool.theTable);
                if (NewObjectEvent != null)
                {
                    NewObjectEvent(localTool.theTable, dScroll.activePage);
                }
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
            finally
            {
                localTool.theTable = null;
                localTool.activeTable = false;
            }
        }

        private void FinishActiveStraightLine()
        {
            try
            {
                if (_ptStart.X != _ptEnd.X || _ptStart.Y != _ptEnd.Y)
                {
                    DrawObject(localTool.theStraightLine);
                }
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
            finally
            {
                localTool.theStraightLine = null;
                localTool.activeStraightLine = false;
            }
        }

        /// <summary>
        /// Stores and reports the pending object only when its EditList holds entries; an empty one
        /// is discarded. Nothing is drawn here.
        /// </summary>
        private void FinishActiveDelObj()
        {
            try
            {
                if (localTool.theDelObj.EditList.Count != 0)
                {
                    dScroll.addObject(localTool.theDelObj, dScroll.activePage);
                    if (NewObjectEvent != null)
                    {
                        NewObjectEvent(localTool.theDelObj, dScroll.activePage);
                    }
                }
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
            finally
            {
                localTool.theDelObj = null;
                localTool.activeDelObj = false;
            }
        }

        /// <summary>
        /// Commits a placed image: its position and size are taken from the canvas control,
        /// converted to ink space and scaled by dpi, then used to build the stored Image, with
        /// retries on communication errors.
        /// </summary>
        private void FinishActiveGraphic(bool calledFromToolChanged)
        {
            try
            {
                NordeDorImage dImage = localTool.theActiveElement as NordeDorImage;
                if (dImage != null)
                {
                    Point p = new Point(InkSpaceConversion.DIPToInkSpace((double)dImage.GetValue(InkCanvas.LeftProperty)), InkSpaceConversion.DIPToInkSpace((double)dImage.GetValue(InkCanvas.TopProperty)));
                    Size s = new Size(InkSpaceConversion.DIPToInkSpace(dImage.Width), InkSpaceConversion.DIPToInkSpace(dImage.Height));


                    p.X *= (dpi.X / 96.0);
                    p.Y *= (dpi.Y / 96.0);
                    s.Height *= (dpi.X / 96.0);
                    s.Width *= (dpi.X / 96.0);

                    // Each pass resets the result to OK, so the loop repeats only when the user
                    // picks Retry on a communication error.
                    System.Windows.Forms.DialogResult dRetryResult = System.Windows.Forms.DialogResult.OK;
                    do
                    {
                        dRetryResult = System.Windows.Forms.DialogResult.OK;
                        localTool.theImage = new NordeDor.ElviLio.Graphics.Image(dImage.UniqueID, (int)this.m_UserType, DEFAULT_WIDTH, DEFAULT_HEIGHT, new DPoint(Convert.ToInt32(p.X), Convert.ToInt32(p.Y)), dImage.FilePath, Convert.ToInt32(s.Width), Convert.ToInt32(s.Height), 96);
                        if (Errors.IsCommunicationError(localTool.theImage.RetCode))
                        {
                            // Retry rebuilds the image from the same inputs; Cancel ends the loop
                            // and leads to the control being removed below.
                            dRetryResult = System.Windows.Forms.MessageBox.Show(Errors.getMessage(localTool.theImage.RetCode), Properties.Resources.NordeDor, System.Windows.Forms.MessageBoxButtons.RetryCancel);
                        }
                        else if (localTool.theImage.RetCode == Errors.ERR_NO_NODE)
                        {
                            // This return code calls LostNodeEvent, and then the image is built once more
                            // below, with truncating casts in place of rounding.
                            if (LostNodeEvent != null)
                            {
                                LostNodeEvent();
                            }
                        }
                        else if (localTool.theImage.RetCode != 0)
                        {
                            // Any other non-zero code is shown with a plain OK button and ends the
                            // loop without storing the image.
                            System.Windows.Forms.MessageBox.Show(Errors.getMessage(localTool.theImage.RetCode), Properties.Resources.NordeDor, System.Windows.Forms.MessageBoxButtons.OK);
                        }
                    } while (dRetryResult == System.Windows.Forms.DialogResult.Retry);
                    // A zero return code with no cancel means the image was built, so it is stored
                    // and reported.
                    if (dRetryResult != System.Windows.Forms.DialogResult.Cancel && localTool.theImage.RetCode == 0)
                    {
                        dScroll.addObject(localTool.theImage, dScroll.activePage);
                        if (NewObjectEvent != null)
                        {
                            NewObjectEvent(localTool.theImage, dScroll.activePage);
                        }
                    }
                    else if (dRetryResult != System.Windows.Forms.DialogResult.Cancel && localTool.theImage.RetCode == Errors.ERR_NO_NODE)
                    {
                        localTool.theImage = new NordeDor.ElviLio.Graphics.Image(dImage.UniqueID, (int)this.m_UserType, DEFAULT_WIDTH, DEFAULT_HEIGHT, new DPoint((int)p.X, (int)p.Y), dImage.FilePath, (int)s.Width, (int)s.Height, 96);
                        if (localTool.theImage.RetCode == 0)
                        {
                            dScroll.addObject(localTool.theImage, dScroll.activePage);
                            if (NewObjectEvent != null)
                            {
                                NewObjectEvent(localTool.theImage, dScroll.activePage);
                            }
                        }
                    }
                    else
                    {
                        // After a cancel or an unhandled failure the canvas control is removed,
                        // and the selection change is replayed so a pending drag and drop is
                        // updated.
                        removeElementFromList(localTool.theActiveElement);
                        MyCanvas_SelectionChanged();//needed to handle drag and drop
                    }
                }
                else
                {
                    Log.WriteError("Error in FinishActiveGraphic: theActiveElement was either null or not a NordeDorImage. ActiveGraphic: " + localTool.activeGraphic + ", theActiveElement: " + (localTool.theActiveElement != null ? localTool.theActiveElement.ToString() : "null"));
                }
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
            finally
            {
                localTool.theActiveElement = null;
                localTool.theImage = null;
                localTool.activeGraphic = false;
                _bSelectionChanged = false;
                // When called during a tool change the caller sets the tool, so the current tool
                // is left alone; otherwise it returns to the palette tool if a palette is active,
                // else to the last used tool.
                if (!calledFromToolChanged)
                {
                    if (clsDrawingTool.activePalette)
                    {
                        localTool.currentTool = toolType.PaletteTool;
                    }
                    else
                    {
                        localTool.currentTool = localTool.lastUsedTool;
                    }
                }
            }
        }

        /// <summary>
        /// Commits a text box: a box with text becomes a stored RichText at its canvas position and
        /// size, and an empty box is removed from the canvas.
        /// </summary>
        private void FinishActiveTextBox(bool calledFromToolChanged)
        {
            try
            {
                NordeDorRichTextBox activeTextBox = localTool.theActiveElement as NordeDorRichTextBox;
                if (activeTextBox != null)
                {
                    // Treats a box whose text is empty or a lone line break as empty.
                    if (activeTextBox.Text != "" && activeTextBox.Text != "\r\n")
                    {
                        // Scrolls the box back to its start before its position, size and content
                        // are read.
                        activeTextBox.ScrollToHome();

                        Point p = new Point(InkSpaceConversion.DIPToInkSpace((double)activeTextBox.GetValue(InkCanvas.LeftProperty)), InkSpaceConversion.DIPToInkSpace((double)activeTextBox.GetValue(InkCanvas.TopProperty)));
                        Size s = new Size(InkSpaceConversion.DIPToInkSpace(activeTextBox.Width), InkSpaceConversion.DIPToInkSpace(activeTextBox.Height));

                        p.X *= (dpi.X / 96.0);
                        p.Y *= (dpi.X / 96.0);
                        s.Height *= (dpi.X / 96.0);
                        s.Width *= (dpi.X / 96.0);
                        // Reuses the RichText made by insertRichTextBox when there is one, so its
                        // id and user type are kept; otherwise starts a new one.
                        if (localTool.theRichText == null)
                        {
                            localTool.theRichText = new RichText();
                        }
                        localTool.theRichText.ptStart = new DPoint((int)p.X, (int)p.Y);
                        localTool.theRichText.Width = (int)s.Width;
                        localTool.theRichText.Height = (int)s.Height;
                        localTool.theRichText.RTF = activeTextBox.RTF;
                        localTool.theRichText.Xaml = activeTextBox.Xaml;
                        // The stored object is marked private exactly when the box's contents
                        // color reports Private.
                        localTool.theRichText.isPrivate = activeTextBox.getContentsColor() == ContentsColor.Private;
                        localTool.theRichText.HasAnimation = activeTextBox.HasAnimation;
                        dScroll.addObject(localTool.theRichText, dScroll.activePage);
                        if (NewObjectEvent != null)
                        {
                            NewObjectEvent(localTool.theRichText, dScroll.activePage);
                        }
                        if (activeTextBox.HasAnimation)
                        {
                            // Keeps only the type of the first animation, clears the list, then
                            // passes that type to AnimateItem and refreshes the animation list.
                            AnimationType animation = activeTextBox.AnimationList[0].AnimationType;
                            activeTextBox.AnimationList.Clear();
                            AnimateItem(animation, activeTextBox);
                            UpdateAnimationList();
                        }

                    }
                    else
                    {
                        removeElementFromList(activeTextBox);
                    }
                }
                else
                {
                    Log.WriteError("Error in FinishActiveTextBox: theActiveElement was either null or not a NordeDorRichTextBox. ActiveRichText: " + localTool.activeRichText + ", theActiveElement: " + (localTool.theActiveElement != null ? localTool.theActiveElement.ToString() : "null"));
                }
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
            finally
            {
                localTool.theActiveElement = null;
                localTool.theRichText = null;
                localTool.activeRichText = false;
                _bSelectionChanged = false;
                // Outside a tool change the last used tool is restored and the box's Selected
                // state is cleared.
                if (!calledFromToolChanged)
                {
                    localTool.currentTool = localTool.lastUsedTool;
                    if (Selected)
                    {
                        Selected = false; 
                    }
                }
            }
        }

        /// <summary>
        /// Leaves text mode: disables both full-panel text boxes, clears the text mode flag and
        /// stops the update timer.
        /// </summary>
        public void ExitTextMode()
        {
            DisableFullPanelText(fullScreenTextBoxMod);
            DisableFullPanelText(fullScreenTextBoxPart);
            localTool.activeTextMode = false;
            textModeUpdateTimer.Stop();
        }

        /// <summary>
        /// Commits a hyperlink label: its position goes to ink space without the dpi scaling used
        /// for images and text, the display text becomes the alias and the URI the caption.
        /// </summary>
        private void FinishActiveHyperlink(bool calledFromToolChanged)
        {
            try
            {
                LinkLabel theCaptionObj = localTool.theActiveElement as LinkLabel;
                if (theCaptionObj != null)
                {

                    Point p = new Point(InkSpaceConversion.DIPToInkSpace((double)theCaptionObj.GetValue(InkCanvas.LeftProperty)), InkSpaceConversion.DIPToInkSpace((double)theCaptionObj.GetValue(InkCanvas.TopProperty)));
                    Link link = localTool.theHyperLink;
                    link.ptStart = new DPoint((int)p.X, (int)p.Y);
                    link.Alias = theCaptionObj.DisplayText;
                    link.Caption = theCaptionObj.URI;
                    dScroll.addObject(link, dScroll.activePage);
                    if (NewObjectEvent != null)
                    {
                        NewObjectEvent(link, dScroll.activePage);
                    }
                }
                else
                {
                    Log.WriteError("Error in FinishActiveHyperLink: theActiveElement was either null or not a LinkLabel. ActiveHyperlink: " + localTool.activeHyperLink + ", theActiveElement: " + (localTool.theActiveElement != null ? localTool.theActiveElement.ToString() : "null"));
                }
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
            finally
            {
                localTool.theActiveElement = null;
                localTool.theHyperLink = null;
                localTool.activeHyperLink = false;
                if (!calledFromToolChanged)
                {
                    localTool.currentTool = localTool.lastUsedTool;
                }
                _bSelectionChanged = false;
            }
        }

        /// <summary>
        /// Commits a placed time stamp at its canvas position, converted to ink space, and reports
        /// it.
        /// </summary>
        private void FinishActiveTimeStamp(bool calledFromToolChanged)
        {
            try
            {
                WPFTimeStamp activeTimeStamp = localTool.theActiveElement as WPFTimeStamp;
                if (activeTimeStamp != null)
                {
                    Point p = new Point(InkSpaceConversion.DIPToInkSpace((double)activeTimeStamp.GetValue(InkCanvas.LeftProperty)), InkSpaceConversion.DIPToInkSpace((double)activeTimeStamp.GetValue(InkCanvas.TopProperty)));
                    TimeStamp time = localTool.theTimeStamp;
                    time.ptStart = new DPoint((int)p.X, (int)p.Y);
                    dScroll.addObject(time, dScroll.activePage);
                    if (NewObjectEvent != null)
                    {
                        NewObjectEvent(time, dScroll.activePage);
                    }
                }
                else
                {
                    Log.WriteError("Error in FinishActiveTimeStamp: theActiveElement was either null or not a WPFTimeStamp. ActiveTimestamp: " + localTool.activeTimeStamp + ", theActiveElement: " + (localTool.theActiveElement != null ? localTool.theActiveElement.ToString() : "null"));
                }
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
            finally
            {
                localTool.theActiveElement = null;
                localTool.theTimeStamp = null;
                localTool.activeTimeStamp = false;
                if (!calledFromToolChanged)
                {
                    localTool.currentTool = localTool.lastUsedTool;
                }
                _bSelectionChanged = false;
            }
        }

        /// <summary>
        /// Commits an embedded poll; its position stays in canvas units and its width is the
        /// control's rendered width, truncated to an int.
        /// </summary>
        private void FinishActiveEmbeddedPoll(bool calledFromToolChanged)
        {
            try
            {
                EmbeddedPoll activeEmbeddedPoll = localTool.theActiveElement as EmbeddedPoll;
                if (activeEmbeddedPoll != null)
                {
                    Point p = new Point((double)activeEmbeddedPoll.GetValue(InkCanvas.LeftProperty), (double)activeEmbeddedPoll.GetValue(InkCanvas.TopProperty));
                    int w = (int)activeEmbeddedPoll.ActualWidth;
                    NordeDorEmbeddedPoll poll = localTool.theEmbeddedPoll;
                    poll.ptStart = new DPoint((int)p.X, (int)p.Y);
                    poll.Width = w;
                    poll.TextFontSize = activeEmbeddedPoll.TextFontSize;
                    poll.Poll = activeEmbeddedPoll.Poll;
                    // The color is stored by name after converting the WPF media color.
                    poll.kColor = WPFUtilities.ColorConversion.ConvertFromMediaColor(activeEmbeddedPoll.Color).Name;
                    // The change flags are reset after the values are copied, so the control
                    // reports nothing pending once stored.
                    activeEmbeddedPoll.PollChanged = false;
                    activeEmbeddedPoll.TextFontSizeChanged = false;
                    activeEmbeddedPoll.ColorChanged = false;
                    dScroll.addObject(poll, dScroll.activePage);
                    if (NewObjectEvent != null)
                    {
                        NewObjectEvent(poll, dScroll.activePage);
                    }
                }
                else
                {
                    Log.WriteError("Error in FinishActiveEmbeddedPoll: theActiveElement was either null or not an EmbeddedPoll. ActiveEmbeddedPoll: " + localTool.activeEmbeddedPoll + ", theActiveElement: " + (localTool.theActiveElement != null ? localTool.theActiveElement.ToString() : "null"));
                }
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
            finally
            {
                localTool.theActiveElement = null;
                localTool.theEmbeddedPoll = null;
                localTool.activeEmbeddedPoll = false;
                if (!calledFromToolChanged)
                {
                    localTool.currentTool = localTool.lastUsedTool;
                }
                _bSelectionChanged = false;
            }
        }

        /// <summary>
        /// Opens an empty plain text box at the last pointer position.
        /// </summary>
        public NordeDorRichTextBox insertRichTextBox()
        {
            return insertRichTextBox("", ContentType.Text);
        }


        /// <summary>
        /// Creates a text box at _ptEnd, optionally filled with inData in the given format, selects
        /// it and makes it the pending text box. Returns null when refused or on error.
        /// </summary>
        private NordeDorRichTextBox insertRichTextBox(string inData, ContentType textType)
        {
            // This check refuses new boxes from 100 upward, as the batch insert does.
            if (numberOfTextBoxes >= 100)
            {
                System.Windows.MessageBox.Show(Properties.Resources.TextBoxLimit, Properties.Resources.NordeDor, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Hand);
                return null;
            }
            else
            {
                // An inactive box refuses the insert without a message.
                if (!Active)
                {
                    return null;
                }
                try
                {
                    // Content over 200000 characters is refused with a message before any box is
                    // made.
                    if (inData.Length > 200000)
                    {
                        System.Windows.MessageBox.Show(Properties.Resources.ContentPastingTooLargeTB, Properties.Resources.NordeDor, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Asterisk);
                        return null;
                    }
                    // A full-panel text box that is taking input is disabled first, so the new box
                    // receives the input.
                    if (fullScreenTextBoxPart.IsHitTestVisible || fullScreenTextBoxMod.IsHitTestVisible)
                    {
                        DisableFullPanelText(fullScreenTextBoxMod);
                        DisableFullPanelText(fullScreenTextBoxPart);
                    }
                    Point p = _ptEnd;
                    // Keeps the box inside the top-left edge: an X of 15 gives 15 - 10 = 5, under
                    // 10, so X becomes 20; a Y of 10 gives -10, under 0, so Y becomes 30.
                    if (p.X - 10 < 10)
                    {
                        p.X = 20;
                    }
                    if (p.Y - 20 < 0)
                    {
                        p.Y = 30;
                    }
                    Point inkLocation = new Point(InkSpaceConversion.DIPToInkSpace(p.X), InkSpaceConversion.DIPToInkSpace(p.Y));
                    // New boxes start at 200 by 100 canvas units, converted to ink space.
                    Size inkSize = new Size(InkSpaceConversion.DIPToInkSpace(200), InkSpaceConversion.DIPToInkSpace(100));
                    inkLocation.X *= (dpi.X / 96.0);
                    inkLocation.Y *= (dpi.X / 96.0);
                    // The last argument is true only when the drawing color's name is Purple.
                    localTool.theRichText = new RichText(Guid.NewGuid(), (int)this.m_UserType, 96, new DPoint((int)inkLocation.X, (int)inkLocation.Y), DEFAULT_WIDTH, DEFAULT_HEIGHT, (int)inkSize.Width, (int)inkSize.Height, "", localTool.drawingColor.Name == "Purple");

                    NordeDorRichTextBox newText = DrawTextBox(ref localTool.theRichText);

                    // Shrinks the box so it ends 15 short of the 1024 by 768 page edge. For example, X
                    // 900 with width 200 gives a width of 1024 - 15 - 890 = 119.
                    if (p.X - 10 + newText.Width > 1009) //cannot be in full panel mode
                    {
                        newText.Width = newText.Width - ((p.X - 10) + newText.Width - 1024 + 15);
                    }
                    // Same trim on the bottom edge: Y 700 with height 100 gives 680 + 100 = 780,
                    // over 753, so the height becomes 100 - 27 = 73.
                    if (p.Y - 20 + newText.Height > 753) //cannot be in full panel mode
                    {
                        newText.Height = newText.Height - ((p.Y - 20) + newText.Height - 768 + 15);
                    }
                    if (inData != "")
                    {
                        // RTF replaces the whole content, Xaml goes into the selection,
                        // XamlPackage ignores inData and calls PasteRichText, and anything else is
                        // set as plain text.
                        if (textType == ContentType.RTF)
                        {
                            newText.RTF = inData;
                        }
                        else if (textType == ContentType.Xaml)
                        {
                            newText.SelectionXAML = inData;
                        }
                        else if (textType == ContentType.XamlPackage)
                        {
                            newText.PasteRichText();
                        }
                        else
                        {
                            newText.Text = inData;
                        }
                    }
                    // Resized is cleared after the content is set, so filling the box does not
                    // count as a user resize.
                    newText.Resized = false;

                    if (localTool.drawingColor.IsNamedColor)
                    {
                        // The drawing color is applied to the content only for an empty box, so
                        // inserted content keeps its own colors; the foreground brush below is set
                        // in both cases.
                        if (inData == "")
                        {
                            newText.setColor(localTool.drawingColor);
                        }
                        BrushConverter bC = new BrushConverter();
                        Brush b = (Brush)bC.ConvertFromString(localTool.drawingColor.Name);
                        // Freezing the brush makes it read-only, so WPF can share it without
                        // tracking changes.
                        if (b.CanFreeze)
                            b.Freeze();
                        newText.Foreground = b;
                        newText.Document.Foreground = b;
                    }

                    localTool.currentTool = toolType.SelectionTool;

                    _bOpenControls = true;

                    // The box takes focus and RichTextBox_GotFocusEvent is raised only after WPF has loaded it. Focus
                    // cannot be given before then.
                    newText.Loaded += richTB_Loaded;

                    try
                    {
                        localTool.theActiveElement = newText;
                        localTool.activeRichText = true;

                        MyCanvas.Select(new UIElement[] { newText });
                        newText.isSelected = true;
                        newText.FindSelectionFontDetails();
                    }
                    catch (Exception theException)
                    {
                        NordeDor.Common.Log.WriteException(theException);
                    }
                    finally
                    {
                        // If the box did not end up selected, it is committed at once through
                        // FinishActiveTextBox, which stores it when it has text or removes it when
                        // empty, and it stops taking input.
                        if (!MyCanvas.GetSelectedElements().Contains(newText))
                        {
                            FinishActiveTextBox(false);
                            newText.isSelected = false;
                            newText.IsHitTestVisible = false;
                        }
                    }
                    return newText;
                }
                catch (Exception theException)
                {
                    NordeDor.Common.Log.WriteException(theException);
                    // Any failure while building the box is logged and shown, and null is
                    // returned.
                    System.Windows.MessageBox.Show("Error inserting Rich Text Box");
                    return null;
                }
            }
        }

        /// <summary>
        /// Runs once WPF has loaded the new text box: gives it keyboard focus, then raises
        /// RichTextBox_GotFocusEvent if anyone listens.
        /// </summary>
        private void richTB_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                (sender as NordeDorRichTextBox).Focus();
                if (RichTextBox_GotFocusEvent != null)
                {
                    RichTextBox_GotFocusEvent();
                }
            }
            catch (Exception theException)
            {
                NordeDor.Common.Log.WriteException(theException);
            }
        }
    }
}

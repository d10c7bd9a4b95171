/*
 * Converts the contents of an ink canvas into GraphicsObject records, redraws a stored Page onto
 * the canvas, and handles undo and whole-page paste for the active box. Each ink stroke carries an
 * object type, a user type and a unique ID as custom property data. Both conversion and undo use
 * these tags to pair canvas strokes with page objects. Table strokes are grouped by that ID: here
 * while converting, and in customStrokes during undo. Undo pops objects from the current page
 * through dScroll only while the page holds more objects than its UndoLimit, and PasteAtPanel sets
 * that limit to the pasted page's object count.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Ink;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Controls;
using System.Windows.Forms;
using NordeDor.Common;
using System.Security.Cryptography;
using NordeDor.ElviLio.Enums;
using NordeDor.ElviLio.Controls.Properties;
using PColor = NordeDor.ElviLio.WPFUtilities.ColorConversion;
using Color = System.Drawing.Color;
using BColor = System.Windows.Media.Color;
using NordeDor.ElviLio.WPFUtilities;
using NordeDor.ElviLio.Graphics;
using System.Collections.Generic;

using Convert = System.Convert;
namespace NordeDor.ElviLio.Controls {
    public partial class WPFInbox : BaseBox
    {
        #region Convert Ink Strokes to GraphicsObjects (2013)
        /**
         * <summary>
         * This is a helper function which takes the Stroke objects in the collection
         * that was passed in and the inserted controls of the inkbox and converts them
         * into their respective GraphicsObject classes, after which the function adds them
         * to a List of type GraphicsObject
         * </summary>
         * <param name="theStrokes"> the object that contains the strokes which need to be converted to graphicsObjects </param>
         * <param name="theChildren"> the other Ink contents of the Inkbox that are NOT strokes, eg NordeDorRichTextBox object </param>
         * <returns> a Genericlist of GraphicsObjects from the passed in parameter </returns>
         */
        List<GraphicsObject> createGraphicsObjArrayFromStrokes(StrokeCollection theStrokes, UIElement[] theChildren)
        {
            // Results build up here and are returned even when an exception stops the walk
            // part-way, so the caller may get only the objects converted before the failure.
            List<GraphicsObject> returnVal = new List<GraphicsObject>();
            try
            {
                // tableID, numOfStrokes, tempCounter and currentStrokeGroup together track one
                // table being assembled from consecutive strokes; an empty tableID means no table
                // is open.
                string tableID = string.Empty;
                int numOfStrokes = 0;
                int tempCounter = 0;
                StrokeCollection currentStrokeGroup = new StrokeCollection();

                foreach (Stroke theStroke in theStrokes)
                {
                    // The switch uses the object type stored in the stroke's property data; types
                    // other than InkStroke and Table match no case and add nothing.
                    switch (getObjectTypeFromStroke(theStroke))
                    {
                        // the case for a strokeType whcih is a pen-stroke
                        case (int)ObjectType.InkStroke:
                            // The ID and user type are read before the three custom properties are
                            // removed, so they can be put back once serialization is done.
                            Guid penID = new Guid(getUniqueIDFromStroke(theStroke));
                            int userTypePen = getUserTypeFromStroke(theStroke);

                            // With the custom properties stripped, the serialized bytes hold only
                            // the ink itself, while the stroke on the canvas gets its tags back
                            // just below.
                            theStroke.RemovePropertyData(g_OTypeID);
                            theStroke.RemovePropertyData(g_UTypeID);
                            theStroke.RemovePropertyData(g_UniqueID);
                            byte[] strokeBytes = SerializeStroke(theStroke);
                            // If serialization fails, the error is logged and the switch is left
                            // before the tags are re-added, so no Pen is produced for this stroke.
                            if (strokeBytes == null)
                            {
                                Log.WriteException(new Exception("There was an error while serializing the ink stroke"));
                                break;
                            }
                            theStroke.AddPropertyData(g_OTypeID, (int)ObjectType.InkStroke);
                            theStroke.AddPropertyData(g_UTypeID, userTypePen);
                            theStroke.AddPropertyData(g_UniqueID, penID.ToString());
							// The final flag is true only when the stroke colour equals purple
							// converted to a media colour.
							returnVal.Add(new NordeDor.ElviLio.Graphics.Pen(new Guid(getUniqueIDFromStroke(theStroke)), getUserTypeFromStroke(theStroke), DEFAULT_WIDTH, DEFAULT_HEIGHT, strokeBytes, (theStroke.DrawingAttributes.Color.Equals(ColorConversion.ConvertFromDrawingColor(Color.Purple))), 96f));
                            break;

                        // the case for a strokeType which is a table
                        case (int)ObjectType.Table:
                            if (tableID == string.Empty)//if the tableID string is empty then that indicates that this is the first in a possible sequence of strokes which make up a table
                            {
                                // The first stroke of a table opens a new group and records the
                                // table's ID so that later strokes can be matched to it.
                                currentStrokeGroup.Add(theStroke);
                                tempCounter = 1;
                                tableID = getUniqueIDFromStroke(theStroke);
                                Guid id = new Guid(tableID);
                                Page tempPage = dScroll.Book.GetPages(dScroll.activePage);
                                foreach (GraphicsObject gObj in tempPage.iList)//search the page object to find the corresponding graphicsobject, which in this case is a table, to get information such as the number of rows and columns
                                {
                                    if (gObj.UniqueID.Equals(id))
                                    {
                                        // Example: a table with 3 rows and 2 columns expects 3 + 2
                                        // - 1 = 4 strokes; with 1 row and 1 column it expects 1,
                                        // so the table is finished on this first stroke.
                                        numOfStrokes = ((Table)gObj).NumRows + ((Table)gObj).NumCols - 1;//this is supposed to calcualte how many segments there should be in the table under normal conditions, but a table with zero size rows/columns might alter this
                                        // This break only leaves the page search and keeps the
                                        // group open; later strokes with the same ID continue it
                                        // in the branch below.
                                        if (numOfStrokes != tempCounter)//more strokes belong to this table, wait for them
                                            break;
                                        // The group's bounds include the pen thickness, so half a
                                        // thickness is trimmed from each side: with a thickness of
                                        // 4 DIP and bounds at X 10 with width 100, the rectangle
                                        // becomes X 12 with width 96.
                                        double thickness = InkSpaceConversion.InkSpaceToDIP(gObj.theThickness);

                                        Rect r = currentStrokeGroup.GetBounds();
                                        r.X += thickness / 2;
                                        r.Y += thickness / 2;
                                        r.Width -= thickness;
                                        r.Height -= thickness;

                                        // The corners are converted from DIP to ink-space units
                                        // and later truncated to int for DPoint.
                                        Point topLeft = new Point(
                                            InkSpaceConversion.DIPToInkSpace(r.X),
                                            InkSpaceConversion.DIPToInkSpace(r.Y));

                                        Point bottomRight = new Point(
                                            InkSpaceConversion.DIPToInkSpace(r.Right),
                                            InkSpaceConversion.DIPToInkSpace(r.Bottom));

                                        // A new Table takes the stored object's ID, user type,
                                        // colour, thickness, rows and columns, but its position
                                        // comes from the strokes now on the canvas.
                                        Table tempObj = new Table(gObj.UniqueID, gObj.theUserType, new DPoint((int)topLeft.X, (int)topLeft.Y), DEFAULT_WIDTH, DEFAULT_HEIGHT, gObj.TheColor, gObj.theThickness, ((Table)gObj).NumRows, ((Table)gObj).NumCols, (gObj.TheColor.Equals(Color.Purple)), 96f);
                                        tempObj.ptEnd = new DPoint((int)bottomRight.X, (int)bottomRight.Y);

                                        returnVal.Add(tempObj);
                                        // Resetting tableID and the group lets a later table
                                        // stroke start a new table.
                                        tableID = string.Empty;
                                        currentStrokeGroup = new StrokeCollection();
                                        break;
                                    }
                                }
                            }
                            else if (tableID == getUniqueIDFromStroke(theStroke))//this is not the first stroke in the table segment, since tableID contains a VALID ID
                            {
                                // While a table is open, table strokes with a different ID match
                                // neither branch and are skipped.
                                currentStrokeGroup.Add(theStroke);
                                ++tempCounter;
                                // Once the count reaches the expected number, the group is closed
                                // and converted the same way as the single-stroke case above.
                                if (numOfStrokes == tempCounter)//if we have a numOfStrokes calculated, we can stop now that we know the table has ended
                                {
                                    Guid id = new Guid(tableID);
                                    Page tempPage = dScroll.Book.GetPages(dScroll.activePage);
                                    foreach (GraphicsObject gObj in tempPage.iList)
                                    {
                                        if (gObj.UniqueID.Equals(id))
                                        {
                                            double thickness = InkSpaceConversion.InkSpaceToDIP(gObj.theThickness);

                                            Rect r = currentStrokeGroup.GetBounds();
                                            r.X += thickness / 2;
                                            r.Y += thickness / 2;
                                            r.Width -= thickness;
                                            r.Height -= thickness;

                                            Point topLeft = new Point(
                                                InkSpaceConversion.DIPToInkSpace(r.X),
                                                InkSpaceConversion.DIPToInkSpace(r.Y));

                                            Point bottomRight = new Point(
                                                InkSpaceConversion.DIPToInkSpace(r.Right),
                                                InkSpaceConversion.DIPToInkSpace(r.Bottom));

                                            Table tempObj = new Table(gObj.UniqueID, gObj.theUserType, new DPoint((int)topLeft.X, (int)topLeft.Y), DEFAULT_WIDTH, DEFAULT_HEIGHT, gObj.TheColor, gObj.theThickness, ((Table)gObj).NumRows, ((Table)gObj).NumCols, (gObj.TheColor.Equals(Color.Purple)), 96f);
                                            tempObj.ptEnd = new DPoint((int)bottomRight.X, (int)bottomRight.Y);

                                            returnVal.Add(tempObj);
                                            break;
                                        }
                                    }
                                    // The group is closed here even when no object with this ID is
                                    // found on the active page, in which case nothing is added for
                                    // the table.
                                    tableID = string.Empty;
                                    currentStrokeGroup = new StrokeCollection();
                                }
                            }
                            break;
                    }
                }

                //Now add the widgets
                foreach (UIElement ctrl in theChildren)
                {
                    // GetType() is compared exactly, so subclasses of these control types match no
                    // branch; the two full-screen text boxes are left out.
                    if (ctrl.GetType() == typeof(NordeDorRichTextBox) && (ctrl != fullScreenTextBoxMod && ctrl != fullScreenTextBoxPart))
                    {
                        NordeDorRichTextBox textBox = (NordeDorRichTextBox)ctrl;
						// The position comes from the InkCanvas Left and Top attached properties
						// in DIP and is converted to ink space, and so is the size.
						Point topLeft = new Point(InkSpaceConversion.DIPToInkSpace((double)textBox.GetValue(InkCanvas.LeftProperty)), InkSpaceConversion.DIPToInkSpace((double)textBox.GetValue(InkCanvas.TopProperty)));
						Size size = new Size(InkSpaceConversion.DIPToInkSpace(textBox.Width), InkSpaceConversion.DIPToInkSpace(textBox.Height));

						NordeDor.ElviLio.Graphics.RichText temp = new NordeDor.ElviLio.Graphics.RichText(textBox.UniqueID, (int)textBox.UserType, 96f, new DPoint((int)topLeft.X, (int)topLeft.Y), DEFAULT_WIDTH, DEFAULT_HEIGHT, (int)size.Width, (int)size.Height, textBox.RTF, textBox.Xaml, textBox.getContentsColor() == ContentsColor.Purple);
						returnVal.Add(temp);
                    }
                    else if (ctrl.GetType() == typeof(LinkLabel)) {
                        LinkLabel lbl = (LinkLabel)ctrl;
                        Point topLeft = new Point(InkSpaceConversion.DIPToInkSpace((double)lbl.GetValue(InkCanvas.LeftProperty)), InkSpaceConversion.DIPToInkSpace((double)lbl.GetValue(InkCanvas.TopProperty)));
                        String sText = lbl.DisplayText;
                        // sanitizeString edits the string in place; when it returns true the user
                        // is shown the illegal-character message, and the sanitized text is what
                        // gets stored.
                        if (NoteBook.sanitizeString(ref sText)) {
                            System.Windows.Forms.MessageBox.Show(Properties.Resources.IllegalCharRemoved, Properties.Resources.NordeDor, System.Windows.Forms.MessageBoxButtons.OK);
                        }
                        String sLocation = lbl.URI;
                        if (NoteBook.sanitizeString(ref sLocation)) {
                            System.Windows.Forms.MessageBox.Show(Properties.Resources.IllegalCharRemoved, Properties.Resources.NordeDor, System.Windows.Forms.MessageBoxButtons.OK);
                        }
                        // Multiplying by 3/4 turns WPF's 1/96-inch units into 1/72-inch points;
                        // Convert.ToInt32 rounds to the nearest integer with ties to even, so 16
                        // becomes 12 and 15 becomes 11 (from 11.25).
                        Link temp = new Link(lbl.UniqueID, (int)lbl.UserType, DEFAULT_WIDTH, DEFAULT_HEIGHT,
                                        Convert.ToInt32((lbl.FontSize*3/4)), //font
                                        new DPoint((int)topLeft.X, (int)topLeft.Y), //topleft
                                        sLocation, sText, //URI, DisplayText
                                        PColor.ConvertFromMediaColor(lbl.TextColor), true, (lbl.TextColor.Equals(Colors.Purple)), 96f);
                        returnVal.Add(temp);
                        temp = null;
                    }
                    else if (ctrl.GetType() == typeof(NordeDorImage)) {
                        NordeDorImage wImage = (NordeDorImage)ctrl;
						NordeDor.ElviLio.Graphics.Image temp = null;
						Point topLeft = new Point(InkSpaceConversion.DIPToInkSpace((double)wImage.GetValue(InkCanvas.LeftProperty)), InkSpaceConversion.DIPToInkSpace((double)wImage.GetValue(InkCanvas.TopProperty)));
						Size imageSize = new Size(InkSpaceConversion.DIPToInkSpace(wImage.Width), InkSpaceConversion.DIPToInkSpace(wImage.Height));
                        DialogResult result;
						// The image is built again each time the user picks Retry after a
						// communication error; every other outcome ends the loop after one pass.
						do {
							result = DialogResult.OK;
							temp = new NordeDor.ElviLio.Graphics.Image(wImage.UniqueID, (int)wImage.UserType, DEFAULT_WIDTH, DEFAULT_HEIGHT, new DPoint((int)topLeft.X, (int)topLeft.Y), wImage.imgPath, (int)imageSize.Width, (int)imageSize.Height, ((float)(int)dpi.X));
							// There are three failure paths: communication errors offer Retry or
							// Cancel, ERR_NO_NODE shows nothing, and any other nonzero code shows
							// an OK-only message.
							if (Errors.IsCommunicationError(temp.RetCode))
							{
								result = System.Windows.Forms.MessageBox.Show(Errors.getMessage(temp.RetCode), Properties.Resources.NordeDor, MessageBoxButtons.RetryCancel);
							}
							else if (temp.RetCode == Errors.ERR_NO_NODE)
							{
								// For this return code, no message is shown; the LostNodeEvent callback is
								// invoked when one is set.
								if (LostNodeEvent != null)
								{
									LostNodeEvent();
								}
							}
							else if (temp.RetCode != 0)
							{
								System.Windows.MessageBox.Show(Errors.getMessage(temp.RetCode), Properties.Resources.NordeDor, System.Windows.MessageBoxButton.OK);
							}
						} while (result == DialogResult.Retry);
						// Only a successful build is added; a failed or cancelled image is left
						// out, and the remaining children are still converted.
						if (result != DialogResult.Cancel && temp != null && temp.RetCode == 0)
						{
							var slideText = temp.slideText;
							// Illegal characters removed from slide text are only logged, whereas
							// link text removals are shown to the user.
							if (slideText != null && NoteBook.sanitizeString(ref slideText))
							{
								Log.WriteError("Illegal characters were removed from an image on this page");
							}
							temp.slideText = slideText;
							returnVal.Add(temp);
						}
                    }
                    else if (ctrl.GetType() == typeof(NordeDorAnswerBox)) {
                        NordeDorAnswerBox answerBox = (NordeDorAnswerBox)ctrl;
                        Point[] points = new Point[2];
                        // The answer box corners stay in DIP with no ink-space conversion, unlike
                        // the other controls, and no user type is passed to AnswerBox.
                        points[0] = new Point((double)answerBox.GetValue(InkCanvas.LeftProperty), (double)answerBox.GetValue(InkCanvas.TopProperty));
                        points[1] = new Point(points[0].X + answerBox.Width, points[0].Y + answerBox.Height);
                        // The fill is cast to SolidColorBrush, so a brush of another type throws
                        // and the outer catch ends the whole conversion.
                        AnswerBox temp = new AnswerBox(answerBox.UniqueID, DEFAULT_WIDTH, DEFAULT_HEIGHT, new DPoint((int)points[0].X, (int)points[0].Y), PColor.ConvertFromMediaColor(((SolidColorBrush)(answerBox.Fill)).Color), 96f);
                        temp.ptEnd = new DPoint((int)points[1].X, (int)points[1].Y);
                        returnVal.Add(temp);
                    }
                    else if (ctrl.GetType() == typeof(EmbeddedPoll))
                    {
                        EmbeddedPoll ep = (EmbeddedPoll)ctrl;
                        Point[] points = new Point[2];
                        // As with the answer box, the poll's corners are kept in DIP and truncated
                        // to int.
                        points[0] = new Point((double)ep.GetValue(InkCanvas.LeftProperty), (double)ep.GetValue(InkCanvas.TopProperty));
                        points[1] = new Point(points[0].X + ep.Width, points[0].Y + ep.Height);
                        Color color = PColor.ConvertFromMediaColor(ep.Color);
                        // This constructor takes dpi.X where the other objects get 96f; the width
                        // is then set from the control's own width.
                        NordeDorEmbeddedPoll temp = new NordeDorEmbeddedPoll(ep.Poll, ep.UniqueID, (int)ep.UserType, new DPoint((int)points[0].X, (int)points[0].Y), DEFAULT_WIDTH, DEFAULT_HEIGHT, color, ep.TextFontSize, ((float)dpi.X), color == Color.Purple);
                        temp.Width = (int)ep.Width;
                        returnVal.Add(temp);
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception is only logged; the list built so far is still returned.
                Log.WriteException(ex);
            }
            return returnVal;
        }
        #endregion

        /// <summary>
        /// Clears the canvas and draws each page item whose user type is shown. It then draws the
        /// page number, text-mode contents, animations, timestamp and owner label, in that order.
        /// </summary>
        public void DrawPage(Page page, int pNum, bool isSessionScroll)
        {
            // The background ID is stored before cls() clears the canvas.
            backgroundID = page.Background;
            cls();

            System.Collections.Generic.List<GraphicsObject> items = page.GetItems();
            for (int i = 0; i < items.Count; i++)
            {
                GraphicsObject obj = items[i];
                // When a removable EditObj is found, the index steps back one, so the loop reads
                // the same position again on its next pass.
                if (obj.MyType == NordeDorType.EditObj && ((EditObj)(obj)).isRemovable)
                    i--;
                // The DispMod, DispPart and DispBack flags filter what is drawn; an item whose
                // user type matches none of the three is skipped.
                if ((obj.theUserType == (int)ObjectUserType.Moderator && DispMod) ||
                (obj.theUserType == (int)ObjectUserType.Participant && DispPart) ||
                (obj.theUserType == (int)ObjectUserType.Background && DispBack))
                    DrawObject(obj, true);
            }
            PageNo = pNum;
            drawPageNumber(PageNo);
            SetTextModeContents(page);

            UpdateAnimations();
            UpdateAnimationList();

            // The timestamp and owner label come from dScroll's active page, not from the page
            // argument.
            DrawTimeStampOnCanvas(dScroll.Book.GetPages(dScroll.activePage).SubmitDate);
            Page pg = dScroll.Book.GetPages(dScroll.activePage);
            string username = string.Empty;
            // There are four cases, from whether names or IDs are used and whether the page is
            // group owned; a group page shows the owner, then ": ", then the list from
            // ReorderNameList.
            if (BaseBox.b_UseName && pg.GroupOwned)
            {
                username = pg.OwnerName
                        + ": "
                        + ReorderNameList(pg.OwnerNameList, b_UseName);
                drawUsername(username);
            }
            else if (!BaseBox.b_UseName && pg.GroupOwned)
            {
                username = pg.Owner
                        + ": "
                        + ReorderNameList(pg.OwnerList, b_UseName);
                drawUsername(username);
            }
            else if (BaseBox.b_UseName && !pg.GroupOwned)
            {
                drawUsername(pg.OwnerName);
            }
            else
            {
                drawUsername(pg.Owner);
            }

            // This runs only after every object, the label and the animations have been drawn.
            MarkBypassablesAsCovered();
        }

        #region UserInputMethods
        //this function will set the Selected property to false, which effectively deselects
        //anything on the inkbox which may have been selected previously
        public void clearSelection()
        {
            if (Selected)
                Selected = false;
        }

        /// <summary>
        /// This function takes care of deleting the panel.
        /// If the InkBox is Active it commits it and then calls
        /// the function deleteCurrentPanel to delete the 
        /// current panel
        /// </summary>
        public void DeletePanel()
        {
            // An inactive box ignores the call; Commit runs before deleteCurrentPanel.
            if (!Active)
                return;
            Commit();
            dScroll.deleteCurrentPanel();
        }
        #endregion

        #region Undo and Paste Methods

        public void Undo()
        {
			try
			{
				// Undo checks, in order: text mode, an active inserted object, the current
				// selection, and only then the page's object list.
				if (!Active)
					return; // ignore undo if this is not the active inkbox.
				// In text mode the active rich text box undoes by itself, before undoing is set or
				// the page is marked dirty.
				if (localTool.currentTool == toolType.TextModeTool)
				{
					activeRichTextBox.Undo();
					return;
				}
				// undoing stays true until the finally block, which resets it on every return path
				// and after an exception.
				undoing = true;
				// The page is marked dirty before it is known whether anything will actually be
				// undone.
				dScroll.Book.GetPages(ActivePage).IsDirty = true;
				if (ActiveInsertObject)
				{
					// While an inserted object is active, a single selected rich text box is given
					// its own undo first.
					if (MyCanvas.GetSelectedElements().Count == 1 && MyCanvas.GetSelectedElements()[0] is NordeDorRichTextBox)
					{
						NordeDorRichTextBox temp = MyCanvas.GetSelectedElements()[0] as NordeDorRichTextBox;
						if (temp.CanUndo)
						{
							temp.Undo();
							return;
						}
						else if (temp.Text != "\r\n")
						{
							temp.ClearText();
							temp.UndoLimit = 0;
							temp.UndoLimit = -1;
							return;
						}
					}
					// Any other active insertion is cancelled instead of undone.
					Cancel();
					return;
				}
				int selectedStrokeCount = MyCanvas.GetSelectedStrokes().Count;
				int elementCount = MyCanvas.GetSelectedElements().Count;
				// A lone, unanimated rich text box with no strokes selected uses its own undo; any
				// other non-empty selection is cancelled rather than undone.
				if (selectedStrokeCount == 0 && elementCount == 1 && MyCanvas.GetSelectedElements()[0] is NordeDorRichTextBox
					&& !((NordeDorRichTextBox)MyCanvas.GetSelectedElements()[0]).HasAnimation)
				{
					NordeDorRichTextBox temp = MyCanvas.GetSelectedElements()[0] as NordeDorRichTextBox;
					if (temp.CanUndo)
					{
						temp.Undo();
						return;
					}
					else
					{
						Cancel();
						return;
					}
				}
				else if (selectedStrokeCount > 0 || elementCount > 0)
				{
					Cancel();
					return;
				}

				// Example: with an UndoLimit of 5, a page with 7 objects has one popped, and a
				// page with 5 has none popped.
				if (dScroll.CurrentPage.UndoLimit < dScroll.CurrentPage.iList.Count)
				{
					// popout the last added object
					GraphicsObject obj = dScroll.undoLastObj();
					if (obj != null)
					{
						if (obj.MyType == NordeDorType.Erase)
						{ //for erase objects find the stroke with the corresponding uniqueID
							// Only the first stroke with the erase object's ID is removed, and the
							// loop stops right after.
							foreach (Stroke currStroke in MyCanvas.Strokes)
							{
								if (DoesPropertyExist(currStroke, g_UniqueID) && getUniqueIDFromStroke(currStroke) == obj.UID)
								{
									removeStrokeFromList(currStroke);
									break;
								}
							}
						}
						else if (obj.MyType == NordeDorType.Table)
						{ //remove all the strokes that make up the table
							string objectID = obj.UID;
							// The scan over canvas strokes only checks that some stroke of the
							// table is present; the whole group is then found in customStrokes by
							// the ID of its first stroke and removed along with its key.
							foreach (Stroke s in MyCanvas.Strokes)
							{
								if (DoesPropertyExist(s, g_UniqueID) && getUniqueIDFromStroke(s) == objectID)
								{
									StrokeCollection strokesRemaining = new StrokeCollection();
									// If no group matches, strokesRemaining stays empty and no
									// strokes are removed.
									foreach (StrokeCollection strokes in customStrokes.Values)
									{
										if (strokes.Count > 0 && getUniqueIDFromStroke(strokes[0]) == objectID)
											strokesRemaining = strokes;
									}
									customStrokes.Remove(objectID);
									removeStrokesFromList(strokesRemaining);
									break;
								}
							}
						}
						else if (IsInsertedObject(obj))
						{
							// An undone inserted object is selected rather than removed, and the
							// tool is pointed at the matching graphics object.
							localTool.currentTool = toolType.SelectionTool;

							UIElement[] el = new UIElement[1];
							// Children are scanned from last to first, and only controls of this
							// box's user type are matched.
							for (int i = MyCanvas.Children.Count - 1; i >= 0; i--)
							{
								UIElement t = MyCanvas.Children[i];
								INordeDorControl dt = t as INordeDorControl;
								if (dt != null && (dt.UserType == m_UserType))
								{
									if (dt.UniqueID.ToString() == obj.UID)
									{
										el[0] = t;
										_bOpenControls = true;
										break;
									}
								}
							}
							if (el[0] != null)
							{
								localTool.theActiveElement = el[0];
							}

							// At most one active flag is set, chosen by the object's type.
							if (obj is NordeDor.ElviLio.Graphics.Image)
							{
								localTool.activeGraphic = true;
								localTool.theImage = obj as NordeDor.ElviLio.Graphics.Image;
							}
							else if (obj is NordeDor.ElviLio.Graphics.RichText)
							{
								localTool.activeRichText = true;
								localTool.theRichText = obj as NordeDor.ElviLio.Graphics.RichText;
							}
							else if (obj is Link)
							{
								localTool.activeHyperLink = true;
								localTool.theHyperLink = obj as Link;
							}
							else if (obj is NordeDorEmbeddedPoll)
							{
								localTool.activeEmbeddedPoll = true;
								localTool.theEmbeddedPoll = obj as NordeDorEmbeddedPoll;
							}

							if (el[0] != null)
							{
								MyCanvas.Select(el);
							}
							// An undone inserted object also loses its animation. PreviewAnimationEnabledChangedEvent(false)
							// reports that the page has no animations left.
							if (el[0] is IAnimatable && ((IAnimatable)el[0]).HasAnimation)
							{
								UnAnimateElement(el[0] as IAnimatable);
								if (dScroll.CurrentPage.AnimationList.Count == 0 && PreviewAnimationEnabledChangedEvent != null)
									PreviewAnimationEnabledChangedEvent(false);
								UpdateAnimationList();
							}
							// _bSelectionChanged is cleared after the selection made above.
							_bSelectionChanged = false;
						}
						else if (obj.MyType == NordeDorType.EditObj)
						{

							// An EditObj lists the objects it touched; the matching strokes and
							// controls are gathered and selected again.
							EditObj tobj = (EditObj)obj;
							
							// If this is an undo caused by switching between teacherview and dissconnected review. 
							// We need to restore the previous animation list.
							if (tobj.SavedAnimationListForUndo != null)
								RestoreAnimationList(tobj.SavedAnimationListForUndo);

							// The selection tool is set and the view refreshed before the matching
							// strokes and controls are looked up.
							localTool.currentTool = toolType.SelectionTool;
							dScroll.refresh();
							StrokeCollection strokes = new StrokeCollection();
							List<UIElement> elements = new List<UIElement>();
							foreach (EditDet t in tobj.EditList)
							{
								// Strokes are scanned from the end, and the first one matching
								// both the entry's ID and this box's user type is taken.
								for (int i = MyCanvas.Strokes.Count - 1; i >= 0; i--)
								{
									Stroke s = MyCanvas.Strokes[i];
									if (DoesPropertyExist(s, g_UniqueID) &&
										getUniqueIDFromStroke(s) == t.ObjectID_String.ToString() &&
										DoesPropertyExist(s, g_UTypeID) &&
										getUserTypeFromStroke(s) == (int)m_UserType)
									{
										// For a table stroke, the whole group stored in
										// customStrokes is added instead of the single segment.
										if (DoesPropertyExist(s, g_OTypeID) &&
											getObjectTypeFromStroke(s) == (int)ObjectType.Table &&
											DoesPropertyExist(s, g_UTypeID) &&
											getUserTypeFromStroke(s) == (int)m_UserType)
										{
											strokes.Add(customStrokes[getUniqueIDFromStroke(s)]);
											break;
										}
										else
										{
											strokes.Add(s);
											break;
										}
									}
								}
								int matches = 0;
								for (int i = 0; i < MyCanvas.Children.Count; i++)
								{
									INordeDorControl d_temp = MyCanvas.Children[i] as INordeDorControl;
									if (d_temp != null && d_temp.UniqueID == t.ObjectID)
									{
										elements.Add(d_temp as UIElement);
										matches++;
										b_DontSelect = false;
										// Animations are removed element by element only when
										// there is no saved list; with a saved list,
										// RestoreAnimationList above has already rebuilt the
										// animations.
										if (tobj.SavedAnimationListForUndo == null
												&& d_temp is IAnimatable
												&& ((IAnimatable)d_temp).HasAnimation)
										{
											UnAnimateElement(d_temp as IAnimatable);

											if ((dScroll.CurrentPage.AnimationList.Count == 0) && (PreviewAnimationEnabledChangedEvent != null))
												PreviewAnimationEnabledChangedEvent(false);
											UpdateAnimationList();
										}
									}
								}
							}
							// The Select overload depends on which of strokes and elements is
							// non-empty, and with neither nothing is selected; b_DontSelect is
							// true only during the Select call.
							if (elements.Count > 0)
							{
								if (strokes.Count > 0)
								{
									b_DontSelect = true;
									MyCanvas.Select(strokes, elements);
									b_DontSelect = false;
									_bSelectionChanged = false;
								}
								else
								{
									b_DontSelect = true;
									MyCanvas.Select(elements);
									b_DontSelect = false;
									_bSelectionChanged = false;
								}
							}
							else
							{
								if (strokes.Count > 0)
								{
									b_DontSelect = true;
									MyCanvas.Select(strokes);
									b_DontSelect = false;
									_bSelectionChanged = false;
								}
							}
							// activePasteorDrop is set whether or not anything was selected.
							localTool.activePasteorDrop = true;

						}
						else if (obj is UndoAnimation)
						{
							// An UndoAnimation only brings back the animation list it holds.
							RestoreAnimationList((obj as UndoAnimation).AnimationList);

						}
						else
						{
							// Every other popped type only refreshes the view; ClrObj and DelObj
							// also restore any animation list attached to them.
							dScroll.refresh();
							//Restore animationList that came attached to timestamp.
							if (obj is ClrObj && (obj as ClrObj).SavedAnimationListForUndo != null)
								RestoreAnimationList((obj as ClrObj).SavedAnimationListForUndo);

							if (obj is DelObj && (obj as DelObj).SavedAnimationListForUndo != null)
								RestoreAnimationList((obj as DelObj).SavedAnimationListForUndo);
						}
					}
				}
			}
			catch (Exception ex)
			{
				// Any failure is logged and reported to the user; the page may already have been
				// marked dirty.
				Log.WriteException(ex);
				System.Windows.MessageBox.Show(Properties.Resources.ErrTryingToUndo, Properties.Resources.NordeDor, MessageBoxButton.OK);
			}
			finally
			{
				undoing = false;
			}
        }

        /// <summary>
        /// Removes the animation from every animated child, clears the current page's list, then
        /// adds each animation from list in order. A null list leaves the page with none, and
        /// PreviewAnimationEnabledChangedEvent(false) is raised whenever the list ends up empty.
        /// </summary>
        private void RestoreAnimationList(List<Animation> list)
        {
            //first, unanimate all animated elements
            foreach (var animElems in MyCanvas.Children.OfType<IAnimatable>())
            {
                UnAnimateElement(animElems);
            }
            //Clear current AnimationList
            dScroll.CurrentPage.AnimationList.Clear();

            //Now reanimate with the older list
            if (list != null)
            {
                foreach (var anAnim in list)
                {
                    AddAnimation(anAnim);
                }
            }

            if (dScroll.CurrentPage.AnimationList.Count == 0 && PreviewAnimationEnabledChangedEvent != null)
                PreviewAnimationEnabledChangedEvent(false);
            UpdateAnimationList();
        }

        /// <summary>
        /// Pasting is ignored on an inactive box.
        /// </summary>
        public void PasteAtPanel(int pageNum)
        {
            if (!Active)
                return;
            // Only clipboard data in the "NordeDorPage" format is pasted; anything else is ignored
            // without a prompt.
            if (System.Windows.Clipboard.GetDataObject().GetDataPresent(("NordeDorPage"))) {
                // result starts as OK, so a suppressed warning counts as the user accepting the
                // paste.
                DialogResult result = DialogResult.OK;
                if (!frmPasteWarning.Supress) {
                    using (frmPasteWarning pasteWarning = new frmPasteWarning()) {
                        result = pasteWarning.ShowDialog();
                    }
                }
                if (result == DialogResult.OK) {
                    // Even after the user accepts, the paste is dropped when
                    // CancelPanelPasteFromExistingAudio returns true.
                    if (CancelPanelPasteFromExistingAudio())
                        return;

                    System.Windows.IDataObject eventDataStore = System.Windows.Clipboard.GetDataObject();
                    string pageString = (string)eventDataStore.GetData("NordeDorPage");

                    // The page is deserialized with XmlSerializer; with DtdProcessing.Prohibit the
                    // reader throws on a DTD, and malformed text throws out of this method because
                    // nothing here catches it.
                    XmlSerializer pageDeserializer = new XmlSerializer(typeof(Page));
                    StringReader reader = new StringReader(pageString);
                    XmlTextReader xmlReader = new XmlTextReader(reader);
                    xmlReader.DtdProcessing = DtdProcessing.Prohibit;
                    Page toPasteOn = (Page)pageDeserializer.Deserialize(xmlReader);

                    // Both full-screen text boxes are flagged as saved before PastePage runs.
                    fullScreenTextBoxMod.HasBeenSaved = true;
                    fullScreenTextBoxPart.HasBeenSaved = true;
                    dScroll.PastePage(toPasteOn, pageNum, false);
                    // Setting UndoLimit to the pasted object count stops Undo from popping any of
                    // the pasted objects.
                    dScroll.Book.GetPages(pageNum).UndoLimit = toPasteOn.iList.Count;
                    // Text-mode contents are copied only when text mode is active.
                    if (localTool.activeTextMode) {
                        fullScreenTextBoxMod.Xaml = toPasteOn.TextModeContentsModXaml;
                        fullScreenTextBoxPart.Xaml = toPasteOn.TextModeContentsPartXaml;
                    }

                    // NewObjectEvent, when set, is told which page was pasted and where.
                    if (NewObjectEvent != null)
                        NewObjectEvent(toPasteOn, pageNum);
                }//end if check for if the user did not want to be prompted again				
            }//end if for check if the clipboard data has a page in it
        }
        #endregion
    }

}

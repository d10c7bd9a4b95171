/*
 * Handles the ink canvas side of an inbox. It packages the current selection into a clipboard or
 * drag DataObject, accepts drops of ink, images, text and the inbox's own objects, and turns newly
 * collected strokes into Pen graphics objects on the active page. Drag state flows through shared
 * fields: MyCanvas_DragOver records the pointer in _ptEnd and moves the drag rectangle adorner,
 * and MyCanvas_Drop reads _ptEnd and _bIsParent to choose between moving the existing selection
 * and inserting new content. Selection moves and resizes are kept 12 units inside the canvas
 * edges. A stylus held inverted switches to the eraser until it is turned back. Full-panel rich
 * text boxes for moderator and individual are built on demand and kept in two fields that other
 * methods focus or configure.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Documents;
using System.Windows.Controls.Primitives;
using System.Windows.Ink;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Shapes;
using System.ComponentModel;
using System.Windows.Media.Imaging;
using NordeDor.ElviLio.Enums;
using NordeDor.ElviLio.Graphics;
using NordeDor.Common;
using System.Xml.Serialization;
using System.Xml.Schema;

using Convert = System.Convert;
namespace NordeDor.ElviLio.Controls
{
    public partial class WPFInbox : BaseBox
    {
        /// <summary>
        /// Builds a DataObject for the current selection, picking formats by what is selected. Any
        /// exception is logged and the object built so far is returned, so callers can get a partly
        /// filled or empty object. dragStream is only used when isDragDrop is true and only strokes
        /// are selected. The strokes are saved into it and it is handed to the DataObject as is, so
        /// the caller supplies a writable stream.
        /// </summary>
        private DataObject createDataObjectFromSelection(bool isDragDrop, MemoryStream dragStream = null)
        {
            DataObject data = new DataObject();

            try
            {
                StrokeCollection sc = MyCanvas.GetSelectedStrokes();
                // The selected elements are copied into an array so that the count and the first
                // element can be tested below.
                UIElement[] uiArr = new UIElement[MyCanvas.GetSelectedElements().Count];
                MyCanvas.GetSelectedElements().CopyTo(uiArr, 0);

                // isHidden is set for a strokes-only selection that holds at least one
                // HIDDEN_OBJECT stroke. Such a selection gets no raw ink format and is sent
                // through the graphics-object branch below instead, as if elements were selected.
                bool isHidden = false;
                if (uiArr.Length == 0 && sc.Count > 0)
                {
                    foreach(Stroke s in sc)
                    {
                        // DoesPropertyExist is tested first, so getObjectTypeFromStroke is only
                        // asked about strokes that carry the object type property.
                        if(DoesPropertyExist(s, g_OTypeID) && getObjectTypeFromStroke(s) == (int)ObjectType.HIDDEN_OBJECT)
                        {
                            isHidden = true;
                            break;
                        }
                    }

                    if (!isHidden)
                    {
                        // A drag writes the ink into the caller's stream. A copy wraps freshly
                        // serialized bytes in a new stream, so clipboard data never shares the
                        // drag stream.
                        if (isDragDrop)
                        {
                            sc.Save(dragStream);
                            data.SetData(StrokeCollection.InkSerializedFormat, dragStream);
                        }
                        else
                        {
                            // SerializeStrokes returns null after a logged failure, and the
                            // MemoryStream constructor throws on null, so that case ends in the
                            // catch below with no ink format set.
                            MemoryStream ms = new MemoryStream(SerializeStrokes(sc));
                            data.SetData(StrokeCollection.InkSerializedFormat, ms);
                        }
                    }
                }

                if (uiArr.Length > 0 || isHidden)
                {
                    // A lone image with no strokes also gets a standard format that other programs
                    // understand: a bitmap on copy, a PNG file path on drag.
                    if (uiArr.Length == 1 && sc.Count == 0 && (uiArr[0]) is NordeDorImage)
                    {
                        NordeDorImage image = uiArr[0] as NordeDorImage;
                        if (!isDragDrop)
                        {
                            // The image is placed on the system clipboard first and then read back
                            // from it, so data gets the bitmap the clipboard produced.
                            Clipboard.Clear();
                            Clipboard.SetImage((BitmapSource)image.Source);

                            // We need to call get data preset, before we can access the bitmap.
                            // If we don't do this will mess up understanding what is in the data object.
                            if (Clipboard.GetDataObject().GetDataPresent(System.Windows.DataFormats.Bitmap))
                            {
                                data.SetData(System.Windows.DataFormats.Bitmap, Clipboard.GetDataObject().GetData(System.Windows.DataFormats.Bitmap));
                            }
                        }
                        else
                        {
                            // The PNG file is named after the image's UniqueID inside the TEMP
                            // folder. A later drag of the same image reuses the existing file
                            // instead of encoding it again.
                            string[] filenames = { (System.Environment.GetEnvironmentVariable("TEMP") + "\\NordeDor\\img30\\" + image.UniqueID.ToString() + ".png") };
                            if (!File.Exists(filenames[0]))
                            {
                                using (FileStream fs = new FileStream(filenames[0], FileMode.Create))
                                {
                                    PngBitmapEncoder enc = new PngBitmapEncoder();
                                    enc.Frames.Add(BitmapFrame.Create((BitmapSource)image.Source));
                                    enc.Save(fs);
                                }
                            }
                            data.SetData(DataFormats.FileDrop, filenames);
                        }
                    }

                    // Copies and drags also carry the whole selection as graphics objects, built
                    // from both the selected strokes and the selected elements.
                    List<GraphicsObject> arrToSend = createGraphicsObjArrayFromStrokes(sc, uiArr);
                    
                    // Drags carry the live list under "NordeDorDD", which MyCanvas_DragOver and
                    // MyCanvas_Drop look for; copies carry XML of a Page under "NordeDorArrList".
                    if (isDragDrop)
                    {
                        data.SetData("NordeDorDD", arrToSend);
                    }
                    else
                    {
                        // Wrapping the list in a new Page lets it serialize as a single XML
                        // document of the Page type.
                        Page copiedPage = new Page();

                        copiedPage.AddItem(arrToSend);

                        XmlSerializer ser = new XmlSerializer(copiedPage.GetType());
                        StringWriter writer = new StringWriter();

                        ser.Serialize(writer, copiedPage);
                        // Passing false for autoConvert offers the XML string only under this
                        // custom format name, not as ordinary text.
                        data.SetData("NordeDorArrList", writer.ToString(), false);
                    }
                }

                // With nothing selected, a selected inbox copies its whole current panel as XML
                // under "NordeDorPage".
                if (uiArr.Length == 0 && sc.Count == 0)
                {
                    if (Selected)
                    {
                        // The panel shown now is copied into a Page and serialized like a copied
                        // selection, but under a different format name from the object list.
                        Page copiedPage = dScroll.copyCurrentPanel();

                        XmlSerializer ser = new XmlSerializer(copiedPage.GetType());
                        StringWriter writer = new StringWriter();

                        ser.Serialize(writer, copiedPage);
                        data.SetData("NordeDorPage", writer.ToString(), false);
                    }
                }
            }
            catch (Exception exp)
            {
                Log.WriteException(exp);
            }

            // Reached after a logged exception too, so the result may hold only some of the
            // formats above.
            return data;
        }

        /// <summary>
        /// Clearing the drag rectangle when the pointer leaves the canvas stops the adorner from
        /// drawing a stale outline.
        /// </summary>
        private void MyCanvas_PreviewDragLeave(object sender, DragEventArgs e)
        {
            m_CanvasAdorner.DragRectangle = null;
            m_CanvasAdorner.InvalidateVisual();
        }

        /// <summary>
        /// Chooses the allowed effect for the dragged data and records the pointer in _ptEnd, which
        /// MyCanvas_Drop uses as its target. The event is marked handled so default handling does
        /// not replace the effects chosen here.
        /// </summary>
        private void MyCanvas_DragOver(object sender, DragEventArgs e)
        {
            e.Handled = true;

            // If the object is not valid in this inbox.
            if (!(e.Data.GetDataPresent(System.Windows.DataFormats.Rtf) || 
                e.Data.GetDataPresent(System.Windows.DataFormats.UnicodeText) || 
                e.Data.GetDataPresent(System.Windows.DataFormats.FileDrop) ||
                e.Data.GetDataPresent(StrokeCollection.InkSerializedFormat) || 
                e.Data.GetDataPresent(System.Windows.DataFormats.Bitmap) || 
                e.Data.GetDataPresent("NordeDorDD")
                ))
            {
                e.Effects = DragDropEffects.None;
            }
            else
            {
                // When _bIsParent is set, MyCanvas_Drop moves the existing selection, so the drag
                // shows as a move. Every other accepted drag shows as a copy.
                if (_bIsParent)
                {
                    e.Effects = DragDropEffects.Move;
                }
                else
                {
                    e.Effects = DragDropEffects.Copy;
                }

                // Only the first file is checked, by its lowercased extension, and the lowercased
                // name is written back into the array. For example "Photo.PNG" becomes "photo.png"
                // and is allowed, while "notes.txt" sets the effect to None.
                if (e.Data.GetDataPresent(System.Windows.DataFormats.FileDrop))
                {
                    string[] astrFile = e.Data.GetData(System.Windows.DataFormats.FileDrop) as string[];
                    astrFile[0] = astrFile[0].ToLower();
                    if (astrFile == null || !(astrFile[0].EndsWith(".jpg") || astrFile[0].EndsWith(".png") || astrFile[0].EndsWith(".bmp") || astrFile[0].EndsWith(".gif")))
                    {
                        e.Effects = DragDropEffects.None;
                    }
                }
            }

            // The position is recorded even when the effect is None, so _ptEnd always holds the
            // last point seen over the canvas.
            _ptEnd = e.GetPosition(MyCanvas);
            // The drag outline follows the pointer minus the grab offset and keeps its size. A
            // pointer at (200,150) with selectionOffset (20,10) puts the rectangle's top-left at
            // (180,140).
            if (dragRect != null)
            {
                Point position = e.GetPosition(this.MyCanvas);
                position.X = position.X - selectionOffset.X;
                position.Y = position.Y - selectionOffset.Y;
                dragRect.Rect = new Rect(position, new Size(dragRect.Bounds.Width, dragRect.Bounds.Height));
                m_CanvasAdorner.DragRectangle = dragRect;
                m_CanvasAdorner.InvalidateVisual();
            }
        }

        /// <summary>
        /// Moves the current selection when _bIsParent is set. Otherwise it inserts the dropped
        /// content at _ptEnd, trying formats in a fixed order: the inbox's own objects, an image
        /// file, a bitmap with a source URI, a System.Drawing bitmap, serialized ink, then RTF or
        /// plain text. Only the first match is used, and data in none of these formats is ignored.
        /// </summary>
        private void MyCanvas_Drop(object sender, DragEventArgs e)
        {
            // With input disabled the drop is swallowed and the canvas is left unchanged.
            if (!EnableInput)
            {
                e.Handled = true;
                return;
            }

            // While animations are previewed a drop does nothing except call RequestExitPreviewAnimationEvent.
            if (PreviewAnimations)
            {
                e.Handled = true;

                if (RequestExitPreviewAnimationEvent != null)
                {
                    RequestExitPreviewAnimationEvent();
                }

                return;
            }

            SetActiveInboxOwner();

            // If we are dragging a selected object that should be moved, not a new object.                
            if (_bIsParent)
            {
                // _bIsParent is reset before the move, so the next drag counts as a copy unless
                // something sets it again.
                _bIsParent = false;
                // The move delta is the drop point minus the selection's top-left and the grab
                // offset. A drop at (300,200) with bounds at (100,50) and offset (20,10) moves the
                // selection by (180,140). This return skips the focus call at the end.
                MoveSelectedChildren(_ptEnd.X - MyCanvas.GetSelectionBounds().X - selectionOffset.X, _ptEnd.Y - MyCanvas.GetSelectionBounds().Y - selectionOffset.Y);
                return;
            }
            else
            {
                // If its a dykno object drop it.
                if (e.Data.GetDataPresent("NordeDorDD"))
                {
                    List<GraphicsObject> arrToSend = e.Data.GetData("NordeDorDD") as List<GraphicsObject>;
                    // Used to paste into proper place if context menu was selected.  Is set back to global mouse position after operation is completed.
                    contextMenuPaste = _ptEnd;
                    InsertNordeDorObjectArray(true, arrToSend);
                }
                // If it is an image file that were dropping.
                else if (e.Data.GetDataPresent(System.Windows.DataFormats.FileDrop))
                {
                    try
                    {
                        // Note that you can have more than one file.
                        string[] files = e.Data.GetData(System.Windows.DataFormats.FileDrop) as string[];
                        // Only the first file is inserted, and insertImageBox receives the
                        // lowercased path.
                        string s = files[0].ToLower();

                        // If file is an image
                        if (files != null && (s.EndsWith(".jpg") || s.EndsWith(".png") || s.EndsWith(".bmp") || s.EndsWith(".gif")))
                        {
                            insertImageBox(s, _ptEnd);
                        }
                    }
                    catch (Exception exp)
                    {
                        Log.WriteException(exp);
                    }
                }
                // Else, if it is a bitmap were dropping.
                else if (e.Data.GetDataPresent(DataFormats.Bitmap) && e.Data.GetData(DataFormats.Bitmap) is BitmapImage && ((BitmapImage)e.Data.GetData(DataFormats.Bitmap)).UriSource != null)
                {
                    try
                    {
                        // Only the bitmap's source URI is used. Its AbsolutePath goes to
                        // insertImageBox like a dropped file path, and contextMenuPaste is set to
                        // the drop point as in the other insert branches.
                        BitmapImage bitmap = e.Data.GetData(DataFormats.Bitmap) as BitmapImage;
                        string local = bitmap.UriSource.AbsolutePath;
                        contextMenuPaste = _ptEnd;
                        insertImageBox(local, _ptEnd);

                        if (bitmap.CanFreeze)
                        {
                            bitmap.Freeze();
                        }
                        bitmap = null;
                    }
                    catch (Exception exp)
                    {
                        Log.WriteException(exp);
                    }
                }
                // Else, if it is a Drawing.Bitmap object.
                else if (e.Data.GetDataPresent("System.Drawing.Bitmap"))
                {
                    try
                    {
                        // The bitmap is disposed as soon as InsertImageFromDataObj returns, so the
                        // inserted image cannot rely on this instance staying alive.
                        System.Drawing.Bitmap droppedBitmap = e.Data.GetData("System.Drawing.Bitmap") as System.Drawing.Bitmap;
                        if (droppedBitmap != null)
                        {
                            contextMenuPaste = _ptEnd;
                            InsertImageFromDataObj(true, droppedBitmap);
                            droppedBitmap.Dispose();
                            droppedBitmap = null;
                        }
                    }
                    catch (Exception exp)
                    {
                        Log.WriteException(exp);
                    }
                }
                // Else, if it is a stroke object were dropping.
                else if (e.Data.GetDataPresent(StrokeCollection.InkSerializedFormat))
                {
                    // Pending edits are committed before new ink is added, as in the text branch.
                    Commit();

                    // The cast expects the ink as a MemoryStream, which is the form
                    // createDataObjectFromSelection supplies. The finally block disposes it,
                    // including a drag stream that came from this application.
                    MemoryStream strokeStream = (MemoryStream)e.Data.GetData(StrokeCollection.InkSerializedFormat);
                    try
                    {
                        // The stream is rewound because saving the strokes into it left its
                        // position at the end.
                        strokeStream.Position = 0;
                        StrokeCollection raw = new StrokeCollection(strokeStream);
                    
                        foreach (Stroke s in raw)
                        {
                            // A fresh GUID gives each dropped stroke an identity distinct from the
                            // strokes it was copied from. The stroke is tagged with this inbox's
                            // user type before createPenObject records it.
                            s.AddPropertyData(g_UniqueID, Guid.NewGuid().ToString());
                            s.AddPropertyData(g_UTypeID, (int)this.m_UserType);
                            s.AddPropertyData(g_OTypeID, (int)ObjectType.InkStroke);
                            MyCanvas.Strokes.Add(s);
                            createPenObject(s);
                        }


                        // The dropped strokes are selected so MoveSelectedChildren can shift them
                        // until their bounds' top-left sits on the drop point. Unlike the move
                        // case, no grab offset is subtracted here.
                        MyCanvas.Select(raw);
                        MoveSelectedChildren(_ptEnd.X - MyCanvas.GetSelectionBounds().X, _ptEnd.Y - MyCanvas.GetSelectionBounds().Y);
                    }
                    finally
                    {
                        if (strokeStream != null)
                        {
                            strokeStream.Dispose();
                        }
                    }
                }
                // Else, if it is a Rich Text or Unicode Text object.
                else if (e.Data.GetDataPresent(System.Windows.DataFormats.Rtf) || e.Data.GetDataPresent(System.Windows.DataFormats.UnicodeText))
                {
                    Commit();
                    NordeDorRichTextBox boxTemp;
                    // RTF is preferred when both RTF and plain text are present.
                    if (e.Data.GetDataPresent(System.Windows.DataFormats.Rtf))
                    {

                        string strRtf = (string)e.Data.GetData(System.Windows.DataFormats.Rtf);
                        boxTemp = insertRichTextBox(strRtf, ContentType.RTF);
                    }
                    else
                    {
                        boxTemp = insertRichTextBox(Convert.ToString(e.Data.GetData(System.Windows.DataFormats.UnicodeText)), ContentType.Text);
                    }

                    // insertRichTextBox can return null, and then nothing is positioned.
                    if (boxTemp != null)
                    {
                        boxTemp.SetValue(InkCanvas.TopProperty, _ptEnd.Y);
                        boxTemp.SetValue(InkCanvas.LeftProperty, _ptEnd.X);
                    }
                }
            }

            // Focus returns to the canvas after every insert branch. The early returns above skip
            // this.
            MyCanvas.Focus();
        }

        private void MyCanvas_PreviewDragEnter(object sender, DragEventArgs e)
        {

        }

        /// <summary>
        /// Wraps one stroke in a temporary collection and saves it in ink serialized format. On
        /// failure it logs and returns null, which createPenObject treats as a reason to stop.
        /// </summary>
        private byte[] SerializeStroke(Stroke s)
        {
            try
            {
                byte[] serializedStroke;
                using (MemoryStream ms = new MemoryStream())
                {
                    System.Windows.Ink.StrokeCollection sc = new StrokeCollection();

                    sc.Insert(0, s);
                    sc.Save(ms);
                    serializedStroke = ms.ToArray();
                }
                return serializedStroke;
            }
            catch (Exception exp)
            {
                Log.WriteException(exp);
                return null;
            }
        }

        /// <summary>
        /// Saves a whole collection in ink serialized format, and returns null after logging on
        /// failure.
        /// </summary>
        private byte[] SerializeStrokes(StrokeCollection sc)
        {
            try
            {
                byte[] serializedStroke;
                using (MemoryStream ms = new MemoryStream())
                {
                    sc.Save(ms);
                    serializedStroke = ms.ToArray();
                }
                return serializedStroke;
            }
            catch (Exception exp)
            {
                Log.WriteException(exp);
                return null;
            }
        }
        
        /// <summary>
        /// Records a stroke as a Pen graphics object on the active page and notifies NewObjectEvent. The
        /// stroke's ID, user type and object type properties are set here, so a stroke that fails
        /// to serialize is left without them.
        /// </summary>
        private void createPenObject(Stroke s)
        {
            // Serialization happens before the properties below are set, so the bytes hold only
            // the properties the stroke already had.
            byte[] serializedStroke = SerializeStroke(s);
            if (serializedStroke == null)
            {
                Log.WriteException(new Exception("There was an error while serializing the ink stroke"));
                return;
            }

            s.AddPropertyData(g_OTypeID, (int)ObjectType.InkStroke);
            s.AddPropertyData(g_UniqueID, Guid.NewGuid().ToString());
            s.AddPropertyData(g_UTypeID, (int)this.m_UserType);
            addStrokeToList(s);

            // The Pen reads its ID back from the stroke, so the Pen and the stroke always agree.
            // It is also given the default panel size, the serialized bytes and whether the ink
            // colour equals purple.
            NordeDor.ElviLio.Graphics.Pen pen = new NordeDor.ElviLio.Graphics.Pen(new Guid(getUniqueIDFromStroke(s)), (int)this.m_UserType, DEFAULT_WIDTH, DEFAULT_HEIGHT, serializedStroke, s.DrawingAttributes.Color.Equals(Colors.Purple), 96);

            // The Pen is added to the active page before NewObjectEvent fires, so handlers find it
            // already on that page.
            this.dScroll.addObject(pen, this.dScroll.activePage);

            if (NewObjectEvent != null)
            {
                NewObjectEvent(pen, dScroll.activePage);
            }
        }
    
        // For disabled non-session note.
        protected override void OnRender(DrawingContext drawingContext)
        {
            // An active inbox renders normally. An inactive one draws only a centred notice.
            if (Active)
            {
                base.OnRender(drawingContext);
                return;
            }
            
            Brush foregroundBrush = new SolidColorBrush(Colors.Black);
            foregroundBrush.Freeze();
            FormattedText f;
            // The font size scales with Zoom taken as a percentage: Zoom 100 gives 30, Zoom 50
            // gives 15.
            f = new FormattedText("The moderator has disabled the viewing of non-session notebooks.", 
                System.Globalization.CultureInfo.CurrentUICulture, FlowDirection.LeftToRight, new Typeface("Times New Roman"), 30 * Zoom / 100, foregroundBrush);

            // The text is centred by subtracting half its size from the centre. An 800-wide
            // control with 400-wide text starts the text at x 200.
            drawingContext.DrawText(f, new Point(this.ActualWidth / 2 - f.Width / 2, this.ActualHeight / 2 - f.Height / 2));
        }

        /// <summary>
        /// Creates the full-panel text box for the moderator or individual role and stores it in
        /// the matching field. The finally block always stores newBox, so after an exception the
        /// field holds either the partly configured new box or, if the failure came before
        /// creation, the old one.
        /// </summary>
        protected override void CreateFullSizeTextBox(bool isMod)
        {
            NordeDorRichTextBox newBox = isMod ? fullScreenTextBoxMod : fullScreenTextBoxPart;

            try
            {
                // An existing box of the same role is removed from the canvas first, and this is
                // logged as an error.
                if (newBox != null && MyCanvas.Children.Contains(newBox))
                {
                    removeElementFromList(newBox);
                    Log.WriteError("newBox was not null in CreateFullSizeTextBox when isMod:" + isMod + ".  Removing from children.");
                }

                newBox = new NordeDorRichTextBox();
                newBox.Background = System.Windows.Media.Brushes.Transparent;
                newBox.BorderBrush = null;
                newBox.Height = DEFAULT_HEIGHT;
                newBox.Width = DEFAULT_WIDTH;
                newBox.SetValue(InkCanvas.TopProperty, (double)(0));
                newBox.SetValue(InkCanvas.LeftProperty, (double)(0));
                newBox.Removable = false;
                newBox.Resized = true;
                newBox.IsFullPanel = true;
                newBox.OwnerType = MyBoxType;

                // After the box joins the canvas, its size is cut by its margins so that box plus
                // margins fills the default panel. Margins of 5 on each side give a width of
                // DEFAULT_WIDTH minus 10.
                MyCanvas.Children.Add(newBox);
                newBox.Height = DEFAULT_HEIGHT - (newBox.Margin.Top + newBox.Margin.Bottom);
                newBox.Width = DEFAULT_WIDTH - (newBox.Margin.Left + newBox.Margin.Right);
                // Moderator and individual boxes get different z-orders, so their stacking is
                // fixed by role.
                Panel.SetZIndex(newBox, isMod ? (int)ZOrder.TextModeMod : (int)ZOrder.TextModePart);
                BrushConverter convert = new BrushConverter();
                // The foreground is only set for a named drawing colour, because the conversion
                // goes through the colour's name. Other colours leave the default foreground.
                if (localTool.drawingColor.IsNamedColor)
                {
                    newBox.Foreground = (SolidColorBrush)convert.ConvertFromString(localTool.drawingColor.Name);
                }
                // Each role gets a fixed ID, so the two full-panel boxes are told apart by ID and
                // not by instance.
                newBox.UniqueID = isMod ? g_TextModeModID : g_TextModePartID;
                newBox.UserType = isMod ? ObjectUserType.Moderator : ObjectUserType.Individual;
                newBox.RichTextBoxSelectionChanged += new NordeDorRichTextBox.SelectionFontChangedHandler(RichTextBox_RichTextFontChanged);
                newBox.AutoScrollToCaret += new NordeDorRichTextBox.AutoScrollToCaretHandler(RichTextBox_AutoScrollToCaret);
                newBox.ContextMenuOpening += new ContextMenuEventHandler(RichTextBox_ContextMenuOpening);
                newBox.RequestBlockDynamicRenderer += new NordeDorRichTextBox.RequestBlockDynamicRendererDelegate(Object_RequestBlockDynamicRenderer);
            }
            catch (Exception e)
            {
                Log.WriteException(e);
                MessageBox.Show("Error creating Full Size Rich Text Box");
            }
            finally
            {
                if (isMod)
                {
                    fullScreenTextBoxMod = newBox;
                }
                else
                {
                    fullScreenTextBoxPart = newBox;
                }
            }
        }

        /// <summary>
        /// Picks the context menu for a rich text box as it opens. Menus are blocked while input is
        /// disabled or animations are previewed, and opening one during a preview asks for an exit
        /// from preview.
        /// </summary>
        void RichTextBox_ContextMenuOpening(object sender, ContextMenuEventArgs e)
        {
            if (sender is NordeDorRichTextBox)
            {
                NordeDorRichTextBox textbox = (NordeDorRichTextBox)sender;
                if (!EnableInput)
                {
                    e.Handled = true;
                    return;
                }
                else if (PreviewAnimations)
                {
                    e.Handled = true;

                    if (RequestExitPreviewAnimationEvent != null)
                    {
                        RequestExitPreviewAnimationEvent();
                    }
                    return;
                }
                else if (textbox.Equals(fullScreenTextBoxMod) || textbox.Equals(fullScreenTextBoxPart))
                {
                    textbox.ContextMenu = cmFullPanel;
                }
                else
                {
                    textbox.ContextMenu = cmTextBox;
                }
                // Spelling suggestions are refreshed each time a menu is allowed to open.
                textbox.SetSpellingSuggestions();
            }
        }

        /// <summary>
        /// Passes the caret position on to RichTextCursorLocationEvent when something is
        /// subscribed.
        /// </summary>
        void RichTextBox_AutoScrollToCaret(System.Drawing.Point thePos)
        {
            if(RichTextCursorLocationEvent != null)
            {
                RichTextCursorLocationEvent(thePos);
            }
        }
        
        /// <summary>
        /// The setter only acts when the value changes. Enabling re-applies the current tool
        /// through localTool_toolChanged. Disabling commits pending work, leaves text mode and sets
        /// EditingMode to None, so the canvas ignores pen input.
        /// </summary>
        public bool EnableInput
        {
            get
            {
                return b_EnableInput;
            }
            set
            {
                if (b_EnableInput != value)
                {
                    b_EnableInput = value;
                    if (b_EnableInput)
                    {
                        localTool_toolChanged();
                    }
                    else
                    {
                        Commit();
                        ExitTextMode();
                        MyCanvas.EditingMode = InkCanvasEditingMode.None;
                    }
                }
            }
        }

        protected override void OnPreviewStylusButtonDown(StylusButtonEventArgs e)
        {
            // The barrel switch is matched by its name string. Pressing it captures the stylus and
            // marks the event handled before the base call.
            if (e.StylusButton.Name == "Barrel Switch")
            {
                CaptureStylus();
                e.Handled = true;
            }
            try
            {
                base.OnPreviewStylusButtonDown(e);
            }
            catch
            {
                // A Catch is needed so Extended Ink Events don't fire.
            }
        }

        protected override void OnStylusButtonUp(StylusButtonEventArgs e)
        {
            // Capture is released on every stylus button up, not only the barrel switch.
            ReleaseStylusCapture();
            try
            {
                base.OnStylusButtonUp(e);
            }
            catch
            {
                // A Catch is needed so Extended Ink Events don't fire.
            }
        }

        /// <summary>
        /// Only acts when Active. The moderator box is checked first, so when both boxes are
        /// hit-test visible the moderator box gets focus.
        /// </summary>
        public void setTextModeFocus()
        {
            if (Active)
            {
                if (fullScreenTextBoxMod.IsHitTestVisible)
                {
                    fullScreenTextBoxMod.Focus();
                    return;
                }

                if (fullScreenTextBoxPart.IsHitTestVisible)
                {
                    fullScreenTextBoxPart.Focus();
                }
            }
        }

        /// <summary>
        /// Spell checking is turned on or off for both full-panel boxes together, and only when
        /// Active.
        /// </summary>
        public void setCheckSpellingEnabled(bool value)
        {
            if (Active)
            {
                fullScreenTextBoxMod.SpellCheck.IsEnabled = value;
                fullScreenTextBoxPart.SpellCheck.IsEnabled = value;
            }
        }

        /// <summary>
        /// On load both full-panel boxes are disabled, and some default menu items are tied to one
        /// menu item's visibility.
        /// </summary>
        private void WPFInbox_Loaded(object sender, RoutedEventArgs e)
        {
            DisableFullPanelText(fullScreenTextBoxMod);
            DisableFullPanelText(fullScreenTextBoxPart);

            //Makes the following menu items sensative to the visibility changed event on the separator item. (They used to always be visible).
            Binding visibilityBind = new Binding();
            // The source is the item at SeparatorVisibility. The separator just before it and the
            // SaveAs and Options items follow its Visibility through this binding.
            visibilityBind.Source = cmDefault.Items[(int)ContextMenuItemNames.SeparatorVisibility];
            visibilityBind.Path = new PropertyPath(VisibilityProperty);

            ((System.Windows.Controls.Separator)cmDefault.Items[(int)ContextMenuItemNames.SeparatorVisibility - 1]).SetBinding(VisibilityProperty, visibilityBind);
            ((System.Windows.Controls.MenuItem)cmDefault.Items[(int)ContextMenuItemNames.SaveAs]).SetBinding(VisibilityProperty, visibilityBind);
            ((System.Windows.Controls.MenuItem)cmDefault.Items[(int)ContextMenuItemNames.Options]).SetBinding(VisibilityProperty, visibilityBind);

            // If text mode was already active, the current tool is set back to the text tool.
            if (localTool.activeTextMode)
            {
                localTool.currentTool = toolType.TextModeTool;
            }
        }

        /// <summary>
        /// Exceptions from createPenObject are logged here and do not escape the ink canvas event.
        /// </summary>
        private void MyCanvas_StrokeCollected(object sender, InkCanvasStrokeCollectedEventArgs e)
        {
            try
            {
                createPenObject(e.Stroke);
            }
            catch (Exception exp)
            {
                Log.WriteException(exp);
            }
        }

        /// <summary>
        /// Refuses to select strokes or controls whose user type differs from this inbox's
        /// userType. Elements that are not INordeDorControl are never refused.
        /// </summary>
        private void MyCanvas_Selecting(object sender, ref SelectingEventArgs e)
        {
            if (e.SelectedStroke != null && getUserTypeFromStroke(e.SelectedStroke) != (int)userType)
            {
                e.Cancel = true;
            }

            // Make sure child element is of the right user type.
            if (e.SelectedElement != null && e.SelectedElement is INordeDorControl && ((INordeDorControl)e.SelectedElement).UserType != userType)
            {
                e.Cancel = true;
            }
        }

        private void MyCanvas_SelectionResizing(object sender, InkCanvasSelectionEditingEventArgs e)
        {
            try
            {
                // _bCancelMove cancels exactly one resize or move and then clears itself.
                if (_bCancelMove)
                {
                    e.Cancel = true;
                    _bCancelMove = false;
                    return;
                }

                Rect movingRectangle = e.NewRectangle;

                // Right.
                if (movingRectangle.Right > (MyCanvas.Width - 12))
                {
                    movingRectangle.Location = new Point((MyCanvas.Width - movingRectangle.Width - 12), movingRectangle.Top);
                }
                // Bottom.
                if (movingRectangle.Bottom > (MyCanvas.Height - 12))
                {
                    movingRectangle.Location = new Point(movingRectangle.Left, (MyCanvas.Height - movingRectangle.Height - 12));
                }
                // Top
                if (movingRectangle.Top < 12)
                {
                    movingRectangle.Location = new Point(movingRectangle.Left, 12);
                }
                // Left
                if (movingRectangle.Left < 12)
                {
                    movingRectangle.Location = new Point(12, movingRectangle.Top);
                }

                e.NewRectangle = movingRectangle;

                //Makes sure that local tool is not active when undoing the selection of an object
                _bSelectionChanged = !MyCanvas.GetSelectedElements().Contains(localTool.theActiveElement);

                // Every selected rich text box has its margins folded into its canvas position and
                // is marked Resized. A Top of 40 with a top margin of 5 becomes 45.
                foreach (UIElement ui in MyCanvas.GetSelectedElements())
                {
                    if (ui is NordeDorRichTextBox)
                    {
                        NordeDorRichTextBox temp = (NordeDorRichTextBox)ui;

                        temp.SetValue(InkCanvas.TopProperty, (double)temp.GetValue(InkCanvas.TopProperty) + ((Thickness)(temp.GetValue(FrameworkElement.MarginProperty))).Top);
                        temp.SetValue(InkCanvas.LeftProperty, (double)temp.GetValue(InkCanvas.LeftProperty) + ((Thickness)(temp.GetValue(FrameworkElement.MarginProperty))).Left);
                        temp.Resized = true;
                    }
                }
            }
            catch (Exception exp)
            {
                Log.WriteException(exp);
            }
        }

        private void MyCanvas_SelectionMoving(object sender, InkCanvasSelectionEditingEventArgs e)
        {
            try
            {
                if (_bCancelMove)
                {
                    e.Cancel = true;
                    _bCancelMove = false;
                    return;
                }

                // Same flag rule as in resizing: true when the local tool's active element is not
                // selected.
                _bSelectionChanged = !MyCanvas.GetSelectedElements().Contains(localTool.theActiveElement);

                Rect movingRectangle = e.NewRectangle;

                // Right.
                if (movingRectangle.Right > (MyCanvas.Width - 12))
                {
                    movingRectangle.Location = new Point((MyCanvas.Width - movingRectangle.Width - 12), movingRectangle.Top);
                }
                // Bottom.
                if (movingRectangle.Bottom > (MyCanvas.Height - 12))
                {
                    movingRectangle.Location = new Point(movingRectangle.Left, (MyCanvas.Height - movingRectangle.Height - 12));
                }
                // Top
                if (movingRectangle.Top < 12)
                {
                    movingRectangle.Location = new Point(movingRectangle.Left, 12);
                }
                // Left
                if (movingRectangle.Left < 12)
                {
                    movingRectangle.Location = new Point(12, movingRectangle.Top);
                }

                e.NewRectangle = movingRectangle;

                // If only one object selected
                if (MyCanvas.GetSelectedElements().Count == 1 &&
                    MyCanvas.GetSelectedStrokes().Count == 0 && MyCanvas.GetSelectedElements()[0] is NordeDorRichTextBox)
                {
                    NordeDorRichTextBox temp = (NordeDorRichTextBox)MyCanvas.GetSelectedElements()[0];

                    temp.SetValue(InkCanvas.TopProperty, (double)temp.GetValue(InkCanvas.TopProperty) + ((Thickness)(temp.GetValue(FrameworkElement.MarginProperty))).Top);
                    temp.SetValue(InkCanvas.LeftProperty, (double)temp.GetValue(InkCanvas.LeftProperty) + ((Thickness)(temp.GetValue(FrameworkElement.MarginProperty))).Left);
                }
            }
            catch (Exception exp)
            {
                Log.WriteException(exp);
            }
        }

        private void MyCanvas_StrokeErasing(object sender, InkCanvasStrokeErasingEventArgs e)
        {
            try
            {
                // Think of this as a 'Finalize' function for objects

                Stroke st = e.Stroke;
                // Erasing is cancelled for strokes of another user type, for WINDOW, GROUP and
                // HIDDEN_OBJECT strokes, and whenever delete-object mode is off. Each test only
                // looks at a property that is present.
                if ((DoesPropertyExist(st, g_UTypeID) && getUserTypeFromStroke(st) != (int)_EraserUserType) ||
                    (DoesPropertyExist(st, g_OTypeID) && ((getObjectTypeFromStroke(st) == (int)ObjectType.WINDOW) || getObjectTypeFromStroke(st) == (int)ObjectType.GROUP || getObjectTypeFromStroke(st) == (int)ObjectType.HIDDEN_OBJECT)) ||
                    (!localTool.activeDelObj))
                {
                    //This is the whole workflow of tryin to delete someone else's objs
                    e.Cancel = true;
                }

                // An erase that is allowed records the stroke's ID and its current index into the
                // delete object's edit list, before the stroke is removed.
                if (!e.Cancel)
                {
                    // Add to the DeleteObj
                    EditDet editDet = new EditDet(new Guid(getUniqueIDFromStroke(st)), this.MyCanvas.Strokes.IndexOf(st));
                    localTool.theDelObj.EditList.Add(editDet);
                }
            }
            catch (Exception exp)
            {
                Log.WriteException(exp);
            }
        }

        private void MyCanvas_PreviewStylusInAirMove(object sender, StylusEventArgs e)
        {
            if (e.Inverted)
            {
                // The switch only happens when the tool is not already the eraser, so repeated
                // in-air moves do not overwrite oldTool.
                if (localTool.currentTool != toolType.EraserTool)
                {
                    Commit();
                    e.Handled = true;
                    oldTool = localTool.currentTool;
                    localTool.currentTool = toolType.EraserTool;
                    wasInverted = true;

                    if (PenInversionChangedEvent != null)
                    {
                        PenInversionChangedEvent(MyBoxType, true);
                    }

                    if (ToolChangedEvent != null)
                    {
                        ToolChangedEvent(localTool.currentTool, true);
                    }
                }
            }
            else
            {
                // wasInverted makes sure only an eraser chosen by inversion is reverted. An eraser
                // the user picked stays.
                if (localTool.currentTool == toolType.EraserTool && wasInverted)
                {
                    Commit();
                    e.Handled = true;

                    localTool.currentTool = oldTool;
                    wasInverted = false;

                    if (PenInversionChangedEvent != null)
                    {
                        PenInversionChangedEvent(MyBoxType, false);
                    }

                    if (ToolChangedEvent != null)
                    {
                        ToolChangedEvent(localTool.currentTool, true);
                    }
                }
            }
        }

        private void clearCanvasSelection()
        {
            //Changes the Visual tree when changing selection to release selector elements (e.g. small dots)

            if (_bSelectionChanged && !_bCancelMove)
            {
                createEditObject();
                _bSelectionChanged = false;
            }

            if (_bSelectionChanged && !localTool.activeRichText)
            {
                createEditObject();
                _bSelectionChanged = false;
            }

            // The flag is cleared on every path, so the next selection starts fresh.
            _bSelectionChanged = false;

            MyCanvas.GetSelectedElements();

            // Passing null for both strokes and elements clears the selection.
            MyCanvas.Select(null, null);

            // If elements are still selected after clearing, the selection-changed handler is run
            // by hand.
            if (MyCanvas.GetSelectedElements().Count > 0)
            {
                MyCanvas_SelectionChanged();
            }

            removeResizeAdorner();
        }

        /// <summary>
        /// Removes every resize adorner from the canvas and detaches resizeAdorner. When the layer
        /// is not cached yet, this call only looks it up and removes no adorners from the layer.
        /// </summary>
        private void removeResizeAdorner()
        {
            if (m_CanvasAdornerLayer == null)
            {
                m_CanvasAdornerLayer = AdornerLayer.GetAdornerLayer(MyCanvas);
            }
            else
            {
                foreach (Adorner adorner in m_CanvasAdornerLayer.GetAdorners(MyCanvas))
                {
                    if (adorner is NordeDorResizeAdorner)
                    {
                        m_CanvasAdornerLayer.Remove(adorner);
                    }
                }
            }

            // Handlers are removed before the reference is dropped, so the old adorner no longer
            // receives events.
            if(resizeAdorner != null)
            {
                resizeAdorner.RemoveEventHandlers();
                resizeAdorner = null;
            }
        }
    }
}

using Line = System.Windows.Shapes.Line;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Shapes;
using NordeDor.Common;
using NordeDor.ElviLio.Graphics;
using NordeDor.ElviLio.WPFUtilities;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// The event backing fields the other pieces raise through, the events that reach them, and the
    /// tool helpers (rubber band, pointer, line, arrow, table) the pieces call.
    /// </summary>
    public partial class WPFInbox : BaseBox
    {
        #region Event backing fields

        private PanelLinkClickEventHandler PanelLinkClickEvent;
        private ModifiedEventHandler ModifiedEvent;
        private ChangedToolEventHandler ToolChangedEvent;
        private NewCommandEventHandler NewCommandEvent;
        private NewObjectEventHandler NewObjectEvent;
        private NewObjectsEventHandler NewObjectsEvent;
        private RichTextBox_GotFocusEventHandler RichTextBox_GotFocusEvent;
        private RichTextFontChangedEventHandler RichTextFontChangedEvent;
        private RichTextCursorLocationEventHandler RichTextCursorLocationEvent;
        private static PenInversionChangedHandler PenInversionChangedEvent;
        private cmRefreshClickedEventHandler cmRefreshClickedEvent;
        private editLabelEventHandler editLabelEvent;
        private RequestInsertBackgroundEventHandler RequestInsertBackgroundEvent;
        private AddPageToSessionEventHandler AddPageToSessionEvent;
        private static ActiveInboxOwnerChangedEventHandler ActiveInboxOwnerChangedEvent;
        private static BrowserFlagChangedEventHandler BrowserFlagChangedEvent;
        private SetEmbeddedPollBarVisibleEventHandler SetEmbeddedPollBarVisibleEvent;
        private static IgnorePressureChangedHandler IgnorePressureChangedEvent;
        private static RealTimeSmoothingChangedHandler RealTimeSmoothingChangedEvent;
        private static CheckSpellingChangedHandler CheckSpellingChangedEvent;
        private WebPanelVisibleChangedEventHandler WebPanelVisibleChangedEvent;
        private LostNodeEventHandler LostNodeEvent;
        private RequestDefaultPrivateNotesBackgroundPreferenceChangeEventHandler RequestDefaultPrivateNotesBackgroundPreferenceChangeEvent;
        private NextAnimationEnabledChangedEventHandler NextAnimationEnabledChangedEvent;
        private PreviewAnimationEnabledChangedEventHandler PreviewAnimationEnabledChangedEvent;
        private SelectionContainsAnimatableChangedEventHandler SelectionContainsAnimatableChangedEvent;
        private EditPollRequestedHandler EditPollRequestedEvent;
        private NavigationKeyPressedEventHandler NavigationKeyPressedEvent;
        private InboxBackgroundChangedEventHandler InboxBackgroundChangedEvent;
        private InboxDeletePanel RequestInboxDeletePanelEvent;
        private RequestExitPreviewAnimationHandler RequestExitPreviewAnimationEvent;

        #endregion

        #region Events

        /// <summary>
        /// A panel link was clicked; the argument is the panel to jump to.
        /// </summary>
        public event PanelLinkClickEventHandler PanelLinkClick { add { PanelLinkClickEvent += value; } remove { PanelLinkClickEvent -= value; } }
        public event ModifiedEventHandler Modified { add { ModifiedEvent += value; } remove { ModifiedEvent -= value; } }
        public event ChangedToolEventHandler ToolChanged { add { ToolChangedEvent += value; } remove { ToolChangedEvent -= value; } }
        public event NewCommandEventHandler NewCommand { add { NewCommandEvent += value; } remove { NewCommandEvent -= value; } }
        public event NewObjectEventHandler NewObject { add { NewObjectEvent += value; } remove { NewObjectEvent -= value; } }
        public event NewObjectsEventHandler NewObjects { add { NewObjectsEvent += value; } remove { NewObjectsEvent -= value; } }
        public event RichTextBox_GotFocusEventHandler RichTextBox_GotFocus { add { RichTextBox_GotFocusEvent += value; } remove { RichTextBox_GotFocusEvent -= value; } }
        public event RichTextFontChangedEventHandler RichTextFontChanged { add { RichTextFontChangedEvent += value; } remove { RichTextFontChangedEvent -= value; } }
        public event RichTextCursorLocationEventHandler RichTextCursorLocation { add { RichTextCursorLocationEvent += value; } remove { RichTextCursorLocationEvent -= value; } }
        /// <summary>
        /// Static like the other settings events: the sender argument names the inbox kind.
        /// </summary>
        public static event PenInversionChangedHandler PenInversionChanged { add { PenInversionChangedEvent += value; } remove { PenInversionChangedEvent -= value; } }
        public event cmRefreshClickedEventHandler cmRefreshClicked { add { cmRefreshClickedEvent += value; } remove { cmRefreshClickedEvent -= value; } }
        public event editLabelEventHandler editLabel { add { editLabelEvent += value; } remove { editLabelEvent -= value; } }
        public event RequestInsertBackgroundEventHandler RequestInsertBackground { add { RequestInsertBackgroundEvent += value; } remove { RequestInsertBackgroundEvent -= value; } }
        public event AddPageToSessionEventHandler AddPageToSession { add { AddPageToSessionEvent += value; } remove { AddPageToSessionEvent -= value; } }
        public static event ActiveInboxOwnerChangedEventHandler ActiveInboxOwnerChanged { add { ActiveInboxOwnerChangedEvent += value; } remove { ActiveInboxOwnerChangedEvent -= value; } }
        public static event BrowserFlagChangedEventHandler BrowserFlagChanged { add { BrowserFlagChangedEvent += value; } remove { BrowserFlagChangedEvent -= value; } }
        public event SetEmbeddedPollBarVisibleEventHandler SetEmbeddedPollBarVisible { add { SetEmbeddedPollBarVisibleEvent += value; } remove { SetEmbeddedPollBarVisibleEvent -= value; } }

        /// <summary>
        /// Raised through callSetTextBarVisible, also by the rich text boxes of this inbox.
        /// </summary>
        public event SetTextBarVisibleEventHandler SetTextBarVisible;

        /// <summary>
        /// Raised when the page changes while animations are being previewed.
        /// </summary>
        public event Action ContinueAnimationPreview;

        #endregion

        /// <summary>
        /// cmDefault item indexes as CreateContextMenus adds them. The separator before the insert
        /// background item and the two background items after it follow that item's visibility.
        /// </summary>
        private enum ContextMenuItemNames
        {
            Paste = 0,
            SeparatorVisibility = 5,
            SaveAs = 6,
            Options = 7
        }

        /// <summary>
        /// Dash and gap length, in canvas units, of a dashed straight line.
        /// </summary>
        private const double DASH_LENGTH = 10;

        /// <summary>
        /// True while an inserted object (image, text box, link, timestamp or poll) is placed but
        /// not yet finished.
        /// </summary>
        private bool ActiveInsertObject
        {
            get
            {
                return localTool.activeGraphic ||
                       localTool.activeRichText ||
                       localTool.activeHyperLink ||
                       localTool.activeTimeStamp ||
                       localTool.activeEmbeddedPoll;
            }
        }

        private void callSetTextBarVisible(bool toggle, bool showTab)
        {
            if (SetTextBarVisible != null)
                SetTextBarVisible(toggle, showTab);
        }

        /// <summary>
        /// Number of equal steps a dashed line from (x1, y1) to (x2, y2) is split into; 0 for a
        /// line shorter than one dash.
        /// </summary>
        private int GetNumDivisions(double x1, double y1, double x2, double y2)
        {
            double length = Math.Sqrt((x2 - x1) * (x2 - x1) + (y2 - y1) * (y2 - y1));
            return (int)(length / DASH_LENGTH);
        }

        #region Rubber band

        /// <summary>
        /// Shape tools, tables, answer boxes and the selection box draw by dragging a rubber band
        /// on a canvas that takes no ink.
        /// </summary>
        private void setupCanvasForRubberBand()
        {
            MyCanvas.EditingMode = InkCanvasEditingMode.None;
            MyCanvas.Cursor = Cursors.Cross;
            MyCanvas.UseCustomCursor = true;
            MyCanvas.RubberBand = true;
        }

        /// <summary>
        /// The first call starts the band at the press point (rbMousePoint) and the object the
        /// current tool draws; each call stretches both to pt. The mouse-up path finishes the
        /// object and removes the band.
        /// </summary>
        private void SetRubberBand(Point pt)
        {
            try
            {
                DPoint start = new DPoint((int)rbMousePoint.X, (int)rbMousePoint.Y);
                DPoint end = new DPoint((int)pt.X, (int)pt.Y);
                if (RubberBand == null)
                {
                    RubberBand = CreateRubberBandShape();
                    StartRubberBandObject(start);
                    MyCanvas.Children.Add(RubberBand);
                    bandAdorner = new RubberBandAdorner(RubberBand, localTool.DrawingThickness);
                    AdornerLayer layer = AdornerLayer.GetAdornerLayer(RubberBand);
                    if (layer != null)
                    {
                        // The pieces drop the band by removing it from the canvas; its adorner
                        // leaves the layer with it.
                        RubberBandAdorner adorner = bandAdorner;
                        layer.Add(adorner);
                        RubberBand.Unloaded += (s, e) => layer.Remove(adorner);
                    }
                }

                if (RubberBand is Line)
                {
                    Line line = (Line)RubberBand;
                    line.X1 = rbMousePoint.X;
                    line.Y1 = rbMousePoint.Y;
                    line.X2 = pt.X;
                    line.Y2 = pt.Y;
                }
                else
                {
                    InkCanvas.SetLeft(RubberBand, Math.Min(rbMousePoint.X, pt.X));
                    InkCanvas.SetTop(RubberBand, Math.Min(rbMousePoint.Y, pt.Y));
                    RubberBand.Width = Math.Abs(pt.X - rbMousePoint.X);
                    RubberBand.Height = Math.Abs(pt.Y - rbMousePoint.Y);
                }

                GraphicsObject o = RubberBandObject();
                if (o != null)
                {
                    o.ptStart = start;
                    o.ptEnd = end;
                }
                if (bandAdorner != null)
                    bandAdorner.InvalidateVisual();
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        private Shape CreateRubberBandShape()
        {
            Shape s;
            switch (localTool.currentTool)
            {
                case toolType.CircleTool:
                    s = new Ellipse();
                    break;
                case toolType.LineTool:
                case toolType.ArrowTool:
                case toolType.StraightLineTool:
                    s = new Line();
                    break;
                default:
                    s = new System.Windows.Shapes.Rectangle();
                    break;
            }
            s.Stroke = new SolidColorBrush(ColorConversion.ConvertFromDrawingColor(localTool.drawingColor));
            s.StrokeThickness = localTool.DrawingThickness;
            s.IsHitTestVisible = false;
            if (localTool.currentTool == toolType.SelectionBox ||
                (localTool.currentTool == toolType.StraightLineTool && straightLineType == LineType.Dashed))
            {
                s.StrokeDashArray = new DoubleCollection(new double[] { 2, 2 });
            }
            return s;
        }

        /// <summary>
        /// Creates the object of the current tool at the press point and marks it in progress.
        /// The selection box draws no object.
        /// </summary>
        private void StartRubberBandObject(DPoint start)
        {
            System.Drawing.Color color = localTool.drawingColor;
            int thickness = localTool.DrawingThickness;
            int uType = (int)m_UserType;
            switch (localTool.currentTool)
            {
                case toolType.CircleTool:
                    localTool.theCircle = new Circle(Guid.NewGuid(), uType, start, DEFAULT_WIDTH, DEFAULT_HEIGHT, color, thickness, 96f);
                    localTool.activeCircle = true;
                    break;
                case toolType.RectangleTool:
                    localTool.theRectangle = new NordeDor.ElviLio.Graphics.Rectangle(Guid.NewGuid(), uType, start, DEFAULT_WIDTH, DEFAULT_HEIGHT, color, thickness, 96f);
                    localTool.activeRectangle = true;
                    break;
                case toolType.LineTool:
                    localTool.theLine = new NordeDor.ElviLio.Graphics.Line(Guid.NewGuid(), uType, start, DEFAULT_WIDTH, DEFAULT_HEIGHT, color, thickness, 96f);
                    localTool.activeLine = true;
                    break;
                case toolType.StraightLineTool:
                    localTool.theStraightLine = new NordeDor.ElviLio.Graphics.Line(Guid.NewGuid(), uType, start, DEFAULT_WIDTH, DEFAULT_HEIGHT, color, thickness, 96f);
                    localTool.activeStraightLine = true;
                    break;
                case toolType.ArrowTool:
                    localTool.theArrow = new Arrow(Guid.NewGuid(), uType, start, DEFAULT_WIDTH, DEFAULT_HEIGHT, color, thickness, 96f);
                    localTool.activeArrow = true;
                    break;
                case toolType.TableTool:
                    localTool.theTable = new NordeDor.ElviLio.Graphics.Table(Guid.NewGuid(), uType, start, DEFAULT_WIDTH, DEFAULT_HEIGHT, color, thickness,
                        clsDrawingTool.TableRows, clsDrawingTool.TableCols, color == System.Drawing.Color.Purple, 96f);
                    localTool.activeTable = true;
                    break;
                case toolType.AnswerBoxTool:
                    localTool.theAnswerBox = new AnswerBox(Guid.NewGuid(), DEFAULT_WIDTH, DEFAULT_HEIGHT, start, color, 96f);
                    localTool.activeAnswerBox = true;
                    break;
            }
        }

        private GraphicsObject RubberBandObject()
        {
            switch (localTool.currentTool)
            {
                case toolType.CircleTool: return localTool.theCircle;
                case toolType.RectangleTool: return localTool.theRectangle;
                case toolType.LineTool: return localTool.theLine;
                case toolType.StraightLineTool: return localTool.theStraightLine;
                case toolType.ArrowTool: return localTool.theArrow;
                case toolType.TableTool: return localTool.theTable;
                case toolType.AnswerBoxTool: return localTool.theAnswerBox;
                default: return null;
            }
        }

        #endregion

        #region Tools

        /// <summary>
        /// The instructor's pointer: the canvas takes no ink and the pointer timer sends the
        /// position while the mouse moves.
        /// </summary>
        private void selectPointerTool()
        {
            localTool.activePointer = true;
            MyCanvas.EditingMode = InkCanvasEditingMode.None;
            MyCanvas.Cursor = Cursors.Hand;
            MyCanvas.UseCustomCursor = true;
            timPointer.Start();
        }

        private void selectLineTool()
        {
            selectShapeTool();
        }

        private void selectArrowTool()
        {
            selectShapeTool();
        }

        private void selectTableTool()
        {
            selectShapeTool();
        }

        /// <summary>
        /// Same drawing attributes as the circle and rectangle tools.
        /// </summary>
        private void selectShapeTool()
        {
            try
            {
                DrawingAttributes d = MyCanvas.DefaultDrawingAttributes;
                d.Color = ColorConversion.ConvertFromDrawingColor(localTool.drawingColor);
                d.Height = localTool.DrawingThickness;
                d.Width = localTool.DrawingThickness;
                d.FitToCurve = true;
                d.IsHighlighter = false;
                d.IgnorePressure = true;
                d.StylusTip = StylusTip.Rectangle;
                MyCanvas.DefaultDrawingAttributes = d;
                setupCanvasForRubberBand();
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        #endregion
    }
}

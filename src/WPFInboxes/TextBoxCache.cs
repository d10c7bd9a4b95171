/*
 * Keeps a pool of rich text boxes for each thread, so a UI thread can reuse boxes built on its own
 * dispatcher. It also defines a timestamp text element and a holder for drawing-tool settings. A
 * thread must call RegisterThread before GetTextBox and ReturnTextBox will pool anything for it,
 * and UnregisterThread drops its pool. Threads that are not registered always get a new box, and
 * boxes they return are dropped. clsDrawingTool holds the current tool, colors and thicknesses,
 * and fires a parameterless event when the tool, drawing color or either thickness is set through
 * its public setters.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using NordeDor.Common;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// Cache for RTF textboxes since they are expensive to create
    /// </summary>
    public static class TextBoxCache
    {
        /// <summary>
        /// Most boxes held in one thread's queue; ReturnTextBox drops a box when the queue already
        /// holds 100.
        /// </summary>
        const int CACHELIMIT = 100;

        /// <summary>
        /// Kept index-aligned with m_Threads: the queue at position i belongs to the thread id at
        /// position i. Both lists are changed only inside lock (m_Threads), which guards them
        /// together.
        /// </summary>
        private static List<Queue<NordeDorRichTextBox>> m_queues = new List<Queue<NordeDorRichTextBox>>();
        private static List<int> m_Threads = new List<int>();

        public static void RegisterThread()
        {
            int managedThreadId = System.Threading.Thread.CurrentThread.ManagedThreadId;
            
            lock (m_Threads)
            {
                // Registering twice from the same thread does nothing, so each thread id owns at
                // most one queue.
                if (!m_Threads.Contains(managedThreadId))
                {
                    Log.WriteFormatted("TextBoxCache", "Registering thread");
                    m_Threads.Add(managedThreadId);
                    m_queues.Add(new Queue<NordeDorRichTextBox>());
                }
            }
        }

        public static void UnregisterThread()
        {
            int managedThreadId = System.Threading.Thread.CurrentThread.ManagedThreadId;

            Log.WriteFormatted("TextBoxCache", "Unregistering thread");

            lock (m_Threads)
            {
                int index = m_Threads.IndexOf(managedThreadId);
                if (index >= 0)
                {
                    // Both lists are removed at the same index so they stay aligned. For example,
                    // with threads 7 and 9 at positions 0 and 1, removing 7 moves 9 and its queue
                    // together to position 0.
                    m_Threads.RemoveAt(index);
                    // Only the queue's references are dropped; the pooled boxes get no cleanup
                    // call here.
                    m_queues[index].Clear();
                    m_queues.RemoveAt(index);

                    Log.WriteFormatted("TextBoxCache", "Thread unregistered");
                }
            }
        }
        
        public static NordeDorRichTextBox GetTextBox()
        {
            int managedThreadId = System.Threading.Thread.CurrentThread.ManagedThreadId;
            lock (m_Threads)
            {
                // Returns -1 for a thread that never registered, which skips the pool and falls
                // through to a new box.
                int index = m_Threads.IndexOf(managedThreadId);

                if (index >= 0)
                {
                    Queue<NordeDorRichTextBox> queue = m_queues[index];

                    if (queue.Count > 0)
                    {
                        NordeDorRichTextBox box = queue.Dequeue();

                        // A WPF object can only be used on its dispatcher's thread, so a pooled
                        // box is handed out only if it belongs to the calling thread.
                        if (box.Dispatcher.CheckAccess())
                        {
                            // Undoes the cleanup done before pooling, so the box is ready for use
                            // again.
                            box.ReviveFromCleanup();
                            return box;
                        }
                        else
                        {
                            try
                            {
                                // A box from another dispatcher is neither returned nor queued
                                // again, so it leaves the pool; a new box is built below.
                                Log.WriteError(string.Format("Cached textbox came from a different thread ({0}) than current thread", box.Dispatcher.Thread.ManagedThreadId));
                            }
                            catch (Exception ex)
                            {
                                Log.WriteException(ex);
                            }
                        }
                    }
                }
            }

            // Reached when the thread is not registered, its queue is empty, or the dequeued box
            // belongs to another dispatcher.
            return new NordeDorRichTextBox();
        }

        /// <summary>
        /// Pools the box for the calling thread only. The box should have been made on that thread,
        /// since GetTextBox later discards boxes from other dispatchers.
        /// </summary>
        public static void ReturnTextBox(NordeDorRichTextBox textBox)
        {
            int managedThreadId = System.Threading.Thread.CurrentThread.ManagedThreadId;
            lock (m_Threads)
            {
                int index = m_Threads.IndexOf(managedThreadId);

                if (index >= 0)
                {
                    Queue<NordeDorRichTextBox> queue = m_queues[index];
                    // At 100 queued boxes, further returns are not stored and are left to the
                    // garbage collector.
                    if (queue.Count < CACHELIMIT)
                        queue.Enqueue(textBox);
                }
            }
        }
    }

    /// <summary>
    /// Class to deal with TimeStamps in the Inbox.
    /// </summary>
    public partial class WPFTimeStamp : System.Windows.Controls.TextBlock, INordeDorControl
    {
        NordeDor.ElviLio.Enums.ObjectUserType m_UserType = NordeDor.ElviLio.Enums.ObjectUserType.Anonymous;
        bool b_selectable = false;
        bool b_removable = true;
        System.Guid m_UniqueID;
        
        public WPFTimeStamp(System.Guid uid)
        {
            m_UniqueID = uid;
            InitializeComponent();

            // Uses 18-point text on primary screens at most 480 pixels tall and 14 otherwise. If
            // no primary screen is reported, it takes 14.
            if (System.Windows.Forms.Screen.PrimaryScreen != null && System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height <= 480)
                FontSize = 18;
            else
                FontSize = 14;

            SizeChanged += new SizeChangedEventHandler(WPFTimeStamp_SizeChanged);

        }

        /// <summary>
        /// Returning null gives the timestamp no automation peer, so UI automation clients do not
        /// see it as an element.
        /// </summary>
        protected override System.Windows.Automation.Peers.AutomationPeer OnCreateAutomationPeer()
        {
            return null;
        }

        public event EventHandler DySizeChanged;
        void WPFTimeStamp_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Setting Width and Height to NaN puts WPF back on automatic sizing, so the block
            // keeps growing and shrinking with its text after any fixed size was applied.
            if (Width != double.NaN)
                Width = double.NaN;
            if (Height != double.NaN)
                Height = double.NaN;

            // Passes on the layout's new size to listeners, wrapped in DySizeChangedEventArgs.
            if (DySizeChanged != null)
                DySizeChanged(this, new DySizeChangedEventArgs(e.NewSize));
        }

        public string DisplayCaption
        {
            get
            {
                return MyRun.Text;
            }
            set
            {
                MyRun.Text = value;
            }
        }

        public System.Windows.Media.Color TextColor
        {
            get
            {
                // Only a solid brush has one color; any other brush, such as a gradient, reads as
                // Blue.
                if (Foreground is System.Windows.Media.SolidColorBrush)
                {
                    return ((System.Windows.Media.SolidColorBrush)Foreground).Color;
                }
                else
                {
                    return System.Windows.Media.Colors.Blue;
                }
            }
            set
            {
                // Setting a color always replaces Foreground with a new solid brush.
                this.Foreground = new System.Windows.Media.SolidColorBrush(value);
            }
        }

        public System.Guid UniqueID
        {
            get
            {
                return m_UniqueID;
            }
            set
            {
                m_UniqueID = value;
            }
        }

        public NordeDor.ElviLio.Enums.ObjectUserType UserType
        {
            get
            {
                return m_UserType;
            }
            set
            {
                m_UserType = value;
            }
        }

        /// <summary>
        /// Whether or not this object can be removed by a keyboard press of the deletekey.
        /// </summary>
        public bool Removable
        {
            get
            {
                return b_removable;
            }
            set
            {
                b_removable = value;
            }
        }

        /// <summary>
        /// Whether or not we can move this object arround the surface
        /// </summary>
        public bool Selectable
        {
            get
            {
                return b_selectable;
            }
            set
            {
                b_selectable = value;
            }
        }

        /// <summary>
        /// Nothing to release; present to meet INordeDorControl.
        /// </summary>
        public void CleanUpForDisposal()
        {

        }
    }

    /// <summary>
    /// Class holds all the settings for the clsDraw Panel
    /// </summary>
    public class clsDrawingTool
    {
        public delegate void toolChangedEventHandler();
        public event toolChangedEventHandler toolChanged;

        public delegate void colorChangedEventHandler();
        public event colorChangedEventHandler colorChanged;

        public delegate void thicknessChangedEventHandler();
        public event thicknessChangedEventHandler thicknessChanged;

        public delegate void highlighterThicknessChangedEventHandler();
        public event highlighterThicknessChangedEventHandler highlighterThicknessChanged;

        /// <summary>
        /// Backing fields for the properties below; their starting values are the defaults a new
        /// instance hands out.
        /// </summary>
        System.Drawing.Color _HighlighterColor = System.Drawing.Color.Yellow;
        int _FontSize = 22;
        System.Drawing.Color _DrawingColor = System.Drawing.Color.Black;

        toolType _lastUsedTool = toolType.PenTool;
        int _DrawingThickness = 4;
        int _HighlighterThickness = 30;

        /// <summary>
        /// Typically means this is the last mouse-drag drawing tool used by the user
        /// </summary>
        public toolType PreferredSelectionTool = toolType.SelectionBox;

        toolType _currentTool = toolType.PenTool;
        int _Zoom;
        int _LastPanelPointered;

        public toolType nonPaletteTool;

        /// <summary>
        /// Static, so the table size is shared by every clsDrawingTool instance.
        /// </summary>
        public static int TableRows = 3;
        public static int TableCols = 3;

        /// <summary>
        /// string representing the palette file name and path
        /// </summary>
        public static string PalettePathAndFile;
        internal NordeDor.ElviLio.Graphics.DelObj theDelObj = null;
        internal NordeDor.ElviLio.Graphics.Circle theCircle = null;
        internal NordeDor.ElviLio.Graphics.Line theLine = null;
        internal NordeDor.ElviLio.Graphics.Line theStraightLine = null;
        internal NordeDor.ElviLio.Graphics.Rectangle theRectangle = null;
        internal NordeDor.ElviLio.Graphics.Arrow theArrow = null;
        internal NordeDor.ElviLio.Graphics.RichText theRichText = null;
        internal NordeDor.ElviLio.Graphics.Table theTable = null;
        internal NordeDor.ElviLio.Graphics.AnswerBox theAnswerBox = null;
        internal NordeDor.ElviLio.Commands.Pointer thePointer = null;
        internal NordeDor.ElviLio.Graphics.Image theImage = null;
        internal NordeDor.ElviLio.Graphics.Link theHyperLink = null;
        internal NordeDor.ElviLio.Graphics.TimeStamp theTimeStamp = null;
        internal NordeDor.ElviLio.Graphics.NordeDorEmbeddedPoll theEmbeddedPoll = null;
        /// <summary>
        /// The only tool object built up front; the other graphic tool objects start as null.
        /// </summary>
        internal NordeDor.ElviLio.Graphics.WebPanel theWebPanel = new NordeDor.ElviLio.Graphics.WebPanel();

        public bool activeCircle = false;
        public bool activeLine = false;
        public bool activeRectangle = false;
        public bool activeArrow;
        public bool activePen = false;
        public bool activeText = false;
        public bool activeRichText = false;
        public bool activeDelObj = false;
        public bool activeTable = false;
        public bool activeAnswerBox = false;
        public bool activeStraightLine;
        public bool activePointer = false;
        public bool activeReplay = false;
        public bool activeWebPanel = false;
        public bool activeHyperLink = false;
        /// <summary>
        /// Static, unlike the other active flags, so it is shared by all instances.
        /// </summary>
        public static bool activePalette = false;
        public bool activeGraphic = false;
        public bool activeTimeStamp = false;
        public bool activeTextMode = false;
        public bool activeEmbeddedPoll = false;
        public bool activePasteorDrop;
        public System.Windows.UIElement theActiveElement;
        public int FontSize
        {
            get
            {
                return _FontSize;
            }
            set
            {
                _FontSize = value;
            }
        }
        public int Zoom
        {
            get
            {
                return _Zoom;
            }
            set
            {
                _Zoom = value;
            }
        }

        /// <summary>
        /// Reads the same value as PixelThickness, but there is no setter, so internal readers
        /// never fire thicknessChanged.
        /// </summary>
        internal int DrawingThickness
        {
            get
            {
                return _DrawingThickness;
            }
        }

        public int PixelThickness
        {
            get
            {
                return _DrawingThickness;
            }
            set
            {
                // Stores the thickness and then fires thicknessChanged every time, even when the
                // value is unchanged.
                _DrawingThickness = value;
                if (thicknessChanged != null)
                    thicknessChanged();
            }
        }

        public int PixelHighLighterThickness
        {
            get
            {
                return _HighlighterThickness;
            }
            set
            {
                // Shares its field with HighlighterThickness; setting here fires
                // highlighterThicknessChanged every time.
                _HighlighterThickness = value;
                if (highlighterThicknessChanged != null)
                    highlighterThicknessChanged();
            }
        }
        internal int HighlighterThickness
        {
            get
            {
                return _HighlighterThickness;
            }
        }

        public int LastPanelPointered
        {
            get
            {
                return _LastPanelPointered;
            }
            set
            {
                _LastPanelPointered = value;
            }
        }

        public toolType currentTool
        {
            get
            {
                return _currentTool;
            }
            set
            {
                // The outgoing tool is saved first, so lastUsedTool always holds the previous
                // tool. Setting the same tool twice makes lastUsedTool equal to the current tool.
                _lastUsedTool = _currentTool;
                _currentTool = value;
                if (toolChanged != null)
                    toolChanged();
            }
        }

        internal toolType lastUsedTool
        {
            get
            {
                return _lastUsedTool;
            }
        }

        public System.Drawing.Color drawingColor
        {
            get
            {
                return _DrawingColor;
            }
            set
            {
                // Fires colorChanged after storing the color, every time it is set.
                _DrawingColor = value;
                if (colorChanged != null)
                    colorChanged();
            }
        }

        public System.Drawing.Color HighlightColor
        {
            get
            {
                return _HighlighterColor;
            }
            set
            {
                // Unlike drawingColor, setting the highlighter color fires no event.
                _HighlighterColor = value;
            }
        }
        // forces a changed event to be fired and the HUD to update its' tool display icon
        public void ForceToolChanged()
        {
            // Goes through the currentTool setter, so toolChanged fires, and the tool in use
            // before the call becomes lastUsedTool.
            currentTool = toolType.SelectionTool;
        }
    }
}

/*
 * Shows a poll's question and answers as a user control with launch, edit and zoom buttons, and
 * reports changes back to its host through events and change flags. The constructor applies the
 * poll, font size, width, user type and colour. Each Loaded event rebuilds the adorner over the
 * launch button and attaches the mouse handlers. The mouse handlers capture the mouse over the
 * control except when the pointer is on the enabled launch button (StealHitTest), so that the
 * button gets the input. DoNotBypass is pushed to every adorner and decides whether a launch click
 * or stylus tap is handled here or left to bubble on. ResizeToFitContent widens the control and
 * then shrinks its font until the content fits a 1024 by 768 area.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Controls;
using System.Windows.Documents;
using Ink = System.Windows.Ink;
using NordeDor.Common;
using NordeDor.ElviLio.WPFUtilities;
using System.Xml.Serialization;
using NordeDor.ElviLio.Enums;

namespace NordeDor.ElviLio.Controls
{
   /// <summary>
   /// Interaction logic for EmbeddedPoll.xaml
   /// </summary>
   public partial class EmbeddedPoll : UserControl, INordeDorControl, IBypassable
   {
       #region member and init
      /// <summary>
      /// Raised only by forwarding requests from the launch-button adorners, through
      /// baBtn_RequestBlockDynamicRenderer.
      /// </summary>
      public event RequestBlockDynamicRendererDelegate RequestBlockDynamicRenderer;
      public delegate void RequestBlockDynamicRendererDelegate(bool doBlock);

      // If the handler sets Cancelled to true, the edited poll is discarded
      // and the displayed poll is left unchanged.
      public delegate void EditPollDelegate(ref NordeDor.ElviLio.DPoll poll, ref bool Cancelled);

      /// <summary>
      /// Handlers receive a copy of the displayed poll, so nothing they change reaches m_poll.
      /// </summary>
      public delegate void LaunchPollDelegate(NordeDor.ElviLio.DPoll poll);
      public event LaunchPollDelegate LaunchPollRequested;
      public event EditPollDelegate EditPollRequested;
      public event EventHandler DySizeChanged;

      /// <summary>
      /// Starts at 0, so the first TextFontSize assignment with any non-zero value always applies
      /// the size to both text blocks.
      /// </summary>
      private int i_TextFontSize;
      /// <summary>
      /// The ColorChanged, TextFontSizeChanged and PollChanged flags are set to true here but never
      /// reset to false here; only their public setters clear them.
      /// </summary>
      private bool b_ColorChanged;
      private bool b_TextFontSizeChanged;
      private bool b_PollChanged;

      /// <summary>
      /// Starts as an empty poll, and the Poll setter ignores null, so m_poll is never null.
      /// </summary>
      private NordeDor.ElviLio.DPoll m_poll = new ElviLio.DPoll();
      private Guid g_UniqueID;
      private ObjectUserType m_UserType;

      private bool b_Removable = true;
      private bool b_selectable = true;
      private bool b_ShowButtons = true;

      private bool b_LaunchAllowed = true;
      private bool b_EditAllowed = true;
      private bool b_FontChangeAllowed = true;

      /// <summary>
      /// Holds every adorner this control has created, so a later Loaded event can detach and
      /// remove them before it makes new ones.
      /// </summary>
      private List<BypassAdorner> m_Adorners = new List<BypassAdorner>();
      private bool m_DoNotBypass = false;

      /// <summary>
      /// While true, StealHitTest returns false, so the launch button neither keeps the mouse
      /// uncaptured nor launches on a stylus tap.
      /// </summary>
      private bool m_Covered;

      public EmbeddedPoll()
      {
         InitializeComponent();
         SizeChanged += new SizeChangedEventHandler(EmbeddedPoll_SizeChanged);
         Loaded += new RoutedEventHandler(EmbeddedPoll_Loaded);
      }

      /// <summary>
      /// A null dpoll keeps the empty default poll. Color is set last and compares against the
      /// current foreground, so the brush is replaced only when the colour differs.
      /// </summary>
      public EmbeddedPoll(NordeDor.ElviLio.DPoll dpoll, Guid uniqueid, ObjectUserType userType, int textfontsize, int pollwidth, System.Windows.Media.Color textColor)
         : this()
      {
         if (dpoll != null)
            Poll = dpoll;
         g_UniqueID = uniqueid;
         TextFontSize = textfontsize;
         pollWidth = pollwidth;
         UserType = userType;
         Color = textColor;
      }

      /// <summary>
      /// Loaded can fire each time the control re-enters the visual tree. Old adorners are
      /// therefore unsubscribed and removed first, and each mouse handler is removed before it is
      /// added, so every handler stays attached exactly once.
      /// </summary>
      private void EmbeddedPoll_Loaded(object sender, RoutedEventArgs e)
      {
         foreach (BypassAdorner oldBtn in m_Adorners)
         {
            // Each old adorner is set to DoNotBypass before it is dropped from its layer and from
            // the list.
            oldBtn.DoNotBypass = true;
            oldBtn.RequestBlockDynamicRenderer -= new BypassAdorner.RequestBlockDynamicRendererDelegate(baBtn_RequestBlockDynamicRenderer);
            // An adorner's visual parent is its adorner layer; an adorner that is already detached
            // has none and is skipped.
            AdornerLayer oldLayer = VisualTreeHelper.GetParent(oldBtn) as AdornerLayer;
            if (oldLayer != null)
               oldLayer.Remove(oldBtn);
         }
         m_Adorners.Clear();
         CreateButtonAdorner(btnLaunch);
         MouseEnter -= new MouseEventHandler(On_MouseEnter);
         MouseLeave -= new MouseEventHandler(On_MouseLeave);
         MouseMove -= new MouseEventHandler(On_MouseMove);
         PreviewMouseLeftButtonDown -= new MouseButtonEventHandler(On_PreviewMouseLeftButtonDown);
         MouseEnter += new MouseEventHandler(On_MouseEnter);
         MouseLeave += new MouseEventHandler(On_MouseLeave);
         MouseMove += new MouseEventHandler(On_MouseMove);
         PreviewMouseLeftButtonDown += new MouseButtonEventHandler(On_PreviewMouseLeftButtonDown);
      }
      /// <summary>
      /// The adorner is added to m_Adorners before it is added to the layer, so the next Loaded
      /// event still cleans it up even if adding it to the layer throws. Any exception is logged
      /// and not rethrown.
      /// </summary>
      private void CreateButtonAdorner(UIElement btn)
      {
         try
         {
            AdornerLayer btnlayer = AdornerLayer.GetAdornerLayer(btn);
            BypassAdorner baBtn = new BypassAdorner(btn);
            // A new adorner takes the control's current DoNotBypass value.
            baBtn.DoNotBypass = m_DoNotBypass;

            baBtn.RequestBlockDynamicRenderer += new BypassAdorner.RequestBlockDynamicRendererDelegate(baBtn_RequestBlockDynamicRenderer);
            m_Adorners.Add(baBtn);
            btnlayer.Add(baBtn);
         }
         catch (Exception e) { NordeDor.Common.Log.WriteException(e); }
      }
      private void baBtn_RequestBlockDynamicRenderer(bool doBlock)
      {
         if (RequestBlockDynamicRenderer != null)
            RequestBlockDynamicRenderer(doBlock);
      }

      private void EmbeddedPoll_SizeChanged(object sender, SizeChangedEventArgs e)
      {

         // In order for the IA to be able to control the PollControl's size (i.e. updatePollControlSizeBasedOnIATildeContent, whatever), these checks are necessary.
         if (!this.Height.Equals(Double.NaN))
            this.Height = Double.NaN;

         if (!txtQuestion.Height.Equals(Double.NaN))
            txtQuestion.Height = Double.NaN;

         if (!txtAnswers.Height.Equals(Double.NaN))
            txtAnswers.Height = Double.NaN;

         // Raised after the heights are reset, with DySizeChangedEventArgs carrying the new size.
         if (DySizeChanged != null)
            DySizeChanged(this, new DySizeChangedEventArgs(e.NewSize));
      }
      #endregion

      #region public interface
      public int pollWidth
      {
         get
         {
            // Truncates the double Width to an int, so a width of 299.8 reads back as 299.
            return (int)this.Width;
         }
         set
         {
            this.Width = value;
         }
      }

      public String Question { 
         get { 
            return m_poll.Question;
         }
         set {
            // Changes the current poll object in place and refreshes the text, but does not set
            // PollChanged.
            m_poll.Question = value;
            UpdateTextBoxes();
         }
      }

      public String AnswersString
      {
         get
         {
            return m_poll.GetMCAnswersString();
         }
      }

      [XmlIgnore]
      public DPoll Poll {
         get {
            return m_poll;
         }
         // Null is ignored, and a poll equal to the current one by DPoll.Equals is a no-op. Only a
         // different poll replaces the reference, sets PollChanged and refreshes the text.
         set {
            if (value == null)
               return;
            if (!m_poll.Equals(value))
            {
               m_poll = value;
               PollChanged = true;
               UpdateTextBoxes();
            }
         }
      }

      /// <summary>
      /// An empty question hides the question block and always puts the PossibleAnswers header
      /// above the answers. A non-empty question is shown, and the header appears only when the
      /// poll has no custom answers. For example, an empty question with custom answers still gets
      /// the header.
      /// </summary>
      private void UpdateTextBoxes()
      {
         txtQuestion.Text = m_poll.Question;
         if (txtQuestion.Text.Equals(""))
         {
            txtQuestion.Visibility = Visibility.Collapsed;
            txtAnswers.Text = String.Format("{0}:\n", Properties.Resources.PossibleAnswers) + m_poll.GetDisplayAnswerString();
         }
         else
         {
            txtQuestion.Visibility = Visibility.Visible;
            if(!m_poll.HasCustomAnswers)
            txtAnswers.Text = String.Format("{0}:\n", Properties.Resources.PossibleAnswers);
            else
            txtAnswers.Text = string.Empty;
            txtAnswers.Text += m_poll.GetDisplayAnswerString();
         }
      }

      public int TextFontSize
      {
         get
         {
            return i_TextFontSize;
         }
         set
         {
            // Runs only on a real change. Both blocks and the control go back to automatic height
            // so they can re-measure at the new size. The answers' left indent is derived from the
            // font size through FlowDocumentHelper.ToWPFFont, so the indent grows and shrinks with
            // the text.
            if (value != i_TextFontSize)
            {
               i_TextFontSize = value;
               double fontSize = (double)i_TextFontSize;
               txtQuestion.FontSize = fontSize;
               txtAnswers.FontSize = fontSize;

               if (!txtQuestion.Height.Equals(Double.NaN))
                  txtQuestion.Height = Double.NaN;
               if (!txtAnswers.Height.Equals(Double.NaN))
                  txtAnswers.Height = Double.NaN;
               if (!this.Height.Equals(Double.NaN))
                  this.Height = Double.NaN;

               Thickness m = txtAnswers.Margin;
               m.Left = FlowDocumentHelper.ToWPFFont(fontSize);
               txtAnswers.Margin = m;
            }
         }
      }
      public System.Windows.Media.Color Color
      {
         get
         {
            // Casts the question foreground to SolidColorBrush; the setter only ever assigns that
            // brush type.
            return ((SolidColorBrush)txtQuestion.Foreground).Color;
         }
         set
         {
            if (Color != value)
            {
               SolidColorBrush colorBrush = new SolidColorBrush(value);
               // A frozen brush can no longer change, which lets WPF share it between both text
               // blocks without tracking changes.
               if(colorBrush.CanFreeze)
                  colorBrush.Freeze();
               txtQuestion.Foreground = colorBrush;
               txtAnswers.Foreground = colorBrush;
               ColorChanged = true;
            }
         }
      }

      public bool ColorChanged
      {
         get
         {
            return b_ColorChanged;
         }
         set
         {
            b_ColorChanged = value;
         }
      }

      public bool TextFontSizeChanged
      {
         get
         {
            return b_TextFontSizeChanged;
         }
         set
         {
            b_TextFontSizeChanged = value;
         }
      }

      public bool PollChanged
      {
         get
         {
            return b_PollChanged;
         }
         set
         {
            b_PollChanged = value;
         }
      }

      public Guid UniqueID
      {
         get
         {
            return g_UniqueID;
         }
         set
         {
            g_UniqueID = value;
         }
      }

      public ObjectUserType UserType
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

      public bool Removable
      {
         get
         {
            return b_Removable;
         }
         set
         {
            b_Removable = value;
         }
      }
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
      public void CleanUpForDisposal()
      {
      }


      #region LaunchPoll
      private void btnLaunch_Click(object sender, RoutedEventArgs e)
      {
         // When DoNotBypass is set, the click stays unhandled so the routed event continues to its
         // other handlers.
         if (!DoNotBypass)
         {
            e.Handled = true;
            LaunchPoll();
         }
         else
         {
            e.Handled = false;
         }
      }
      private void LaunchPoll()
      {
         if (LaunchPollRequested != null)
         {
            // Launches a copy, so the launch handler cannot alter the poll shown here.
            NordeDor.ElviLio.DPoll newpoll = m_poll.Copy();
            LaunchPollRequested(newpoll);
         }
      }
      #endregion
      #region EditPoll
      private void btnEdit_Click(object sender, RoutedEventArgs e)
      {
         EditPoll();
      }
      /// <summary>
      /// The handler edits a copy. A cancelled edit leaves the shown poll untouched. Otherwise
      /// PollChanged is set even when the edited poll equals the old one, because the Poll setter
      /// skips equal polls.
      /// </summary>
      public void EditPoll()
      {
         if (EditPollRequested != null)
         {
            NordeDor.ElviLio.DPoll poll = Poll.Copy();

            bool editcancelled = false;
            EditPollRequested(ref poll, ref editcancelled);
            if (!editcancelled)
            {
               Poll = poll;
               b_PollChanged = true;
            }
         }
      }
      #endregion
      #region ZoomInAndOut
      private void btnZoomIn_Click(object sender, RoutedEventArgs e)
      {
         ZoomIn();
      }

      /// <summary>
      /// Font grows by 2 and width by a fifth. For example, 20 pt at width 300 becomes 22 pt at
      /// width 360.
      /// </summary>
      private void ZoomIn()
      {
         TextFontSize = TextFontSize + 2;
         this.Width += ((2.0 * this.Width) / 10.0);
      }

      private void btnZoomOut_Click(object sender, RoutedEventArgs e)
      {
         ZoomOut();
      }

      private void ZoomOut()
      {
         // Stops at sizes of 2 or less, so the font never reaches 0 or below.
         if (TextFontSize - 2 <= 0)
            return;
         TextFontSize = TextFontSize - 2;
         // Width shrinks by a fifth of its current value, so a zoom in and then a zoom out does
         // not restore it: 300 becomes 360, then 288.
         this.Width -= ((2.0 * this.Width) / 10.0);
      }
      #endregion
      #region configure buttons
      public bool ShowButtons
      {
         get
         {
            return b_ShowButtons;
         }
         set
         {
            // Showing the buttons reserves a 48-unit bottom margin on the text border so the text
            // does not run under the button bar; hiding them clears the margin.
            if (b_ShowButtons != value)
            {
               b_ShowButtons = value;
               if (b_ShowButtons)
               {
                  brdButtons.Visibility = Visibility.Visible;
                  brdText.Margin = new Thickness(0, 0, 0, 48); //Warning: using hardcoded values. Reference values only used for WPF recalculation
               }
               else
               {
                  brdButtons.Visibility = Visibility.Collapsed;
                  brdText.Margin = new Thickness();
               }
            }
         }
      }

      public bool LaunchAllowed
      {
         get
         {
            return b_LaunchAllowed;
         }
         set
         {
            if (b_LaunchAllowed != value)
            {
               b_LaunchAllowed = value;
               // Launch rules depend on btnLaunch.IsEnabled, because CheckButton ignores a
               // disabled button. LaunchButtonEnabled changes IsEnabled without updating
               // b_LaunchAllowed.
               btnLaunch.IsEnabled = b_LaunchAllowed;
            }
         }
      }
      public bool EditAllowed
      {
         get
         {
            return b_EditAllowed;
         }
         set
         {
            // EditAllowed and FontChangeAllowed only store their value; nothing here reads them.
            if (b_EditAllowed != value)
            {
               b_EditAllowed = value;
            }
         }
      }
      public bool FontChangeAllowed
      {
         get
         {
            return b_FontChangeAllowed;
         }
         set
         {
            if (b_FontChangeAllowed != value)
            {
               b_FontChangeAllowed = value;
            }
         }
      }
      #endregion

      void On_MouseEnter(object sender, MouseEventArgs e)
      {
         // Capturing keeps mouse events coming to this control even outside its area. Over the
         // enabled launch button the mouse is left free so the button gets the click.
         if (!StealHitTest(e))
            this.CaptureMouse();
      }
      void On_MouseLeave(object sender, MouseEventArgs e)
      {
         this.ReleaseMouseCapture();
      }
      void On_MouseMove(object sender, MouseEventArgs e)
      {
         Rect bounds = GetBounds(this);

         // Capture is released only when no mouse button is held and the pointer is outside the
         // control's own size and not over the launch button, so a drag that leaves the control
         // keeps its capture.
         if (e.LeftButton == MouseButtonState.Released &&
             e.RightButton == MouseButtonState.Released &&
             e.MiddleButton == MouseButtonState.Released &&
             !bounds.Contains(e.GetPosition(this)) &&
             !StealHitTest(e))
         {
            if (this.IsMouseCaptured)
               this.ReleaseMouseCapture();
            if (this.IsStylusCaptured)
               this.ReleaseStylusCapture();
         }
         // Over the launch button the capture is always released, even while a button is held.
         if (StealHitTest(e))
         {
            this.ReleaseMouseCapture();
         }
      }
      void On_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
      {
         if (!StealHitTest(e))
            this.CaptureMouse();
      }


      public bool DoNotBypass {
         get
         {
            return m_DoNotBypass;
         }
         set
         {
            // The new value goes to every adorner. A hidden cursor over the launch button signals
            // that it will not launch in this mode.
            if (value != m_DoNotBypass)
            {
               m_DoNotBypass = value;
               foreach (BypassAdorner baBtn in m_Adorners)
                  baBtn.DoNotBypass = m_DoNotBypass;

               if (m_DoNotBypass)
               {
                  btnLaunch.Cursor = Cursors.None;
               }
               else
               {
                  btnLaunch.Cursor = Cursors.Arrow;
               }
            }
         }
      }

      /// <summary>
      /// A stylus tap launches the poll only when bypassing is active, the control is not Covered
      /// and the tap falls inside the enabled launch button.
      /// </summary>
      public void DoPreviewStylusClick(StylusEventArgs e)
      {
         if (!DoNotBypass)
         {
            if (StealHitTest(e))
            {
               LaunchPoll();
               e.Handled = true;
            }
         }
         else
         {
            e.Handled = false;
         }
      }
      public bool Covered
      {
         get
         {
            return m_Covered;
         }
         set
         {
            m_Covered = value;
         }
      }
      public bool StealHitTest(InputEventArgs e)
      {
         if (Covered)
            return false;

         return CheckButton(e, btnLaunch);
      }

      /// <summary>
      /// The position is taken relative to the button itself, so the bounds start at (0,0) with the
      /// button's actual size. Any input other than stylus or mouse, such as keyboard, returns
      /// false.
      /// </summary>
      private bool CheckButton(InputEventArgs e, UIElement btn)
      {
         Point position = new Point();
         if (e is StylusEventArgs)
         {
            StylusEventArgs stylusArgs = e as StylusEventArgs;
            position = stylusArgs.GetPosition(btn);

            Rect bounds = GetBounds(btn);
            return bounds.Contains(position) && btn.IsEnabled;
         }
         else if (e is MouseEventArgs)
         {
            MouseEventArgs mouseArgs = e as MouseEventArgs;
            position = mouseArgs.GetPosition(btn);

            return GetBounds(btn).Contains(position) && btn.IsEnabled;
         }
         return false;
      }

      private Rect GetBounds(UIElement ui)
      {
         // Uses the actual rendered width and height rather than the requested Width and Height,
         // which may be NaN.
         return new Rect(0,
                         0,
                         (double)ui.GetValue(FrameworkElement.ActualWidthProperty),
                         (double)ui.GetValue(FrameworkElement.ActualHeightProperty)
                  );
      }

      public void LaunchButtonEnabled(bool isEnabled)
      {
         btnLaunch.IsEnabled = isEnabled;
      }

      /// <summary>
      /// Each limit check adds the control's canvas Top or Left offset plus 12. While the content
      /// is too tall and the control is not yet too wide, the width grows in steps of 10 so the
      /// text wraps onto fewer lines. After that, the font steps down through the table.
      /// </summary>
      public void ResizeToFitContent()
      {
         while (isTooTall(GetContentHeight()  + (double)GetValue(InkCanvas.TopProperty) + 12) &&
                !isTooWide(this.ActualWidth + (double)GetValue(InkCanvas.LeftProperty) + 12))
         {
            this.Width += 10;
            System.Console.WriteLine(GetValue(InkCanvas.TopProperty));
            System.Console.WriteLine(GetValue(InkCanvas.LeftProperty));
         }

         int[] fontsizes = { 72, 48, 36, 28, 26, 24, 22, 20, 18, 16, 14, 12, 11, 10, 8 };
         while (isTooTall(GetContentHeight() + (double)GetValue(InkCanvas.TopProperty) + 12) && !isTooSmall(this.TextFontSize))
         {
            // Counts the table entries that are not smaller than the current size, which lands on
            // the next smaller size. At 24 pt, six entries (72 to 24) are counted, so the new size
            // is fontsizes[6] = 22. At 8 pt or below the count reaches 15 and the loop ends.
            int cnt = 0;
            foreach (int i in fontsizes)
            {
               if (i < this.TextFontSize) break;
               ++cnt;
            }
            if (cnt >= fontsizes.Length)
               break;
            TextFontSize = fontsizes[cnt];
         }
      }
      /// <summary>
      /// Adds the bottoms of the last character rectangles of the answers and the question,
      /// skipping any infinite value, then adds the launch button height and 10. If reading a
      /// rectangle throws, the control's ActualHeight is used instead.
      /// </summary>
      private double GetContentHeight()
      {
         double thisActualHeight = this.ActualHeight;
         try
         {
            thisActualHeight = 0;
            if (!Double.IsInfinity(txtAnswers.ContentEnd.GetCharacterRect(LogicalDirection.Forward).Bottom))
               thisActualHeight = txtAnswers.ContentEnd.GetCharacterRect(LogicalDirection.Forward).Bottom;
            if (!Double.IsInfinity(txtQuestion.ContentEnd.GetCharacterRect(LogicalDirection.Forward).Bottom))
               thisActualHeight += txtQuestion.ContentEnd.GetCharacterRect(LogicalDirection.Forward).Bottom;
         }
         catch (Exception e)
         {
            Log.WriteException(e);
            thisActualHeight = this.ActualHeight;
         }
         return thisActualHeight + btnLaunch.ActualHeight + 10;
      }

      /// <summary>
      /// The limits are heights from 768, widths from 1024 and fonts below 8 pt.
      /// </summary>
      private static bool isTooTall(double height)
      {
         if (height >= 768) return true;
         return false;
      }

      private static bool isTooWide(double width)
      {
         if (width >= 1024) return true;
         return false;
      }

      private static bool isTooSmall(double fontSize)
      {
         if (fontSize < 8) return true;
         return false;
      }


      /// <summary>
      /// This method calculates the location of the launch button within the pollGrid view.
      /// It is used for calculating where to start the dynamic renderer when launching a DPoll during presentation mode.
      /// </summary>
      /// <returns>
      /// Rectangle of launch button sizes
      /// </returns>
      public Rect getLaunchButtonBounds()
      {
         // A stale measure or arrange would give outdated ActualWidth, ActualHeight and translated
         // position, so layout is forced first.
         if (!btnLaunch.IsMeasureValid ||
             !btnLaunch.IsArrangeValid)
         {
            btnLaunch.InvalidateArrange();
            btnLaunch.InvalidateMeasure();
            btnLaunch.UpdateLayout();
         }

         // Converts the button's top-left corner into pollGrid coordinates, so the rectangle is
         // relative to the grid and not to the button.
         Point thisLaunchButtonTranslatedLocation = btnLaunch.TranslatePoint(new Point(0, 0), pollGrid);

         Rect thisLaunchButtonBounds = new Rect(thisLaunchButtonTranslatedLocation,
                                                new Size(btnLaunch.ActualWidth, btnLaunch.ActualHeight));
         return thisLaunchButtonBounds;
      }

      private void UserControl_Loaded(object sender, RoutedEventArgs e)
      {
         // The answers block takes no focus or hit tests, so pointer input over it goes to the
         // control beneath.
         txtAnswers.IsEnabled = false;
         txtAnswers.IsHitTestVisible = false;
      }
      #endregion



   }
}

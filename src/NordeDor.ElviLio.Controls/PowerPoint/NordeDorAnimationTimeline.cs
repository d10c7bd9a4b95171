/*
 * Shows a list of animations as numbered, clickable buttons in a vertical DotNetBar item panel and
 * reports which one the user picks. SetAnimationList empties the panel, handing each button back
 * to a reusable queue, then builds one button per text, numbered from 1 across all groups, with a
 * group break before each later group. A click looks up the button's position in the panel, stores
 * it as SelectedIndex, checks only that button and raises AnimationSelected with the zero-based
 * position. While InSession is true, or when the placeholder for an empty list is clicked, a click
 * clears the selection instead.
 */
using System;
using System.Runtime.CompilerServices;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using NordeDor.ElviLio.Controls.PowerPoint.Properties;

using DevComponents.DotNetBar;
using NordeDor.Common;
using ListView=System.Windows.Forms.ListView;

namespace NordeDor.ElviLio.Controls.PowerPoint
{
    public class NordeDorAnimationTimeline : UserControl
    {
        private enum DockState { vertical, horizontal };

        public delegate void AnimationSelectedHandler(int index);
        /// <summary>
        /// Raised only from a user click that changes the selection, with the button's zero-based
        /// position in the panel; assigning SelectedIndex in code does not raise it.
        /// </summary>
        public event AnimationSelectedHandler AnimationSelected;

        bool _supressLayoutChanges;
        bool _layoutHasChanged;

        public NordeDorAnimationTimeline()
            : this(false)
        {
            
        }

        // A queue is a first-in, first-out data structure.
        private Queue<ButtonItem> m_buttoncache = new Queue<ButtonItem>();
        

        /// <summary>
        /// -1 means nothing is selected; otherwise it is a position in ipAnimations.Items.
        /// </summary>
        private int i_selectedIndex = -1;

        public NordeDorAnimationTimeline(bool inSession)
        {
            InitializeComponent();

            InSession = inSession;
        }

        public bool SupressLayoutChanges {
            get { return _supressLayoutChanges; }
            set { 
                _supressLayoutChanges = value;
                if (!_supressLayoutChanges && _layoutHasChanged)
                {
                    _layoutHasChanged = false;
                }
            }
        }

        /// <summary>
        /// When true, clicks clear the selection and do not raise AnimationSelected.
        /// </summary>
        public bool InSession { get; set; }


        /// <summary>
        /// Each button handed out here gets its Click handler attached, and ReturnButton detaches
        /// it, so a button cycled through the queue carries one handler at a time.
        /// </summary>
        private ButtonItem GetButton()
        {
            ButtonItem button;

            if (m_buttoncache.Count == 1)
            {
                button = new ButtonItem();
            }
            else
            {
                button = m_buttoncache.Dequeue();
            }
            button.Click += new EventHandler(button_Click);
            return button;
        }

        /// <summary>
        /// Clears the text, group break and check mark so a reused button shows nothing from the
        /// list it was in before.
        /// </summary>
        private void ReturnButton(ButtonItem item)
        {
            item.Text = string.Empty;
            item.BeginGroup = false;
            item.Checked = false;
            item.Click -= new EventHandler(button_Click);
            m_buttoncache.Enqueue(item);
        }

        /// <summary>
        /// Removes items from the front until the panel is empty; button items, including the
        /// designer's buttonItem1 on the first call, go back to the queue.
        /// </summary>
        private void ClearList()
        {
            while (ipAnimations.Items.Count > 0)
            {
                BaseItem b = ipAnimations.Items[0];
                ipAnimations.Items.Remove(b);
                if (b is ButtonItem)
                {
                    ReturnButton(b as ButtonItem);
                }
            }
        }

        public void SetAnimationList(List<List<string>> animationText)
        {
            try
            {
                ClearList();
                if (animationText != null && animationText.Count > 0)
                {
                    // Numbering runs on across groups: for [[a, b], [c]] the buttons read 1 a, 2
                    // b, 3 c.
                    int i = 1;
                    foreach (var list in animationText)
                    {
                        bool first = true;
                        // An empty inner list adds no button and uses up no number.
                        if (list.Count > 0)
                        {
                            foreach (var text in list)
                            {
                                ButtonItem butt = GetButton();
                                try
                                {
                                    // The text is escaped because the button text is parsed as
                                    // markup, so a character such as < or & in an animation name
                                    // would otherwise break the span.
                                    string escaped = System.Security.SecurityElement.Escape(text);
                                    butt.Text = i.ToString() + "<span padding=\"15,0,0,0\">" + escaped + "</span>";
                                }
                                catch (Exception e)
                                {
                                    Log.WriteException(e);
                                    butt.Text = i.ToString() + "<span padding=\"15,0,0,0\">" + "Error generating animation text" + "</span>";
                                }

                                if (first)
                                {
                                    // A group's first button gets a break only when buttons
                                    // already exist, so in the example above only button 3 starts
                                    // a group.
                                    butt.BeginGroup = ipAnimations.Items.Count > 0;
                                    first = false;
                                }
                                ipAnimations.Items.Add(butt);
                                ++i;
                            }
                        }
                    }
                }
                else
                {
                    //create a button with No Animations
                    ButtonItem b = GetButton();
                    b.Text = Resources.NoAnimations;
                    ipAnimations.Items.Add(b);
                }
            }
            catch (Exception e)
            {
                Log.WriteException(e);
            }
            finally
            {
                // Selection resets to none whether or not building succeeded; the field is set
                // directly, so no CheckItemAtIndex pass runs.
                i_selectedIndex = -1;
            }
        }

        public int SelectedIndex
        {
            get { return i_selectedIndex; }
            set {
                if (i_selectedIndex != value)
                {
                    i_selectedIndex = value;
                    // Runs only on a real change, so assigning the current value does not recheck
                    // the buttons.
                    CheckItemAtIndex(i_selectedIndex);
                }
            }
        }


        void button_Click(object sender, EventArgs e)
        {
            try
            {
                ButtonItem butt = sender as ButtonItem;
                if (butt != null)
                {
                    if (ipAnimations.Items.Contains(butt))
                    {
                        // The placeholder is recognised by its text, so clicking it clears the
                        // selection like a click during a session.
                        if (butt.Text == Resources.NoAnimations || InSession)
                        {
                            SelectedIndex = -1;
                            return;
                        }
                        // IndexOf counts every panel item, so the button labelled 3 yields index
                        // 2.
                        int newindex = ipAnimations.Items.IndexOf(butt);
                        // Clicking the button that is already selected does nothing, so
                        // AnimationSelected fires once per change.
                        if (i_selectedIndex != newindex)
                        {
                            SelectedIndex = newindex;
                            if (newindex != -1 && this.AnimationSelected != null)
                            {
                                AnimationSelected(newindex);
                            }
                        }
                    }
                    else
                    {
                        //we didnt find the button in the list
                        SelectedIndex = -1;
                    }
                }
                else
                {
                    SelectedIndex = -1;
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
                SelectedIndex = -1;
            }
        }

        private void CheckItemAtIndex(int index)
        {
            try
            {
                ButtonItem buttToCheck = null;
                // Out-of-range values such as -1 leave buttToCheck null, which unchecks every
                // button.
                if (index >= 0 && index < ipAnimations.Items.Count)
                {
                    buttToCheck = ipAnimations.Items[index] as ButtonItem;
                }
                foreach (BaseItem item in ipAnimations.Items)
                {
                    ButtonItem butt = item as ButtonItem;
                    if (butt != null)
                    {
                        butt.Checked = (butt == buttToCheck);
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);             
            }

        }

        protected override void Dispose(bool disposing)
        {

            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the header label and the vertical item panel that holds the animation buttons;
        /// buttonItem1 is its only item until the first ClearList.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NordeDorAnimationTimeline));
            this.labelX1 = new DevComponents.DotNetBar.LabelX();
            this.ipAnimations = new DevComponents.DotNetBar.ItemPanel();
            this.buttonItem1 = new DevComponents.DotNetBar.ButtonItem();
            this.SuspendLayout();
            // 
            // labelX1
            // 
            resources.ApplyResources(this.labelX1, "labelX1");
            this.labelX1.BackgroundStyle.Class = "";
            this.labelX1.Name = "labelX1";
            // 
            // ipAnimations
            // 
            resources.ApplyResources(this.ipAnimations, "ipAnimations");
            this.ipAnimations.BackgroundStyle.BackColor = System.Drawing.Color.White;
            this.ipAnimations.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.ipAnimations.BackgroundStyle.BorderBottomWidth = 1;
            this.ipAnimations.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(127)))), ((int)(((byte)(157)))), ((int)(((byte)(185)))));
            this.ipAnimations.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.ipAnimations.BackgroundStyle.BorderLeftWidth = 1;
            this.ipAnimations.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.ipAnimations.BackgroundStyle.BorderRightWidth = 1;
            this.ipAnimations.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid;
            this.ipAnimations.BackgroundStyle.BorderTopWidth = 1;
            this.ipAnimations.BackgroundStyle.Class = "";
            this.ipAnimations.BackgroundStyle.PaddingBottom = 1;
            this.ipAnimations.BackgroundStyle.PaddingLeft = 1;
            this.ipAnimations.BackgroundStyle.PaddingRight = 1;
            this.ipAnimations.BackgroundStyle.PaddingTop = 1;
            this.ipAnimations.ContainerControlProcessDialogKey = true;
            this.ipAnimations.Items.AddRange(new DevComponents.DotNetBar.BaseItem[] {
            this.buttonItem1});
            this.ipAnimations.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical;
            this.ipAnimations.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY";
            this.ipAnimations.Name = "ipAnimations";
            // 
            // buttonItem1
            // 
            resources.ApplyResources(this.buttonItem1, "buttonItem1");
            this.buttonItem1.Name = "buttonItem1";
            // 
            // NordeDorAnimationTimeline
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.ipAnimations);
            this.Controls.Add(this.labelX1);
            this.DoubleBuffered = true;
            this.Name = "NordeDorAnimationTimeline";
            this.ResumeLayout(false);

        }

        public void setWindow()
        {
        }

        /// <summary>
        /// Sides 0 to 4 all lead to setWindow; any other value does nothing.
        /// </summary>
        public void DockChange(int side)
        {

            switch (side)
            {
                case 0:
                case 1:
                case 2:
                    setWindow();
                    break;
                case 3:
                case 4:
                    setWindow();
                    break;
            }
        }


        private LabelX labelX1;
        private ItemPanel ipAnimations;
        private ButtonItem buttonItem1;

    }
}

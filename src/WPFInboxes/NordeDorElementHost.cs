/*
 * Hosts a WPFInbox inside a Windows Forms ElementHost and passes focus on to it. When the host
 * gets focus, it makes the inbox the focused element of the focus scope around the host container,
 * then runs the base focus handling. DySizeChangedEventArgs carries a new WPF size for size-change
 * notifications.
 */
using System.Windows.Controls;
using System.Windows.Threading;
using System.Windows.Input;
using System.Windows.Forms.Integration;
using System.Windows.Controls;
using System;
using System.Windows;
using System.Windows.Documents;
using System.Windows.Controls.Primitives;
using System.Windows.Controls.Primitives;
using System.Security.Permissions;
using System.Windows.Forms.Integration;
using SWFI = System.Windows.Forms.Integration;
using System.Windows.Forms;
using NordeDor.Common;

namespace NordeDor.ElviLio.Controls
{
    /// <summary>
    /// This class corrects some of the keyboard focus issues with objects embedded with focusable content (RichTexBox and links).
    /// </summary>
    public class NordeDorElementHost : ElementHost
    {
        protected override void OnGotFocus(EventArgs e)
        {
            try
            {
                // With no hosted child there is nothing to focus, so the base OnGotFocus is
                // skipped as well.
                if (Child == null)
                    return;
                // Any failure while moving focus is logged here, so the base focus handling below
                // still runs.
                try
                {
                    // get the parent
                    AdornerDecorator p = this.HostContainer.Parent as AdornerDecorator;
                    FocusManager.GetFocusedElement(Inbox);
                    // Makes the inbox the focused element within the adorner decorator's focus
                    // scope, so keyboard input goes to the inbox and not to the host control.
                    FocusManager.SetFocusedElement(p, Inbox);

                }
                catch (Exception ex)
                {
                    Log.WriteException(ex);
                }
                base.OnGotFocus(e);
            }
            catch (Exception ex)
            {
                Log.WriteException(ex);
            }
        }

        /// <summary>
        /// Typed view of Child: reads return null when the hosted child is not a WPFInbox.
        /// </summary>
        public WPFInbox Inbox
        {
            get
            {
                return this.Child as WPFInbox;
            }
            set
            {
                this.Child = value;
            }
        }
    }

    public class DySizeChangedEventArgs : EventArgs
    {
        public System.Windows.Size newSize;

        public DySizeChangedEventArgs(System.Windows.Size theSize)
        {
            newSize = theSize;
        }
    }
}

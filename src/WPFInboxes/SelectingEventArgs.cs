/*
 * Event data that pairs a Stroke and a UIElement, each null until its setter is called, with a
 * Cancel flag that starts false.
 */
using System;

namespace NordeDor.ElviLio.Controls
{
    public class SelectingEventArgs : EventArgs
    {
        private System.Windows.Ink.Stroke stroke;
        private System.Windows.UIElement element;
        private bool cancel;

        public SelectingEventArgs()
        {
            this.cancel = false;
        }

        public System.Windows.UIElement SelectedElement
        {
            get
            {
                return element;
            }
            set
            {
                element = value;
            }
        }

        public System.Windows.Ink.Stroke SelectedStroke
        {
            get
            {
                return stroke;
            }
            set
            {
                stroke = value;
            }
        }

        /// <summary>
        /// A plain read-write flag; this class does not act on it, so any effect depends on the
        /// code that raises the event and reads it back.
        /// </summary>
        public bool Cancel
        {
            get
            {
                return cancel;
            }
            set
            {
                cancel = value;
            }
        }
    }
}

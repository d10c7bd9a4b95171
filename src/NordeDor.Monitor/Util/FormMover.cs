using System;
using System.Windows.Forms;

namespace NordeDor.Monitor.Util
{
    /// <summary>
    /// Wraps a MoveableForm that is also a Control, so calls can be marshalled to its thread.
    /// </summary>
    public class FormMover
    {
        private Interfaces.MoveableForm myForm { get; set; }

        public FormMover(Interfaces.MoveableForm form)
        {
            myForm = form;
        }

        public void MoveTo(int x, int y, int width, int height)
        {
            myForm.MoveToDesktop(x, y, width, height);
        }

        /// <summary>
        /// Runs the delegate on the form's UI thread, synchronously either way; a disposed form
        /// throws instead.
        /// </summary>
        public object Invoke(Delegate method)
        {
            object val;
            if (((Control)myForm).InvokeRequired)
                val = ((Control)myForm).Invoke(method);
            else
            {
                if (((Control)myForm).IsDisposed == true)
                    throw new ObjectDisposedException("myForm is already disposed");
                else
                    val = method.DynamicInvoke(new object[] { });
            }
            return val;
        }
    }
}

using System;
using System.Threading;
using System.Collections.Generic;
using System.Windows.Forms;

using NordeDor.Monitor.Interfaces;
using NordeDor.Monitor.Util;
using NordeDor.Common;
using System.Linq;

namespace NordeDor.Monitor.Util
{
    /// <summary>
    /// Keeps one pooled form per region returned by the detector and moves each over its region
    /// whenever the desktop changes.
    /// </summary>
    public class ModernBlocker : IDisposable
    {
        #region PROPERTIES

        private Pool<MoveableForm> FormPool { get; set; }

        private DesktopDetector Detector { get; set; }

        private List<MoveableForm> ActiveForms { get; set; }

        #endregion PROPERTIES

        #region CONSTRUCTORS

        public ModernBlocker(Pool<MoveableForm> formPool, DesktopDetector detector)
        {
            Detector = detector;
            FormPool = formPool;
            Detector.DesktopChanged += new DesktopChangedHandler(Detector_DesktopChanged);
            // One form is taken up front so a form exists to marshal desktop-change calls onto the
            // UI thread.
            MoveableForm form = formPool.Get();
            ((Form)form).Load += form_Load;
            ActiveForms = new List<MoveableForm>();
            ActiveForms.Add(form);
            SetForm();
        }

        private void form_Load(object sender, EventArgs e)
        {
            try
            {
                Log.WriteFormatted("Blocker", "Moveable form loaded after blocker init: rerunning init...");
		        // Runs the layout again once the form has loaded, since the first SetForm ran
		        // before the form was shown.
		        this.SetForm();
	        }
	        catch (Exception ex)
	        {
		        Log.WriteException(ex);
	        }
        }
        #endregion CONSTRUCTORS
        #region METHODS

        private void Detector_DesktopChanged(object sender, EventArgs e)
        {
            Log.WriteFormatted("Blocker", "Desktop Changed Called");            
            // SetForm can drop every form when no region is needed, so one is taken back to have a
            // control to invoke on.
            if (ActiveForms.Count == 0)
                ActiveForms.Add(FormPool.Get());

            FormMover mover = new FormMover(ActiveForms.First());
            // Detector events can arrive off the UI thread; FormMover invokes SetForm on the
            // form's thread when needed.
            mover.Invoke(new SetFormDelegate(SetForm));
        }


        internal void Reset()
        {
            SetForm();
        }

        public delegate void SetFormDelegate();
        /// <summary>
        /// Grows or shrinks ActiveForms to match the region count, then moves each form onto its
        /// region in order.
        /// </summary>
        private void SetForm()
        {
            Log.WriteFormatted("Blocker", "Set Form called!");            
            var properties = Detector.GetSnappedProperties();
            var dims = Detector.GetBlockerDimensions();

            while (dims.Count > ActiveForms.Count)
                ActiveForms.Add(FormPool.Get());
            while (dims.Count < ActiveForms.Count)
            {
                var form = ActiveForms.First();
                // Passing null dimensions parks the form off screen before it goes back to the
                // pool.
                moveForm(null, null, form);
                ActiveForms.RemoveAt(0);
                ((Form)form).Load -= form_Load;
                FormPool.Return(form);
            }

            for (int i = 0; i < dims.Count; i++)
            {
                var dim = dims[i];
                var form = ActiveForms[i];
                Log.WriteFormatted("Blocker", dim == null ? "modern not visible" : string.Format("Dimensions: (x:{0} y:{1} w:{2} h:{3}) Snapped: ({4})", dim.Left, dim.Top, dim.Width, dim.Height, properties.PrimarySnapped || properties.SecondarySnapped ? "true" : "false"));
                moveForm(properties, dim, form);
            }
            Log.WriteFormatted("Blocker", "Form moved.");
        }

        private void moveForm(ModernProperties Properties, Rect dimensions, MoveableForm form)
        {
            Rect dimension = GetFormDimensions(Properties, dimensions);
            Log.WriteFormatted("Blocker", string.Format("Moving form to dimensions: (x:{0} y:{1} w:{2} h:{3}) ", dimension.Left, dimension.Top, dimension.Width, dimension.Height));
            FormMover mover = new FormMover(form);
            mover.MoveTo(dimension.Left, dimension.Top, dimension.Width, dimension.Height);
        }

        /// <summary>
        /// Null dimensions, or a layout matching no branch, give a zero-size rectangle at -9999,
        /// -9999, which hides the form.
        /// </summary>
        private Rect GetFormDimensions(ModernProperties Properties, Rect dimensions)
        {
            Rect rect;
            if (dimensions == null)
                rect = new Rect { Left = -9999, Top = -9999, Width = 0, Height = 0 };
            else if (Detector.LauncherVisible)
                rect = new Rect { Left = dimensions.Left, Top = dimensions.Top, Width = dimensions.Width, Height = dimensions.Height };
            else if (Detector.LauncherVisible && Properties.PrimaryTaskbarOrientation == "Bottom")
                rect = new Rect { Left = dimensions.Left, Top = dimensions.Top, Width = dimensions.Width, Height = dimensions.Height };
            else if (Detector.LauncherVisible && Properties.PrimaryTaskbarOrientation == "Top")
                rect = new Rect { Left = dimensions.Left - 342, Top = dimensions.Top - Screen.AllScreens[0].WorkingArea.Y, Width = dimensions.Width, Height = dimensions.Height };
            else if (Properties.PrimarySnapped && Properties.PrimaryTaskbarOrientation == "Bottom")
                rect = new Rect { Left = dimensions.Left, Top = dimensions.Top, Width = dimensions.Width, Height = dimensions.Height };
            else if (Properties.PrimarySnapped && Properties.PrimaryTaskbarOrientation == "Top")
                rect = new Rect { Left = dimensions.Left, Top = dimensions.Top - Screen.AllScreens[0].Bounds.Y, Width = 324, Height = dimensions.Height };
            else if (Properties.SecondarySnapped)
                rect = new Rect { Left = Screen.AllScreens[0].Bounds.Width - 320, Top = dimensions.Top, Width = 324, Height = dimensions.Height };
            else
                rect = new Rect { Left = -9999, Top = -9999, Width = 0, Height = 0 };
            return rect;
        }

        #endregion

        public void Dispose()
        {
            Detector.Dispose();
            Log.WriteFormatted("Blocker", "ModernBlocker Disposed...");
        }        
    }
}

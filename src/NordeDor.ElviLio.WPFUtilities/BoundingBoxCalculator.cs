using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Ink;
using System.Windows.Controls;

namespace NordeDor.ElviLio.WPFUtilities
{
    /// <summary>
    /// Gives one rectangle covering both placed elements and ink strokes on an InkCanvas.
    /// </summary>
    public class BoundingBoxCalculator
    {
        /// <summary>
        /// This method gets the bounding box for the strokes and/or elements passed in.
        /// </summary>
        /// <param name="strokes"></param>
        /// <param name="elements"></param>
        /// <returns></returns>
        public static Rect GetBoundingBox(StrokeCollection strokes, IEnumerable<UIElement> elements)
        {
            // Rect.Empty cannot be grown by Union in a useful way, so the first rectangle replaces
            // it.
            Rect bb = Rect.Empty;

            // get bounding box for elements
            if (elements != null)
            {
                foreach (UIElement e in elements)
                {
                    Rect elemRect = GetBoundingBox(e);
                    if (bb.IsEmpty)
                        bb = elemRect;
                    else
                        bb.Union(elemRect);
                }
            }

            // if strokes is null, we're done here
            if (strokes == null || strokes.Count == 0)
                return bb;

            // otherwise, just add them
            if (bb.IsEmpty)
                bb = strokes.GetBounds();
            else
                bb.Union(strokes.GetBounds());

            return bb;
        }

        /// <summary>
        /// Helper function to get the bounding box for the passed-in UI element
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        public static Rect GetBoundingBox(UIElement e)
        {
            // ActualWidth and ActualHeight are zero until a layout pass has run.
            if (!e.IsMeasureValid)
                e.UpdateLayout();
            // Position comes from InkCanvas.Left/Top; an element that never had them set gives
            // NaN, and InkCanvas places it at zero.
            double left = (double)e.GetValue(InkCanvas.LeftProperty);
            double top = (double)e.GetValue(InkCanvas.TopProperty);
            if (double.IsNaN(left))
                left = 0;
            if (double.IsNaN(top))
                top = 0;
            Rect eRect = new Rect(left,
                                  top,
                                  (double)e.GetValue(FrameworkElement.ActualWidthProperty),
                                  (double)e.GetValue(FrameworkElement.ActualHeightProperty));
            return eRect;
        }

        public static Rect GetBoundingBox(UIElement[] elements)
        {
            return GetBoundingBox(null, elements);
        }

        public static Rect GetBoundingBox(ReadOnlyCollection<UIElement> elements)
        {
            return GetBoundingBox(null, elements);
        }
    }
}

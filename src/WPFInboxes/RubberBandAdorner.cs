using System.Windows;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Shapes;

namespace NordeDor.ElviLio.Controls
{
    internal class RubberBandAdorner : Adorner
    {
        private double penThickness = 1;

        public RubberBandAdorner(UIElement adornedElement, int currentPenThickness)
            : base(adornedElement)
        {
            penThickness = currentPenThickness;
        }

        protected override void OnRender(DrawingContext drawingContext)
        {
            if (AdornedElement is Shape)
            {
                Shape s = (Shape)AdornedElement;

                Brush strokebrush = s.Stroke;
                Brush fillbrush = s.Fill;
                // Comparing with NaN is always true, so this only checks that a fill exists.
                // Stroke may be null even when Fill is set.
                if (fillbrush != null && s.Opacity != double.NaN)
                {
                    //We have to set the opacity here not for drawing opacity,
                    //but to make sure that the engineering color contains the right
                    //ARGB information when converted to a color through IColorConvertor4_2
                    //ExternalThinClient.UpdateObjectInServer calls it during the 'HotDrag' events...
                    //because it does not know about opacity when checking the bars in the toolbox palette
                    if (fillbrush.IsFrozen)
                        fillbrush = fillbrush.Clone();
                    fillbrush.Opacity = s.Opacity;

                    //Setting the opacity of the stroke brush is required when a checkbox as added by the GraphicsPage, 
                    //or when any other DOC_Envelope is added, as the following two paths take place:
                    //V4Interop.cpp (ICORE_EVT_ADD_OBJ_NOTI)
                    //and (ICORE_EVT_SEND_OBJ)
                    //with ICORE_EVT_SEND_OBJ, causing PopulateV4toWPFOObject to retrieve the 
                    //value of 0 for the opacity ...
                    if (strokebrush != null)
                        strokebrush.Opacity = s.Opacity;
                }

                Pen p = new Pen(strokebrush, penThickness);

                // A dashed outline is always drawn 1 unit thick, whatever pen thickness was passed
                // in.
                if (s.StrokeDashArray.Count != 0)
                {
                    p.DashStyle = new DashStyle(s.StrokeDashArray, s.StrokeDashOffset);
                    p.Thickness = 1;//replace existing values
                }

                drawingContext.DrawGeometry(fillbrush, p, s.RenderedGeometry);
            }
        }
    }
}

/*
 * A DynamicRenderer that draws live ink as the stylus moves: normally the base stroke, but with
 * RenderLasso set, a dotted trail of small blue circles along the path, and with DrawStroke false
 * nothing at all. OnStylusDown resets prevPoint so the first OnDraw of each stroke only records a
 * start point, and later calls dot the gap back toward it.
 */
using System;
using System.Windows;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Input.StylusPlugIns;


namespace NordeDor.ElviLio.Controls
{
    internal class LassoRenderer : DynamicRenderer
    {
        /// <summary>
        /// ThreadStatic gives each thread its own pen, created lazily on the first lasso draw on
        /// that thread.
        /// </summary>
        [ThreadStatic()]
        private static Pen linePen;
        private Point prevPoint;
        private bool renderLasso;
        public bool RenderLasso
        {
            get { return renderLasso; }
            set { renderLasso = value; }
        }
        private bool drawStroke = true;
        public bool DrawStroke
        {
            get
            {
                return drawStroke;
            }
            set
            {
                if (drawStroke != value)
                {
                    drawStroke = value;
                }
            }
        }
        protected override void OnStylusDown(RawStylusInput rawStylusInput)
        {
            // Negative infinity marks "no previous point", which makes the next vector length
            // infinite.
            prevPoint = new Point(Double.NegativeInfinity, Double.NegativeInfinity);
            base.OnStylusDown(rawStylusInput);
        }

        protected override void OnDraw(DrawingContext drawingContext, StylusPointCollection stylusPoints, Geometry geometry, Brush fillBrush)
        {
            if(!drawStroke)
            {
                return;
            }
            if (renderLasso)
            {
                if (null == linePen)
                {
                    linePen =
                    new Pen(new SolidColorBrush(Colors.Blue), 4.0);
                    linePen.Thickness = 4.0;
                }


                Vector v;
                Point point;

                point = (Point)(stylusPoints[0]);

                v = Point.Subtract(
                new Point(prevPoint.X, prevPoint.Y),
                    point);
                // Only true right after a stylus down, so the first point just seeds prevPoint.
                if (Double.IsInfinity(v.Length))
                {
                    prevPoint = new Point(point.X, point.Y);
                    return;
                }
                // Gaps under 8 draw nothing and keep prevPoint, so short moves add up; e.g. length
                // 16 gives steps 4, so dots go at i=4 (prevPoint) and i=2 (the midpoint), and
                // prevPoint becomes that midpoint.
                if (v.Length >= 8.0)
                {
                    double steps = v.Length / 4;
                    double lastx = 0;
                    double lasty = 0;
                    for (double i = steps; i >= 1; i -= 2)
                    {
                        lastx = v.X / (steps / i) + point.X;
                        lasty = v.Y / (steps / i) + point.Y;
                        
                        drawingContext.DrawEllipse(null, linePen, new Point(lastx, lasty), 1, 1);
                    }
                    prevPoint = new Point(lastx, lasty);
                }
            }
            else
            {
                base.OnDraw(drawingContext, stylusPoints, geometry, fillBrush);
            }
        }

    }
}

using Application = Microsoft.Office.Interop.PowerPoint.Application;
using System.Windows.Forms;
using System.Drawing;

namespace NordeDor.PowerPointImport
{
	public class TextSizeHelper
	{
		/// <summary>
		/// Slide bounds in points; every fit check compares a shape's far edge against these, and
		/// reaching the value already counts as too big.
		/// </summary>
		private static int SLIDEWIDTH = 720;
		private static int SLIDEHEIGHT = 540;
		private int textLeft, textTop, textWidth, textHeight;
		private int left, top, width, height;

		public TextSizeHelper()
		{
			textLeft = textTop = textWidth = textHeight = left = top = width = height = 0;
		}

		public int Left
		{
			get { return left; }
			set { left = value; }
		}
		public int Top
		{
			get { return top; }
			set { top = value; }
		}
		public int Width
		{
			get { return width; }
			set { width = value; }
		}
		public int Height
		{
			get { return height; }
			set { height = value; }
		}

		#region ResizeTextShape
		/*
		 * This function will resize the shape so that the shape will fit onto slide properly.
		 */
		public static void ResizeTextShape(Microsoft.Office.Interop.PowerPoint.Shape dPollOutline)
		{
			/* Make a check to see if we are too high up or too far to the left, 
			 * those are unusual states.  if we are then just positiont hem over to the sides there */
			if (dPollOutline.Top < 0)
				dPollOutline.Top = 0;
			if (dPollOutline.Left < 0)
				dPollOutline.Left = 0;

			//Check to see if our shape it taller than the height of the slide
			while (isTooTall(dPollOutline.TextFrame.TextRange.BoundHeight + dPollOutline.Top + 12) && dPollOutline.Top > 10)
			{
				dPollOutline.Top -= 10;
			} 
			//Check to see if our shape is wider than the slide
			while (isTooWide(dPollOutline.Width + dPollOutline.Left + 12) && dPollOutline.Left > 10)
			{
				dPollOutline.Left -= 10;
			}
			// Narrows in steps of 25 but stops at 50 or less, so an overly wide shape can still
			// overflow.
			while (isTooWide(dPollOutline.Width + dPollOutline.Left + 12) && dPollOutline.Width > 50)
			{
				dPollOutline.Width -= 25;
			}
			// Widening lets the text reflow into fewer lines; it stops as soon as the shape
			// reaches the right edge.
			while (isTooTall(dPollOutline.TextFrame.TextRange.BoundHeight + dPollOutline.Top + 12) && !isTooWide(dPollOutline.Width + dPollOutline.Left + 12))
			{
				dPollOutline.Width += 25;
			}

			/*If we have enough room at the bottom of the screen to expand vertically
			 * , try to resize the text to make it all fit */
			while (isTooTall(dPollOutline.TextFrame.TextRange.BoundHeight + dPollOutline.Top + 30 + dPollOutline.TextFrame.MarginTop + dPollOutline.TextFrame.MarginBottom) && !isTooSmall(dPollOutline.TextFrame.TextRange.Font.Size))
			{
				double[] textSizes = new double[]
				{
					36, 28, 26, 24, 22, 20, 18, 16, 14, 12, 11, 10, 8
				};

				// Counts the sizes at or above the current size, so textSizes[i] is the next
				// smaller size. For example, at 20 the count is 6 and the font becomes 18.
				int i = 0;
				foreach (double d in textSizes)
				{
					if (d >= dPollOutline.TextFrame.TextRange.Font.Size)
						i++;
					else
						break;
				}
				// At 8 or below no smaller size exists, which ends the loop even if the text still
				// overflows.
				if (i >= textSizes.Length)
					break;
				dPollOutline.TextFrame.TextRange.Font.Size =(float)textSizes[i];
			}
			// Height is set last so the shape matches the text after all width and font changes.
			dPollOutline.Height = dPollOutline.TextFrame.TextRange.BoundHeight;
		}

		public static bool isTooTall(float height)
		{
			if (height >= SLIDEHEIGHT)
				return true;
			else
				return false;
		}

		public static bool isTooWide(float width)
		{
			if (width >= SLIDEWIDTH)
				return true;
			else
				return false;
		}

		public static bool isTooSmall(float fontSize)
		{
			if (fontSize < 8)
				return true;
			else
				return false;
		}
		#endregion ResizeTextShape
	}
}

/*
 * Holds one set of text formatting choices as plain settable properties: bold, italic, underline,
 * font family, font size, brush and line spacing.
 */
using System;
using System.Windows.Media;
using NordeDor.ElviLio.WPFUtilities;

namespace NordeDor.ElviLio.Controls
{
   public class NordeDorFormattingProperties
   {

      public NordeDorFormattingProperties()
      {
         // The defaults are plain Arial at size 29, a black solid brush and single line spacing.
         Bold = false;
         Italic = false;
         Underline = false;
         FontFace = new System.Windows.Media.FontFamily("Arial");
         FontSize = 29;
         Color = new System.Windows.Media.SolidColorBrush(Colors.Black);
         LineSpacings = NordeDor.ElviLio.WPFUtilities.LineSpacing.One;
      }

      public bool Bold { get; set; }
      public bool Italic { get; set; }
      public bool Underline { get; set; }
      public System.Windows.Media.FontFamily FontFace { get; set; }
      public double FontSize { get; set; }
      public System.Windows.Media.Brush Color { get; set; }
      [CLSCompliant(false)]
      public NordeDor.ElviLio.WPFUtilities.LineSpacing LineSpacings { get; set; }
   }
}

/*
 * Converts colours between System.Drawing and WPF's System.Windows.Media in both directions, as
 * extension methods on either colour type. The two methods share no state and can be called in any
 * order. Each direction first tries to keep the result a named colour: Drawing-to-WPF goes through
 * a name lookup, and WPF-to-Drawing matches against a fixed set of WPF colours. Either direction
 * falls back to copying the raw alpha, red, green and blue channels.
 */
using System;
using System.Drawing;
using System.Windows.Media;

namespace NordeDor.ElviLio.WPFUtilities
{
    /// <summary>
    /// The class is static so that both conversions can be called as extension methods, for example
    /// drawingColor.ConvertFromDrawingColor().
    /// </summary>
    public static class ColorConversion
    {

        /// <summary>
        /// Known colours that are not system colours go by name so the named WPF colour comes back; any other colour is copied
        /// channel by channel, alpha included.
        /// </summary>
        public static global::System.Windows.Media.Color ConvertFromDrawingColor(this global::System.Drawing.Color colorIn)
        {

            // System colours are excluded because their KnownColor names, such as ActiveBorder,
            // are not among WPF's named colours, so ConvertFromString would not recognise them;
            // ToKnownColor().ToString() yields the enum name, for example "Red".
            if (colorIn.IsKnownColor && !colorIn.IsSystemColor)
                return (global::System.Windows.Media.Color)global::System.Windows.Media.ColorConverter.ConvertFromString(colorIn.ToKnownColor().ToString());
            else
                return new global::System.Windows.Media.Color()
                {
                    // All four channels are set explicitly, so partial transparency survives;
                    // FromArgb(128, 10, 20, 30) comes back with alpha 128 and the same red, green
                    // and blue.
                    A = colorIn.A,
                    R = colorIn.R,
                    G = colorIn.G,
                    B = colorIn.B
                };        
        }

        /// <summary>
        /// The twenty listed colours come back as named System.Drawing colours, so IsKnownColor
        /// holds for them; every other value is rebuilt from its ARGB channels.
        /// </summary>
        public static global::System.Drawing.Color ConvertFromMediaColor(this global::System.Windows.Media.Color colorIn)
        {
            // Only exact matches take a named branch. FromArgb(255, 0, 0, 128) equals Colors.Navy
            // and becomes "Navy", while the same colour with alpha 254 matches nothing and falls
            // through to FromArgb.
            global::System.Drawing.Color realColor;

            // Equals compares the channel values, so a colour equal to Colors.Black maps to
            // "Black" no matter how it was made.
            if (colorIn.Equals(Colors.Black))
                realColor = global::System.Drawing.Color.FromName("Black");
            else if (colorIn.Equals(Colors.Navy))
                realColor = global::System.Drawing.Color.FromName("Navy");
            else if (colorIn.Equals(Colors.Green))
                realColor = global::System.Drawing.Color.FromName("Green");
            else if (colorIn.Equals(Colors.SeaGreen))
                realColor = global::System.Drawing.Color.FromName("SeaGreen");
            else if (colorIn.Equals(Colors.Maroon))
                realColor = global::System.Drawing.Color.FromName("Maroon");
            else if (colorIn.Equals(Colors.Gray))
                realColor = global::System.Drawing.Color.FromName("Gray");
            else if (colorIn.Equals(Colors.Blue))
                realColor = global::System.Drawing.Color.FromName("Blue");
            else if (colorIn.Equals(Colors.Lime))
                realColor = global::System.Drawing.Color.FromName("Lime");
            else if (colorIn.Equals(Colors.SaddleBrown))
                realColor = global::System.Drawing.Color.FromName("SaddleBrown");
            else if (colorIn.Equals(Colors.Red))
                realColor = global::System.Drawing.Color.FromName("Red");
            else if (colorIn.Equals(Colors.Silver))
                realColor = global::System.Drawing.Color.FromName("Silver");
            else if (colorIn.Equals(Colors.Teal))
                realColor = global::System.Drawing.Color.FromName("Teal");
            else if (colorIn.Equals(Colors.Olive))
                realColor = global::System.Drawing.Color.FromName("Olive");
            else if (colorIn.Equals(Colors.Orange))
                realColor = global::System.Drawing.Color.FromName("Orange");
            else if (colorIn.Equals(Colors.Fuchsia))
                realColor = global::System.Drawing.Color.FromName("Fuchsia");
            else if (colorIn.Equals(Colors.White))
                realColor = global::System.Drawing.Color.FromName("White");
            else if (colorIn.Equals(Colors.Aqua))
                realColor = global::System.Drawing.Color.FromName("Aqua");
            else if (colorIn.Equals(Colors.Yellow))
                realColor = global::System.Drawing.Color.FromName("Yellow");
            else if (colorIn.Equals(Colors.Gold))
                realColor = global::System.Drawing.Color.FromName("Gold");
            else if (colorIn.Equals(Colors.Purple))
                realColor = global::System.Drawing.Color.FromName("Purple");
            else
            realColor = global::System.Drawing.Color.FromArgb(colorIn.A, colorIn.R, colorIn.G, colorIn.B);
            
            // A colour built by FromArgb is not a known colour, so passing it back through
            // ConvertFromDrawingColor takes the channel-copy path rather than the name lookup.
            return realColor;        

        }


    }
}

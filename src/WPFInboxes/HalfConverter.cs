/*
 * Halves a double for one-way bindings and doubles it back. A value that is not a boxed double
 * makes the cast throw InvalidCastException.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using System.Windows;

namespace NordeDor.ElviLio.Controls
{
   public class HalfConverter : IValueConverter
   {
      public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
      {
         return (double)value / 2.0;
      }
      public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
      {
         return (double)value * 2.0;
      }
   }
}

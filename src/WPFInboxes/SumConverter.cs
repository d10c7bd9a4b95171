/*
 * Adds all bound values into one double for multi-bindings; conversion back is not supported and
 * throws NotSupportedException.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using System.Windows;

namespace NordeDor.ElviLio.Controls
{
   public class SumConverter : IMultiValueConverter
   {
      public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
      {
         double ret = 0.0;
         // Each value must be a boxed double or the cast throws; an empty array gives 0.
         for (int i = 0; i < values.Length; ++i )
         {
            ret += (double)values[i];
         }
         return ret;
      }

      public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
      {
         throw new NotSupportedException();
      }
   }
}

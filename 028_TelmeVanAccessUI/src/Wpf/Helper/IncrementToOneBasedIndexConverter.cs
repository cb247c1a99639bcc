/*
 * WPF converter that shows a zero-based number as one-based text: 0 displays as "1", and an
 * entered "5" converts back to "4".
 */
using System;
using System.Globalization;
using System.Windows.Data;

namespace TelmeVan.AccessUI.Wpf.Helper
{
    [ValueConversion(typeof(string), typeof(string))]
    public class IncrementToOneBasedIndexConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Null counts as 0 and shows "1"; non-numeric text throws.
            return (System.Convert.ToInt32(value) + 1).ToString();
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return (System.Convert.ToInt32(value) - 1).ToString();
        }
    }
}

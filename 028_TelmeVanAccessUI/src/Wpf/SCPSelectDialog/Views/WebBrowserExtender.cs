/*
 * Adds an attached string property, WebBrowserSource, so HTML text can be bound to a WebBrowser.
 * Each change to the property renders the new text with NavigateToString, retrying when the
 * browser throws a COMException.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Controls;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog.Views
{
    public static class WebBrowserExtender
    {
        /// <summary>
        /// The default is null, and the callback runs on each value change.
        /// </summary>
        public static readonly DependencyProperty WebBrowserSourceProperty =
       DependencyProperty.RegisterAttached("WebBrowserSource", typeof(string), typeof(WebBrowserExtender),
                                   new UIPropertyMetadata(null, WebBrowserSourcePropertyChanged));

        public static string GetWebBrowserSource(DependencyObject obj)
        {
            return (string)obj.GetValue(WebBrowserSourceProperty);
        }

        public static void SetWebBrowserSource(DependencyObject obj, string value)
        {
            obj.SetValue(WebBrowserSourceProperty, value);
        }

        public static void WebBrowserSourcePropertyChanged(DependencyObject o, DependencyPropertyChangedEventArgs e)
        {
            WebBrowser browser = o as WebBrowser;
            // Other element types and null values are ignored, so setting null leaves the page
            // that is already shown.
            if (browser != null && e.NewValue != null)
            {
                // The loop makes at most five attempts and stops after the first success; if all
                // five throw COMException, it ends without rendering and without error.
                for (int i = 0; i < 5; i++)
                {
                    try
                    {
                        browser.NavigateToString(Convert.ToString(e.NewValue));
                    }
                    catch (COMException)
                    {
                        continue;
                    }

                    break;
                }
            }
        }
    }
}

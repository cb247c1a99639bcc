/*
 * Hosts a WebBrowser that shows log pages: after each load it scrolls to the bottom unless the
 * DetailView toggle is checked. When the control loads it subscribes to its window's Closing
 * event, so the browser is disposed as the window closes.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog.Views
{
    /// <summary>
    /// Interaction logic for DownloadLogView.xaml
    /// </summary>
    public partial class DownloadLogView : UserControl, IDisposable
    {
        public DownloadLogView()
        {
            InitializeComponent();
        }

        [Localizable(false)]
        private void WebBrowser_OnLoadCompleted(object sender, NavigationEventArgs e)
        {
            WebBrowser wb = sender as WebBrowser;
            if (wb != null)
            {
                // A null IsChecked counts as unchecked, so an indeterminate toggle still scrolls.
                if (!DetailView.IsChecked.GetValueOrDefault())
                {
                    // A javascript: URL runs the script against the current page rather than
                    // loading a new one, which scrolls to the end of the log.
                    wb.Navigate("javascript:window.scroll(0,document.body.scrollHeight);");
                }
            }
        }

        public void Dispose()
        {
            WebBrowserLogs?.Dispose();
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // GetWindow returns null when the control is not inside a window, and then no Closing
            // hook is made.
            Window window = Window.GetWindow(this);
            if (window != null)
            {
                window.Closing += Window_Closing;
            }
        }

        private void Window_Closing(object sender, CancelEventArgs e)
        {
            Dispose();
        }
    }
}

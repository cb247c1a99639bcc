/*
 * Runs a wizard page function inside a frame-hosted HostingPage and closes this window as a dialog
 * when the wizard returns. The host's Return event stores the returned item and sets DialogResult.
 * BrowseBack is bound to a handler that does nothing.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Navigation;


namespace TelmeVan.AccessUI.Wizards
{
    // core class for wizards
    public class MainWizardWindow<T> : NavigationWindow
    {
        private HostingPage<T> _wizardHost = null;
        /// <summary>
        /// Stays default(T) unless the wizard returns a non-null Result.
        /// </summary>
        private T _wizardItem;

        public T WizardItem
        {
            get { return _wizardItem; }
        }

        // constructor. provide the main wizard-host page.
        public MainWizardWindow(PageFunction<T> wizardPage)
        {
            // initial properties
            Width = 812;
            Height = 580;
            MinWidth = 400;
            MinHeight = 400;

            ShowsNavigationUI = false;

            // note -- this is an MSFT pattern
            _wizardHost = new HostingPage<T>(wizardPage);

            Frame frame = new Frame();
            frame.NavigationUIVisibility = NavigationUIVisibility.Hidden;
            frame.Margin = new Thickness(3);
            frame.Content = _wizardHost;
            this.Content = frame;

            // The empty OnBrowseBack handler is what this binding runs for BrowseBack.
            this.CommandBindings.Add(new CommandBinding(
                NavigationCommands.BrowseBack, OnBrowseBack));

            _wizardHost.Return += new ReturnEventHandler<T>(_wizardHost_Return);
        }

        static void OnBrowseBack(object sender, ExecutedRoutedEventArgs args)
        {
        }

        void _wizardHost_Return(object sender, ReturnEventArgs<T> e)
        {
            // Null event args or a null Result leave this false, which a ShowDialog caller sees as
            // cancelled.
            bool? dlgResult = false;

            if (e != null)
            {
                if (e.Result != null)
                {
                    _wizardItem = e.Result;
                    dlgResult = true;
                }
            }
            // Setting DialogResult throws unless this window was opened with ShowDialog.
            GetWindow(this).DialogResult = dlgResult;
            GetWindow(this).Close();
        }
    }
}

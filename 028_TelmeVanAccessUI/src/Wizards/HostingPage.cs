using System.Linq;
using System.Windows.Controls;
using System.Windows.Navigation;

namespace TelmeVan.AccessUI.Wizards
{
    /// <summary>
    /// This page hosts a wizard. It is responsible for translating a
    /// 'complete' event into a page navigation and filtering out events
    /// which otherwise would navigate the 'host' back
    /// </summary>
    /// <typeparam name="T">The type of wizard this host is managing</typeparam>
    public class HostingPage<T> : Page
    {
        private NavigationService _navigationService = null;
        private PageFunction<T> _pageFunction = null;
               
        public event ReturnEventHandler<T> Return;

        /// <summary>
        /// Constructs a HostingPage for a particular pagefunction
        /// </summary>
        /// <param name="wizardPage"></param>
        public HostingPage(PageFunction<T> wizardPage)
        {
            _pageFunction = wizardPage;
            Loaded += HostingPage_Loaded;
        }

        void HostingPage_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {            
            // navigate to the pagefunction
            _navigationService = NavigationService.GetNavigationService(this);
            // The handler is attached on every Loaded, so a page loaded more than once subscribes
            // again and would raise Return repeatedly.
            _pageFunction.Return += new ReturnEventHandler<T>(_pageFunction_Return);            
            // Navigation must wait for Loaded because the navigation service is only found once
            // the page sits inside the frame.
            _navigationService.Navigate(_pageFunction);
        }

        /// <summary>
        /// Runs when the wizard finishes; the host stays the current page, so removing the entry
        /// leaves nothing behind it to return to.
        /// </summary>
        void _pageFunction_Return(object sender, ReturnEventArgs<T> e)
        {
            // remove the back entry so that back doesn't go back to the pagefunction when done
            _navigationService.RemoveBackEntry();

            // propagate the return event once more (from this host to a caller)
            if (Return!=null)
            {
                // The original event args are passed on unchanged, so the caller sees the wizard's
                // own result.
                Return(this, e);
            }            
        }
    }
}

/*
 * Server configuration view whose Dispose passes disposal on to its data context.
 */
using System;
using System.Windows.Controls;
using MilestonePlugin.UI.ViewModels;

namespace MilestonePlugin.UI.Views
{
    public partial class ServerConfigView : UserControl
    {
        public ServerConfigView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The chained constructor loads the XAML before the view model is bound.
        /// </summary>
        public ServerConfigView(ServerConfigViewModel viewModel) : this()
        {
            DataContext = viewModel;
        }

        public void Dispose()
        {
            // Any IDisposable context is disposed, and a null or non-disposable one is skipped.
            if (DataContext is IDisposable)
            {
                (DataContext as IDisposable).Dispose();
            }
        }
    }
}

/*
 * View whose DataContext is a ServerConfigViewModel; Dispose releases it when it implements
 * IDisposable, and the parameterless constructor leaves the context unset.
 */
using System;
using System.Windows.Controls;
using TorviTra.UI.ViewModels;

namespace TorviTra.UI.Views
{
    public partial class ServerConfigView
    {
        public ServerConfigView()
        {
            InitializeComponent();
        }

        public ServerConfigView(ServerConfigViewModel viewModel)
            : this()
        {
            DataContext = viewModel;
        }

        public void Dispose()
        {
            (DataContext as IDisposable)?.Dispose();
        }
    }
}

// The host's commands that bind plug-in views to their view models: the TelmeVan WPF commands
// (TelmeVan.Common.Wpf) under the names the plug-ins use.
using System;

namespace PluginSupport.Commands
{
    public class RelayCommand : TelmeVan.Common.Wpf.RelayCommand
    {
        public RelayCommand(Action execute) : base(execute)
        {
        }
    }

    public class RelayCommand<T> : TelmeVan.Common.Wpf.RelayCommand<T>
    {
        public RelayCommand(Action<T> execute) : base(execute)
        {
        }
    }
}

// The host's view-model bases that the video plug-ins derive from: the TelmeVan WPF base
// (TelmeVan.Common.Wpf) under the names the plug-ins use.
namespace PluginSupport.ViewModels
{
    public abstract class NotifyPropertyChangedBase : TelmeVan.Common.Wpf.NotifyPropertyChangedBase
    {
    }

    /// <summary>View model of a window that the host can lock and unlock.</summary>
    public abstract class LockUnlockViewModel : NotifyPropertyChangedBase
    {
    }
}

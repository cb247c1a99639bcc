// The host's view-model bases that the video plug-ins derive from.
using System.ComponentModel;

namespace PluginSupport.ViewModels
{
    public abstract class NotifyPropertyChangedBase : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        protected virtual void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }

    /// <summary>View model of a window that the host can lock and unlock.</summary>
    public abstract class LockUnlockViewModel : NotifyPropertyChangedBase
    {
    }
}

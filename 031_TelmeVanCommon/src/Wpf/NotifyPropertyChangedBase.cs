using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace TelmeVan.Common.Wpf
{
  /// <summary>
  /// Base of the view models and models that WPF binds to: raises PropertyChanged for the property named,
  /// by default the calling property.
  /// </summary>
  public abstract class NotifyPropertyChangedBase : INotifyPropertyChanged
  {
    public event PropertyChangedEventHandler PropertyChanged;

    protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
    {
      PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
    }
  }
}

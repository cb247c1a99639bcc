using System;
using System.Windows.Input;

namespace TelmeVan.Common.Wpf
{
  /// <summary>A command that runs the action it was made with; always executable.</summary>
  public class RelayCommand : ICommand
  {
    private readonly Action _execute;

    public RelayCommand(Action execute)
    {
      _execute = execute ?? throw new ArgumentNullException(nameof(execute));
    }

    public event EventHandler CanExecuteChanged { add { } remove { } }

    public bool CanExecute(object parameter) => true;

    public void Execute(object parameter) => _execute();
  }

  /// <summary>A command that runs the action it was made with on the command parameter.</summary>
  public class RelayCommand<T> : ICommand
  {
    private readonly Action<T> _execute;

    public RelayCommand(Action<T> execute)
    {
      _execute = execute ?? throw new ArgumentNullException(nameof(execute));
    }

    public event EventHandler CanExecuteChanged { add { } remove { } }

    public bool CanExecute(object parameter) => true;

    public void Execute(object parameter) => _execute((T)parameter);
  }
}

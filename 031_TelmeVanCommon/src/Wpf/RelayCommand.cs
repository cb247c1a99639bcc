using System;
using System.Windows.Input;

namespace TelmeVan.Common.Wpf
{
  /// <summary>
  /// A command that runs the action it was made with; executable while its condition holds
  /// (always, without one), asked again whenever WPF re-queries its commands.
  /// </summary>
  public class RelayCommand : ICommand
  {
    private readonly Action _execute;
    private readonly Func<bool> _canExecute;

    public RelayCommand(Action execute)
    {
      _execute = execute ?? throw new ArgumentNullException(nameof(execute));
    }

    public RelayCommand(Action execute, Func<bool> canExecute) : this(execute)
    {
      _canExecute = canExecute;
    }

    public event EventHandler CanExecuteChanged
    {
      add { CommandManager.RequerySuggested += value; }
      remove { CommandManager.RequerySuggested -= value; }
    }

    public bool CanExecute(object parameter) => _canExecute == null || _canExecute();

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

using System.Windows.Input;

namespace TelmeVan.Common.Wpf
{
    /// <summary>
    /// A command together with the parameter it is to run with, kept in a menu or tool strip
    /// item's Tag until the item is clicked.
    /// </summary>
    public class CommandWithParam
    {
        public CommandWithParam(ICommand command, object parameter)
        {
            Command = command;
            Parameter = parameter;
        }

        public ICommand Command { get; private set; }

        public object Parameter { get; private set; }

        /// <summary>
        /// Runs the command with its parameter when the command allows it.
        /// </summary>
        public void Execute()
        {
            if (Command != null && Command.CanExecute(Parameter))
            {
                Command.Execute(Parameter);
            }
        }
    }
}

/*
 * Creates command objects by type, filling in the properties they need before use.
 */
using TelmeVan.AccessUI.CustomCommand.AlarmAcknowledge;
using TelmeVan.Access.Common;
using System.Windows.Forms;

namespace TelmeVan.AccessUI.CustomCommand
{
    public static class CommandFactory
    {
        /// <summary>
        /// Sets the point, the main-form methods and the owner form; a command built any other way
        /// must have Methods set before Asi is used.
        /// </summary>
        public static CustomCommandBase CreateCommand<T>(Form owner, AccessBO pointBo, IMainFormAccessMethods methods) where T : CustomCommandBase, new()
        {
            // Create an instance of the specified type.
            T command = new T();
            command.PointBO = pointBo;
            command.Methods = methods;
            command.Owner = owner;
            return command;
        }

        /// <summary>
        /// Only Owner is set, and the command is returned typed as object.
        /// </summary>
        internal static object CreateAcknowledgeCommand<T>(Form owner)
            where T : CommandAcknowledgeBase, new()
        {
            // Create an instance of the specified type.
            T command = new T();
            command.Owner = owner;
            return command;
        }
    }
}

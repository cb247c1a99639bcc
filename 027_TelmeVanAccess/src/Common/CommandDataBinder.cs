/*
 * Resolves type names for a BinaryFormatter while it reads queued command data. A name is accepted
 * only when it is the configured command type or a type nested inside it. The type is looked up
 * only in that command type's own assembly, and any other name raises a SerializationException.
 */
namespace TelmeVan.Access.Common
{
    using System;
    using System.Globalization;
    using System.Runtime.Serialization;

    /// <summary>
    /// Restricts deserialization of queued command data to a single command type and its nested types.
    /// </summary>
    internal sealed class CommandDataBinder : SerializationBinder
    {
        /// <summary>
        /// Must not be null, because BindToType reads its FullName and Assembly on every call.
        /// </summary>
        private readonly Type commandType;

        public CommandDataBinder(Type commandType)
        {
            this.commandType = commandType;
        }

        public override Type BindToType(string assemblyName, string typeName)
        {
            // Nested types carry a '+' after the outer name. For MERC_CMD_CARD_CREATE, a name
            // ending in '+StringSizeConst128AsString' therefore passes, while a null or unrelated
            // name skips to the throw.
            if (typeName != null &&
                (typeName == this.commandType.FullName ||
                 typeName.StartsWith(this.commandType.FullName + "+", StringComparison.Ordinal)))
            {
                // The assemblyName argument is ignored. A matching name that this assembly cannot
                // resolve returns null and also falls through to the exception.
                Type type = this.commandType.Assembly.GetType(typeName, false);

                if (type != null)
                {
                    return type;
                }
            }

            throw new SerializationException(string.Format(CultureInfo.InvariantCulture, "Unexpected type in command data: {0}", typeName));
        }
    }
}

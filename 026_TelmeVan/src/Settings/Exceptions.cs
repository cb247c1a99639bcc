/*
 * Four exception types for settings and configuration failures, each a thin subclass of
 * TelmeVanException that passes every constructor argument straight to the matching base
 * constructor and adds no state of its own. All four share one constructor set: a parameterless
 * form with a fixed default message, a plain message, a format string with arguments, a message
 * with an inner exception, an inner exception with a format string, and a protected serialization
 * form. Callers pick the type to signal which kind of settings problem occurred, while building
 * and formatting the message is left to the base class.
 */
using System;
using System.ComponentModel;
using System.Runtime.Serialization;

namespace TelmeVan.Settings
{
    /// <summary>
    /// [Serializable] together with the protected (SerializationInfo, StreamingContext) constructor
    /// lets formatter-based serialization rebuild this exception; without that constructor,
    /// deserializing this type fails at runtime.
    /// </summary>
    [Serializable]
    public class AppSettingsInitializationException : TelmeVanException
    {
        /// <summary>Constructor</summary>
        public AppSettingsInitializationException() : base("Invalid AppSettings configuration section specified")
        {
        }

        /// <summary>Constructor</summary>
        /// <param name="message">Message</param>
        public AppSettingsInitializationException(String message) : base(message)
        {
        }

        /// <summary>Constructor</summary>
        /// <param name="format">Format</param>
        /// <param name="args">Args</param>
        public AppSettingsInitializationException(String format, params Object[] args) : base(format, args)
        {
        }

        /// <summary>
        /// With a string and an Exception as the only arguments, as in ("load failed", ioEx), C#
        /// overload resolution prefers this constructor over the params format form, so ioEx
        /// becomes InnerException instead of a format argument.
        /// </summary>
        public AppSettingsInitializationException(String message, System.Exception ex) : base(message, ex)
        {
        }

        /// <summary>Constructor</summary>
        /// <param name="innerException">Inner Exception</param>
        /// <param name="format">Format</param>
        /// <param name="args">Args</param>
        public AppSettingsInitializationException(System.Exception innerException, [Localizable(false)] String format, params Object[] args) : base(innerException, format, args)
        {
        }

        /// <summary>Constructor</summary>
        protected AppSettingsInitializationException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }

    /// <summary>
    /// The parameterless constructor reuses the same default text as the initialization and section
    /// exceptions, so only the exception type, not its message, tells these cases apart.
    /// </summary>
    [Serializable]
    public class FileNotFoundConfigSection : TelmeVanException
    {
        /// <summary>Constructor</summary>
        public FileNotFoundConfigSection()
            : base("Invalid AppSettings configuration section specified")
        {
        }

        /// <summary>Constructor</summary>
        /// <param name="message">Message</param>
        public FileNotFoundConfigSection([Localizable(false)] String message)
            : base(message)
        {
        }

        /// <summary>Constructor</summary>
        /// <param name="format">Format</param>
        /// <param name="args">Args</param>
        public FileNotFoundConfigSection(String format, params Object[] args)
            : base(format, args)
        {
        }

        /// <summary>
        /// A call such as ("missing {0}", path) with a string path does not reach this constructor;
        /// path is not an Exception, so it binds to the format overload above.
        /// </summary>
        public FileNotFoundConfigSection(String message, System.Exception ex) : base(message, ex)
        {
        }

        /// <summary>Constructor</summary>
        /// <param name="innerException">Inner Exception</param>
        /// <param name="format">Format</param>
        /// <param name="args">Args</param>
        public FileNotFoundConfigSection(System.Exception innerException, String format, params Object[] args)
            : base(innerException, format, args)
        {
        }

        /// <summary>Constructor</summary>
        protected FileNotFoundConfigSection(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }

    /// <summary>
    /// The parameterless default message, "Invalid AppSettings section specified", is the one text
    /// here that differs from the other three types, which matters to any code or test that
    /// compares message strings.
    /// </summary>
    [Serializable]
    public class InvalidConfigurationValueException : TelmeVanException
    {
        /// <summary>Constructor</summary>
        public InvalidConfigurationValueException()
            : base("Invalid AppSettings section specified")
        {
        }

        /// <summary>Constructor</summary>
        /// <param name="message">Message</param>
        public InvalidConfigurationValueException([Localizable(false)] String message)
            : base(message)
        {
        }

        /// <summary>Constructor</summary>
        /// <param name="format">Format</param>
        /// <param name="args">Args</param>
        public InvalidConfigurationValueException(String format, params Object[] args)
            : base(format, args)
        {
        }

        /// <summary>
        /// As in the other types, an Exception passed as the second argument lands here and is kept
        /// as InnerException rather than formatted into the message.
        /// </summary>
        public InvalidConfigurationValueException(String message, System.Exception ex) : base(message, ex)
        {
        }

        /// <summary>Constructor</summary>
        /// <param name="innerException">Inner Exception</param>
        /// <param name="format">Format</param>
        /// <param name="args">Args</param>
        public InvalidConfigurationValueException(System.Exception innerException, String format, params Object[] args)
            : base(innerException, format, args)
        {
        }

        /// <summary>Constructor</summary>
        protected InvalidConfigurationValueException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }

    /// <summary>
    /// [Localizable(false)] on the message parameters only tells analyzers and designers that these
    /// strings need no translation; it has no effect on runtime behavior.
    /// </summary>
    [Serializable]
    public class InvalidConfigurationSectionException : TelmeVanException
    {
        /// <summary>Constructor</summary>
        public InvalidConfigurationSectionException() : base("Invalid AppSettings configuration section specified")
        {
        }

        /// <summary>Constructor</summary>
        /// <param name="message">Message</param>
        public InvalidConfigurationSectionException([Localizable(false)] String message) : base(message)
        {
        }

        /// <summary>Constructor</summary>
        /// <param name="format">Format</param>
        /// <param name="args">Args</param>
        public InvalidConfigurationSectionException(String format, params Object[] args) : base(format, args)
        {
        }

        /// <summary>
        /// A single string argument binds to the plain message constructor rather than the params
        /// form, because C# prefers a normal-form match over an expanded params match.
        /// </summary>
        public InvalidConfigurationSectionException(String message, System.Exception ex) : base(message, ex)
        {
        }

        /// <summary>Constructor</summary>
        /// <param name="innerException">Inner Exception</param>
        /// <param name="format">Format</param>
        /// <param name="args">Args</param>
        public InvalidConfigurationSectionException(System.Exception innerException, String format, params Object[] args) : base(innerException, format, args)
        {
        }

        /// <summary>Constructor</summary>
        protected InvalidConfigurationSectionException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}

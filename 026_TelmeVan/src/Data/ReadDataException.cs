/*
 * Exception for errors raised while reading data, derived from IDDataException. Each constructor
 * forwards its arguments to the base constructor of the same shape. The parameterless form uses
 * "Read Data Error".
 */
using System;
using System.Runtime.Serialization;
using System.ComponentModel;

namespace TelmeVan.Data
{
    [Serializable]
    public class ReadDataException : IDDataException
    {
        public ReadDataException()
            : base("Read Data Error")
        {
        }

        /// <summary>
        /// Localizable(false) marks the string for localization tooling and code analysis as not
        /// needing translation. It has no effect at run time.
        /// </summary>
        public ReadDataException(
              [Localizable(false)] string message)
            : base(message)
        {
        }

        public ReadDataException(string format, params object[] args)
            : base(format, args)
        {
        }

        public ReadDataException(
              [Localizable(false)] string message, Exception ex)
            : base(message, ex)
        {
        }

        public ReadDataException(Exception innerException, [Localizable(false)] string format,
            [Localizable(false)] params object[] args)
            : base(innerException, format, args)
        {
        }

        /// <summary>
        /// Deserialization constructor for the [Serializable] type.
        /// </summary>
        protected ReadDataException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}

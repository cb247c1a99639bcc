/*
 * Exception for errors raised while updating data, derived from IDDataException. Every constructor
 * forwards to the matching base constructor. The parameterless form uses "Update Data Error".
 */
using System;
using System.Runtime.Serialization;
using System.ComponentModel;

namespace TelmeVan.Data
{
    [Serializable]
    public class UpdateDataException : IDDataException
    {
        public UpdateDataException()
            : base("Update Data Error")
        {
        }

        public UpdateDataException(string message)
            : base(message)
        {
        }

        public UpdateDataException(string format, params object[] args)
            : base(format, args)
        {
        }

        public UpdateDataException(
              [Localizable(false)] string message, Exception ex)
            : base(message, ex)
        {
        }

        public UpdateDataException(Exception innerException, string format,
            [Localizable(false)] params object[] args)
            : base(innerException, format, args)
        {
        }

        /// <summary>
        /// Deserialization constructor, which lets the [Serializable] exception be reconstructed.
        /// </summary>
        protected UpdateDataException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}

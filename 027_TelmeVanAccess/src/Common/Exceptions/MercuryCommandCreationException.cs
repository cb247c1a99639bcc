using System;
using System.ComponentModel;
using System.Dynamic;
using System.Runtime.Serialization;

namespace TelmeVan.Access.Common.Exceptions
{
    /// <summary>
    /// Derives from TelmeVanException, so a handler catching that base also catches this type. It
    /// is serializable, so it can cross remoting or WCF fault boundaries that serialize exceptions.
    /// </summary>
    [Serializable]
    public class MissingFeatureException : TelmeVan.TelmeVanException
    {
        /// <summary>
        /// Uses the fixed message "Missing Feature Detected".
        /// </summary>
        public MissingFeatureException()
            : base("Missing Feature Detected")
        {
        }

        /// <summary>
        /// A call with a single string binds here rather than to the params overload. C# prefers a
        /// member applicable in normal form over one that applies only in expanded form.
        /// </summary>
        public MissingFeatureException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// The format and args are passed to the base constructor unchanged. Passing literal text
        /// that contains braces with no args still binds to the single-string overload above.
        /// </summary>
        public MissingFeatureException(string format, params object[] args)
            : base(format, args)
        {
        }

        /// <summary>
        /// A string followed by an Exception binds here, not to the params overload. The exception
        /// therefore becomes the InnerException rather than a format argument.
        /// </summary>
        public MissingFeatureException(string message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// The inner exception comes first, so this overload cannot be confused with the one above
        /// when args are also supplied.
        /// </summary>
        public MissingFeatureException(Exception innerException, string format, params object[] args)
            : base(innerException, format, args)
        {
        }

        /// <summary>
        /// Required so that [Serializable] deserialization can rebuild the exception. Removing it
        /// makes deserialization fail at runtime.
        /// </summary>
        protected MissingFeatureException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
    //
    // Summary:
    //     Exception class for Mercury Command Processing exceptions.
    [Serializable]
    public class MercuryCommandProcessingException : MercuryException
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="MercuryCommandProcessingException"/> class.
        /// </summary>
        public MercuryCommandProcessingException()
            : base("Mercury Command Processing Exception")
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MercuryCommandProcessingException"/> class.
        /// </summary>
        /// <param name="message">The message to be thrown with this exception.</param>
        public MercuryCommandProcessingException([Localizable(false)]string message)
            : base(message)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MercuryCommandProcessingException"/> class.
        /// </summary>
        /// <param name="format">The message format to be thrown with this exception.</param>
        /// <param name="args">The arguments to be inserted into the formatted message.</param>
        public MercuryCommandProcessingException(string format, params object[] args)
            : base(format, args)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MercuryCommandProcessingException"/> class.
        /// </summary>
        /// <param name="message">The message to be thrown with this exception.</param>
        /// <param name="ex">The inner exception that will be passed with this exception.</param>
        public MercuryCommandProcessingException(string message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MercuryCommandProcessingException"/> class.
        /// </summary>
        /// <param name="innerException">The inner exception that will be passed with this exception.</param>
        /// <param name="format">The message format to be thrown with this exception.</param>
        /// <param name="args">The arguments to be inserted into the formatted message.</param>
        public MercuryCommandProcessingException(Exception innerException, string format, params object[] args)
            : base(innerException, format, args)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MercuryCommandProcessingException"/> class.
        /// </summary>
        /// <param name="info">The info.</param>
        /// <param name="context">The context.</param>
        protected MercuryCommandProcessingException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }

    //
    // Summary:
    //     Exception class for Mercury exceptions.
    [Serializable]
    public class MercuryException : TelmeVan.TelmeVanException
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="MercuryException"/> class.
        /// </summary>
        public MercuryException()
            : base("Mercury Exception")
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MercuryException"/> class.
        /// </summary>
        /// <param name="message">The message to be thrown with this exception.</param>
        public MercuryException([Localizable(false)]string message)
            : base(message)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MercuryException"/> class.
        /// </summary>
        /// <param name="format">The message format to be thrown with this exception.</param>
        /// <param name="args">The arguments to be inserted into the formatted message.</param>
        public MercuryException(string format, params object[] args)
            : base(format, args)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MercuryException"/> class.
        /// </summary>
        /// <param name="message">The message to be thrown with this exception.</param>
        /// <param name="ex">The inner exception that will be passed with this exception.</param>
        public MercuryException(string message, Exception ex)
            : base(message, ex)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MercuryException"/> class.
        /// </summary>
        /// <param name="innerException">The inner exception that will be passed with this exception.</param>
        /// <param name="format">The message format to be thrown with this exception.</param>
        /// <param name="args">The arguments to be inserted into the formatted message.</param>
        public MercuryException(Exception innerException, string format, params object[] args)
            : base(innerException, format, args)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MercuryException"/> class.
        /// </summary>
        /// <param name="info">The info.</param>
        /// <param name="context">The context.</param>
        protected MercuryException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }

    //
    // Summary:
    //     Exception class for Mercury Command Creation exceptions.
    public class MercuryCommandCreationException : Exception
    {
        //
        // Summary:
        //     Initializes a new instance of the MercuryCommandCreationException class.
        public MercuryCommandCreationException()
        {
        }

        //
        // Summary:
        //     Initializes a new instance of the MercuryCommandCreationException class with
        //     a specified error message.
        //
        // Parameters:
        //   Message:
        //     The message that describes the error.
        public MercuryCommandCreationException(string Message)
            : base(Message)
        {
        }

        //
        // Summary:
        //     Initializes a new instance of the T:TelmeVan.Access.Common.Exceptions.MercuryCommandCreationException
        //     class with a specified error message and references to the exceptions that
        //     caused this exception to be raised.
        //
        // Parameters:
        //   Message:
        //     The message that describes the error.
        //
        //   InnerException:
        //     The exception that is the cause of the current exception. If the innerException
        //     parameter is not null, the current exception is raised in a catch block that
        //     handles the inner exception.
        public MercuryCommandCreationException(string Message, Exception InnerException)
            : base(Message, InnerException)
        {
        }

        //
        // Summary:
        //     Initializes a new instance of the MercuryCommandCreationException class with serialized data.
        //
        // Parameters:
        //   context:
        //     The System.Runtime.Serialization.StreamingContext that contains contextual information
        //     about the source or destination.
        //
        //   info:
        //     The System.Runtime.Serialization.SerializationInfo that holds the serialized
        //     object data about the exception being thrown.
        //
        // Exceptions:
        //   T:System.ArgumentNullException:
        //     The info parameter is null.
        //
        //   T:System.Runtime.Serialization.SerializationException:
        //     The class name is null or System.Exception.HResult is zero (0).
        protected MercuryCommandCreationException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}

using System;
using System.Runtime.Serialization;
using System.ComponentModel;

namespace TelmeVan.Runtime.Remoting
{
  /// <summary>
  /// Base class for all TelmeVan exceptions thrown
  /// from components located in the
  /// TelmeVan.Runtime.Remoting namespace.
  /// </summary>
  [Serializable]
  public class IDRemotingException : TelmeVanException
  {
    /// <overloads>
    /// Initializes a new instance of the
    /// IDRemotingException class.
    /// </overloads>
    /// <summary>
    /// Initializes a new instance of the
    /// IDRemotingException class.
    /// </summary>
    /// <remarks>
    /// This constructor instantiates the following
    /// properties:
    /// 
    /// <para>Message = "Remoting Error"</para>
    /// </remarks>
    public IDRemotingException() :
      base("Remoting Error")
    {}

    /// <summary>
    /// Initializes a new instance of the
    /// IDRemotingException class.
    /// </summary>
    /// <param name="message">
    /// The message to place in the Message property.
    /// </param>
    /// <remarks>
    /// This constructor instantiates the following
    /// properties:
    /// 
    /// <para>Message = message</para>
    /// </remarks>
    public IDRemotingException([Localizable(false)] string message) :
      base(message)
    {}

    /// <summary>
    /// Initializes a new instance of the
    /// IDRemotingException class.
    /// </summary>
    /// <param name="format">
    /// Format string (see System.String.Format()).
    /// </param>
    /// <param name="args">
    /// Array of objects to format.
    /// </param>
    /// <remarks>
    /// This constructor instantiates the following
    /// properties:
    /// 
    /// <para>Message = format-string formatted using the specified optional args</para>
    /// </remarks>
    public IDRemotingException(string format, params object[] args) :
      base(format, args)
    {}

    /// <summary>
    /// Initializes a new instance of the
    /// IDRemotingException class.
    /// </summary>
    /// <param name="message">
    /// The message to place in the Message property.
    /// </param>
    /// <param name="ex">
    /// The exception to place in the InnerException
    /// property.
    /// </param>
    /// <remarks>
    /// This constructor instantiates the following
    /// properties:
    /// 
    /// <para>Message = message</para>
    /// <para>InnerException = ex</para>
    /// </remarks>
    public IDRemotingException(string message, Exception ex) :
      base(message, ex)
    {}

    /// <summary>
    /// Initializes a new instance of the
    /// IDRemotingException class.
    /// </summary>
    /// <param name="innerException">
    /// The inner exception to be assigned to this
    /// exception.
    /// </param>
    /// <param name="format">
    /// Format string (see System.String.Format()).
    /// </param>
    /// <param name="args">
    /// Array of objects to format.
    /// </param>
    /// <remarks>
    /// This constructor instantiates the following
    /// properties:
    /// 
    /// <para>Message = format-string formatted using the specified optional args</para>
    /// <para>InnerException = innerException</para>
    /// </remarks>
    public IDRemotingException(Exception innerException, string format, params object[] args) :
      base(innerException, format, args)
    {}

    /// <summary>
    /// Constructs an IDRemotingException with serialized data.
    /// </summary>
    /// <param name="info">
    /// Serialization information
    /// </param>
    /// <param name="context">
    /// Streaming context
    /// </param>
    protected IDRemotingException(
      SerializationInfo info,
      StreamingContext context) :
      base(info, context)
    {}
  }
}

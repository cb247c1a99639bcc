using System;
using System.Runtime.Serialization;
using System.ComponentModel;

namespace TelmeVan.Runtime.Remoting.Channels
{
  /// <summary>
  /// An exception indicating an unsupported remoting
  /// channel count.
  /// </summary>
  [Serializable]
  public class UnsupportedChannelCountException : IDRemotingException
  {
    #region Constructors

    /// <overloads>
    /// Initializes a new instance of the
    /// UnsupportedChannelCountException class.
    /// </overloads>
    /// <summary>
    /// Initializes a new instance of the
    /// UnsupportedChannelCountException class.
    /// </summary>
    /// <remarks>
    /// This constructor instantiates the following
    /// properties:
    /// 
    /// <para>Message = "Unsupported Channel Count Error"</para>
    /// </remarks>
    public UnsupportedChannelCountException() :
      base("Unsupported Channel Count Error")
    {}

    /// <summary>
    /// Initializes a new instance of the
    /// UnsupportedChannelCountException class.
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
    public UnsupportedChannelCountException(
      [Localizable(false)] string message) :
      base(message)
    {}

    /// <summary>
    /// Initializes a new instance of the
    /// UnsupportedChannelCountException class.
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
    public UnsupportedChannelCountException(
      string format, params object[] args) :
      base(format, args)
    {}

    /// <summary>
    /// Initializes a new instance of the
    /// UnsupportedChannelCountException class.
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
    public UnsupportedChannelCountException(
      string message, Exception ex) :
      base(message, ex)
    {}

    /// <summary>
    /// Initializes a new instance of the
    /// UnsupportedChannelCountException class.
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
    public UnsupportedChannelCountException(
      Exception innerException, string format, params object[] args) :
      base(innerException, format, args)
    {}

    /// <summary>
    /// Constructs an UnsupportedChannelCountException
    /// with serialized data.
    /// </summary>
    /// <param name="info">
    /// Serialization information
    /// </param>
    /// <param name="context">
    /// Streaming context
    /// </param>
    protected UnsupportedChannelCountException(
      SerializationInfo info,
      StreamingContext context) :
      base(info, context)
    {}

    #endregion
  }
}

using System;
using System.Runtime.Serialization;
using System.ComponentModel;

namespace TelmeVan.Runtime.Remoting
{
  /// <summary>
  /// An exception indicating that a server or a client
  /// is already initialized.
  /// </summary>
  [Serializable]
  public class RemotingAlreadyInitializedException : IDRemotingException
  {
    #region Constructors

    /// <overloads>
    /// Initializes a new instance of the
    /// RemotingAlreadyInitializedException class.
    /// </overloads>
    /// <summary>
    /// Initializes a new instance of the
    /// RemotingAlreadyInitializedException class.
    /// </summary>
    /// <remarks>
    /// This constructor instantiates the following
    /// properties:
    /// 
    /// <para>Message = "Remoting Already Initialized"</para>
    /// </remarks>
    public RemotingAlreadyInitializedException() :
      base("Remoting Already Initialized")
    {}

    /// <summary>
    /// Initializes a new instance of the
    /// RemotingAlreadyInitializedException class.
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
    public RemotingAlreadyInitializedException(
      [Localizable(false)] string message) :
      base(message)
    {}

    /// <summary>
    /// Initializes a new instance of the
    /// RemotingAlreadyInitializedException class.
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
    public RemotingAlreadyInitializedException(
      string format, params object[] args) :
      base(format, args)
    {}

    /// <summary>
    /// Initializes a new instance of the
    /// RemotingAlreadyInitializedException class.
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
    public RemotingAlreadyInitializedException(
      string message, Exception ex) :
      base(message, ex)
    {}

    /// <summary>
    /// Initializes a new instance of the
    /// RemotingAlreadyInitializedException class.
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
    public RemotingAlreadyInitializedException(
      Exception innerException, string format, params object[] args) :
      base(innerException, format, args)
    {}

    /// <summary>
    /// Constructs an RemotingAlreadyInitializedException
    /// with serialized data.
    /// </summary>
    /// <param name="info">
    /// Serialization information
    /// </param>
    /// <param name="context">
    /// Streaming context
    /// </param>
    protected RemotingAlreadyInitializedException(
      SerializationInfo info,
      StreamingContext context) :
      base(info, context)
    {}

    #endregion
  }
}

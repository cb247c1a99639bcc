using System;
using System.ComponentModel;
using System.Runtime.Serialization;

namespace TelmeVan.Services
{
  /// <summary>
  /// Defines an unavailable state or condition where Services are unable to be located or the 
  /// service connectivity is unavailable
  /// </summary>
  [Serializable]
  public class ServicesUnavailableException : ServicesException
  {
    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesUnavailableException"/> class.
    /// </summary>
    public ServicesUnavailableException() : base("Services Unavailable") { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesUnavailableException"/> class.
    /// </summary>
    /// <param name="message">The exception message</param>
    public ServicesUnavailableException([Localizable(false)] string message) : base(message) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesUnavailableException"/> class.
    /// </summary>
    /// <param name="format">Exception message formatter</param>
    /// <param name="args">exception arguments for format</param>
    public ServicesUnavailableException(string format, params object[] args) : base(format, args) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesUnavailableException"/> class.
    /// </summary>
    /// <param name="message">The exception message</param>
    /// <param name="ex">The exception to wrap</param>
    public ServicesUnavailableException(string message, Exception ex) : base(message, ex) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesUnavailableException"/> class.
    /// </summary>
    /// <param name="innerException">The exception to wrap</param>
    /// <param name="format">Exception message formatter</param>
    /// <param name="args">Exception arguments for format</param>
    public ServicesUnavailableException(Exception innerException, string format, params object[] args) : base(innerException, format, args) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesUnavailableException"/> class.
    /// </summary>
    /// <param name="info">The serialization info</param>
    /// <param name="context">The streaming context</param>
    protected ServicesUnavailableException(SerializationInfo info, StreamingContext context) : base(info, context) { }
  }
}

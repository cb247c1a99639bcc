using System;
using System.ComponentModel;
using System.Runtime.Serialization;

namespace TelmeVan.Services
{
  /// <summary>
  /// Base Services exception type for all Services exception types
  /// </summary>
  [Serializable]
  public class ServicesException : TelmeVanException
  {
    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesException"/> class.
    /// </summary>
    public ServicesException() : base("Services Exception") { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesException"/> class.
    /// </summary>
    /// <param name="message">The exception message</param>
    public ServicesException([Localizable(false)] string message) : base(message) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesException"/> class.
    /// </summary>
    /// <param name="format">Exception message formatter</param>
    /// <param name="args">exception arguments for format</param>
    public ServicesException(string format, params object[] args) : base(format, args) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesException"/> class.
    /// </summary>
    /// <param name="message">The exception message</param>
    /// <param name="ex">The exception to wrap</param>
    public ServicesException(string message, Exception ex) : base(message, ex) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesException"/> class.
    /// </summary>
    /// <param name="innerException">The exception to wrap</param>
    /// <param name="format">Exception message formatter</param>
    /// <param name="args">Exception arguments for format</param>
    public ServicesException(Exception innerException, string format, params object[] args) : base(innerException, format, args) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesException"/> class.
    /// </summary>
    /// <param name="info">The serialization info</param>
    /// <param name="context">The streaming context</param>
    protected ServicesException(SerializationInfo info, StreamingContext context) : base(info, context) { }
  }
}

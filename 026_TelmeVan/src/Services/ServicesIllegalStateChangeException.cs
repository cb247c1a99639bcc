using System;
using System.Runtime.Serialization;

namespace TelmeVan.Services
{
  /// <summary>
  /// Defines an Illegal State detected in Services
  /// </summary>
  [Serializable]
  public class ServicesIllegalStateChangeException : ServicesException
  {
    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesIllegalStateChangeException"/> class.
    /// </summary>
    public ServicesIllegalStateChangeException() { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesIllegalStateChangeException"/> class.
    /// </summary>
    /// <param name="message">The exception message</param>
    public ServicesIllegalStateChangeException(string message) : base(message) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesIllegalStateChangeException"/> class.
    /// </summary>
    /// <param name="format">Exception message formatter</param>
    /// <param name="args">exception arguments for format</param>
    public ServicesIllegalStateChangeException(string format, params object[] args) : base(format, args) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesIllegalStateChangeException"/> class.
    /// </summary>
    /// <param name="message">The exception message</param>
    /// <param name="ex">The exception to wrap</param>
    public ServicesIllegalStateChangeException(string message, Exception ex) : base(message, ex) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesIllegalStateChangeException"/> class.
    /// </summary>
    /// <param name="innerException">The exception to wrap</param>
    /// <param name="format">Exception message formatter</param>
    /// <param name="args">Exception arguments for format</param>
    public ServicesIllegalStateChangeException(Exception innerException, string format, params object[] args) : base(innerException, format, args) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesIllegalStateChangeException"/> class.
    /// </summary>
    /// <param name="info">The serialization info</param>
    /// <param name="context">The streaming context</param>
    protected ServicesIllegalStateChangeException(SerializationInfo info, StreamingContext context) : base(info, context) { }
  }
}

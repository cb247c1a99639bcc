using System;
using System.ComponentModel;
using System.Runtime.Serialization;

namespace TelmeVan.Services.Meta
{
  /// <summary>
  /// Defines an host not found or other problem with the current host as it reports
  /// </summary>
  [Serializable]
  public class HostNotFoundServicesMetaException : ServicesMetaException
  {
    /// <summary>
    /// Initializes a new instance of the <see cref="HostNotFoundServicesMetaException"/> class.
    /// </summary>
    public HostNotFoundServicesMetaException() : base("Host Not Found") { }

    /// <summary>
    /// Initializes a new instance of the <see cref="HostNotFoundServicesMetaException"/> class.
    /// </summary>
    /// <param name="message">The exception message</param>
    public HostNotFoundServicesMetaException(string message) : base(message) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="HostNotFoundServicesMetaException"/> class.
    /// </summary>
    /// <param name="format">Exception message formatter</param>
    /// <param name="args">exception arguments for format</param>
    public HostNotFoundServicesMetaException([Localizable(false)] string format, params object[] args) : base(format, args) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="HostNotFoundServicesMetaException"/> class.
    /// </summary>
    /// <param name="message">The exception message</param>
    /// <param name="ex">The exception to wrap</param>
    public HostNotFoundServicesMetaException(string message, Exception ex) : base(message, ex) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="HostNotFoundServicesMetaException"/> class.
    /// </summary>
    /// <param name="innerException">The exception to wrap</param>
    /// <param name="format">Exception message formatter</param>
    /// <param name="args">Exception arguments for format</param>
    public HostNotFoundServicesMetaException(Exception innerException, string format, params object[] args) : base(innerException, format, args) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="HostNotFoundServicesMetaException"/> class.
    /// </summary>
    /// <param name="info">The serialization info</param>
    /// <param name="context">The streaming context</param>
    protected HostNotFoundServicesMetaException(SerializationInfo info, StreamingContext context) : base(info, context) { }
  }
}

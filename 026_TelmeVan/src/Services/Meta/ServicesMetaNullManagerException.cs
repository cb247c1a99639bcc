using System;
using System.Runtime.Serialization;

namespace TelmeVan.Services.Meta
{
  /// <summary>
  /// Defines the error where there is no available ServicesManager for the current ServicesMeta
  /// </summary>
  [Serializable]
  public class ServicesMetaNullManagerException : ServicesMetaException
  {
    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesMetaNullManagerException"/> class.
    /// </summary>
    public ServicesMetaNullManagerException() : base("Services Meta Missing Manager Error") { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesMetaNullManagerException"/> class.
    /// </summary>
    /// <param name="message">The exception message</param>
    public ServicesMetaNullManagerException(string message) : base(message) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesMetaNullManagerException"/> class.
    /// </summary>
    /// <param name="format">Exception message formatter</param>
    /// <param name="args">exception arguments for format</param>
    public ServicesMetaNullManagerException(string format, params object[] args) : base(format, args) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesMetaNullManagerException"/> class.
    /// </summary>
    /// <param name="message">The exception message</param>
    /// <param name="ex">The exception to wrap</param>
    public ServicesMetaNullManagerException(string message, Exception ex) : base(message, ex) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesMetaNullManagerException"/> class.
    /// </summary>
    /// <param name="innerException">The exception to wrap</param>
    /// <param name="format">Exception message formatter</param>
    /// <param name="args">Exception arguments for format</param>
    public ServicesMetaNullManagerException(Exception innerException, string format, params object[] args) : base(innerException, format, args) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesMetaNullManagerException"/> class.
    /// </summary>
    /// <param name="info">The serialization info</param>
    /// <param name="context">The streaming context</param>
    protected ServicesMetaNullManagerException(SerializationInfo info, StreamingContext context) : base(info, context) { }
  }
}

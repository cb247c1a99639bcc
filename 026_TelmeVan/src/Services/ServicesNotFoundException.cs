using System;
using System.Runtime.Serialization;

namespace TelmeVan.Services
{
  /// <summary>
  /// Defines an error where the Services were not found in the Services Directory
  /// </summary>
  [Serializable]
  public class ServicesNotFoundException : ServicesException
  {
    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesNotFoundException"/> class.
    /// </summary>
    public ServicesNotFoundException() : base("Services Not Found Error") { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesNotFoundException"/> class.
    /// </summary>
    /// <param name="message">The exception message</param>
    public ServicesNotFoundException(string message) : base(message) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesNotFoundException"/> class.
    /// </summary>
    /// <param name="format">Exception message formatter</param>
    /// <param name="args">exception arguments for format</param>
    public ServicesNotFoundException(string format, params object[] args) : base(format, args) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesNotFoundException"/> class.
    /// </summary>
    /// <param name="message">The exception message</param>
    /// <param name="ex">The exception to wrap</param>
    public ServicesNotFoundException(string message, Exception ex) : base(message, ex) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesNotFoundException"/> class.
    /// </summary>
    /// <param name="innerException">The exception to wrap</param>
    /// <param name="format">Exception message formatter</param>
    /// <param name="args">Exception arguments for format</param>
    public ServicesNotFoundException(Exception innerException, string format, params object[] args) : base(innerException, format, args) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="ServicesNotFoundException"/> class.
    /// </summary>
    /// <param name="info">The serialization info</param>
    /// <param name="context">The streaming context</param>
    protected ServicesNotFoundException(SerializationInfo info, StreamingContext context) : base(info, context) { }
  }
}

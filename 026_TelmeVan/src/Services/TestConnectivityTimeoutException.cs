using System;
using System.ComponentModel;
using System.Runtime.Serialization;

namespace TelmeVan.Services
{
  /// <summary>
  /// Defines a timeout waiting for a response from the service from a test connectivity message sent
  /// </summary>
  [Serializable]
  public class TestConnectivityTimeoutException : ServicesException
  {
    /// <summary>
    /// Initializes a new instance of the <see cref="TestConnectivityTimeoutException"/> class.
    /// </summary>
    public TestConnectivityTimeoutException() : base("Test Connection Timeout") { }

    /// <summary>
    /// Initializes a new instance of the <see cref="TestConnectivityTimeoutException"/> class.
    /// </summary>
    /// <param name="message">The exception message</param>
    public TestConnectivityTimeoutException(string message) : base(message) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="TestConnectivityTimeoutException"/> class.
    /// </summary>
    /// <param name="format">Exception message formatter</param>
    /// <param name="args">exception arguments for format</param>
    public TestConnectivityTimeoutException(string format, params object[] args) : base(format, args) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="TestConnectivityTimeoutException"/> class.
    /// </summary>
    /// <param name="message">The exception message</param>
    /// <param name="ex">The exception to wrap</param>
    public TestConnectivityTimeoutException(string message, Exception ex) : base(message, ex) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="TestConnectivityTimeoutException"/> class.
    /// </summary>
    /// <param name="innerException">The exception to wrap</param>
    /// <param name="format">Exception message formatter</param>
    /// <param name="args">Exception arguments for format</param>
    public TestConnectivityTimeoutException(Exception innerException, [Localizable(false)]string format, params object[] args) : base(innerException, format, args) { }

    /// <summary>
    /// Initializes a new instance of the <see cref="TestConnectivityTimeoutException"/> class.
    /// </summary>
    /// <param name="info">The serialization info</param>
    /// <param name="context">The streaming context</param>
    protected TestConnectivityTimeoutException(SerializationInfo info, StreamingContext context) : base(info, context) { }
  }
}

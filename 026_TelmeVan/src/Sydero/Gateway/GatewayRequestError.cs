/*
 * Records how a gateway request failed: an optional HTTP status code, a message and the exception,
 * if any.
 */
using System;
using System.Net;
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayRequestError
    {
        [DataMember]
        public HttpStatusCode? RequestStatusCode { get; set; }

        [DataMember]
        public string RequestErrorString { get; set; }

        [DataMember]
        public Exception RequestException { get; set; }

        /// <summary>
        /// An empty error has no status code (null, not a default code), an empty message and no
        /// exception.
        /// </summary>
        public GatewayRequestError()
        {
            RequestStatusCode = null;
            RequestErrorString = string.Empty;
            RequestException = null;
        }

        /// <summary>
        /// Sets all three at once; unlike the parameterless form, RequestStatusCode always ends up
        /// with a value.
        /// </summary>
        public GatewayRequestError(HttpStatusCode statusCode, string errorMessage, Exception exceptionObject)
        {
            RequestStatusCode = statusCode;
            RequestErrorString = errorMessage;
            RequestException = exceptionObject;
        }
    }
}

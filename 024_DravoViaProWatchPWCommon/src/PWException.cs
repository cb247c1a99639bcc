using System;
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWCommon
{
    [Serializable()]
    public class PWException : System.Exception
    {
        public PWException() : base() { }
        public PWException(string message) : base(message) { }
        public PWException(string message, System.Exception inner) : base(message, inner) { }

        // A constructor is needed for serialization when an
        // exception propagates from a remoting server to the client.
        protected PWException(SerializationInfo info,
            StreamingContext context) : base(info, context) { }
    }
}

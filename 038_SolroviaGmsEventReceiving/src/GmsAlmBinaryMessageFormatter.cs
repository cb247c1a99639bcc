/*
 * Moves raw byte arrays through message queue bodies with no framing: Write puts the given bytes
 * in the body, and Read returns the whole body as bytes.
 */
using System;
using System.Messaging;
using System.IO;

namespace Solrovia.Gms.EventReceiving
{
	class GmsAlmBinaryMessageFormatter : IMessageFormatter
	{
		#region IMessageFormatter Members

		public object Read(System.Messaging.Message m)
		{			
			byte[] buffer = new byte[m.BodyStream.Length];
			m.BodyStream.Read(buffer,0,(int)m.BodyStream.Length);
			return buffer;		
		}

		public void Write(System.Messaging.Message msg, object o)
		{
			byte[] b = (byte[])o;
			msg.UseDeadLetterQueue = false;
			// Messages not received within one minute expire and, with dead-lettering off, are
			// discarded.
			msg.TimeToBeReceived = new System.TimeSpan(0,1,0);

			msg.BodyStream = new MemoryStream();
			msg.BodyStream.Write(b,0,b.Length);
		}

		public bool CanRead(System.Messaging.Message msg)
		{
			return true;
		}

		public object Clone()
		{
			return this;
		}

		#endregion
	}
}

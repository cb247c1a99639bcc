using System;
using System.Messaging;
using System.Runtime.CompilerServices; //for thread-safe config
using System.IO;



namespace Solrovia.Gms.EventReceiving
{
	public class GmsEventSender
	{
		#region Const string declaration

		public const int NumMessageQueues = 3;
		
		#endregion



		#region Private data member

		public const string  DefaultMessageQueueName = "Solrovia_GMS_EventsReceiverQ";

		private MessageQueue[] _eventsQueue = new MessageQueue[NumMessageQueues];
		private string _queueName = DefaultMessageQueueName;

		#endregion


		#region Constructor

		public GmsEventSender()
		{			
			for(int i=0;i<NumMessageQueues; i++)
				_eventsQueue[i] = null;									
		}

		public GmsEventSender(string queueName)
		{
			for(int i=0;i<NumMessageQueues; i++)
				_eventsQueue[i] = null;	

			if( queueName == null || queueName.Length <= 0)
				_queueName = DefaultMessageQueueName;
			else
				_queueName = queueName;
		}

		#endregion


		#region Method

		public void AddServerLocationPrivateQueue()
		{
			AddServerLocation("localhost");
		}

		public void AddServerLocation()
		{
			AddServerLocation("localhost");
		}

		[MethodImpl(MethodImplOptions.Synchronized)]
		public void AddServerLocation(string serverLocation)
		{	
			string queueLocation;

			if ((serverLocation == null) ||(serverLocation == "")||(serverLocation == "localhost") )
			{				
				queueLocation = @".\Private$\"+_queueName;
			}
			else
			{
				queueLocation = @"FormatName:DIRECT=OS:"+serverLocation+@"\Private$\"+_queueName;				
			}

			try
			{
#if TRACE
				System.Diagnostics.Trace.WriteLine(@"Connecting to queue: " + queueLocation);
#endif
				InitialiseInMessageQueue(queueLocation);
			}
			catch(System.Exception e)
			{
#if TRACE
				System.Diagnostics.Trace.WriteLine(e.Message);
#endif
			}
			
		}

		private void InitialiseInMessageQueue(string queueLocation)
		{
			int nIndex = 0;

			for(nIndex = 0; nIndex < NumMessageQueues; nIndex++)
			{
				if(_eventsQueue[nIndex] == null)
					break;
			}

			if(_eventsQueue[nIndex] == null)
			{
				_eventsQueue[nIndex] = new MessageQueue(queueLocation);
				_eventsQueue[nIndex].Formatter = new GmsAlmBinaryMessageFormatter();
			}
		}

		#endregion Method

		#region Method -> SendEvent
		[MethodImpl(MethodImplOptions.Synchronized)]		
		public void SendGmsEvent(GMS_LOGALM logAlm)
		{
			byte[] b = logAlm.ToByteArray();
			int nCounter = 0;

			bool[] requiredInitial = new bool[NumMessageQueues];

			try
			{
				
				for(nCounter =0; nCounter <  NumMessageQueues; nCounter++)
				{
					if (_eventsQueue[nCounter] != null)
					{
						if (_eventsQueue[nCounter].CanWrite == true)
						{
							requiredInitial[nCounter] = true;
						}							
					}					
				}
				
			}
			catch(MessageQueueException MqE)
			{					
#if TRACE
				System.Diagnostics.Trace.WriteLine(MqE.Message);
#endif
			}


			try
			{
				for(nCounter = 0; nCounter < NumMessageQueues; nCounter++)
				{
					if (_eventsQueue[nCounter] != null)
					{
						if (requiredInitial[nCounter] == false)
						{
							string queueLocation = _eventsQueue[nCounter].Path;
							_eventsQueue[nCounter].Dispose();
							_eventsQueue[nCounter] = null;
							InitialiseInMessageQueue(queueLocation);							
						}							
					}					
				}
			}
			catch(MessageQueueException MqE)
			{					
#if TRACE
				System.Diagnostics.Trace.WriteLine(MqE.Message);
#endif
			}


			MessageQueueException lost = null;
			try
			{				
				for(nCounter =0; nCounter <  NumMessageQueues; nCounter++)
				{
					if (_eventsQueue[nCounter] != null)
					{
						try
						{
							if (_eventsQueue[nCounter].CanWrite == true)
							{
								_eventsQueue[nCounter].Send(b);
							}
						}
						catch(MessageQueueException MqE)
						{
							lost = MqE;
#if TRACE
							System.Diagnostics.Trace.WriteLine(MqE.Message);
#endif
						}
					}					
				}
			}
			catch(MessageQueueException MqE)
			{					
#if TRACE
				System.Diagnostics.Trace.WriteLine(MqE.Message);
#endif
			}
			if (lost != null)
				throw lost;
		}
		#endregion Method -> SendEvent

	}
}

/*
 * Forwards panel queries and commands to a remote IPanelCommandServices endpoint, reached over an
 * atcp channel on port 9000 under the name "PanelServices". Each public method checks IsAvailable
 * from the base class and fetches the typed service through GetAssertedServices, passing a label
 * that names the action. It then makes one remote call. When the service is unavailable or a call
 * throws, the query methods trace the error and return a default value. The two void methods
 * instead let the application exception handler decide whether to rethrow.
 */
using System;
using TelmeVan.Access.Common.Services;
using TelmeVan.Services;

namespace TelmeVan.Access.Common.Clients
{
    /// <summary>
    /// This accessor class exposes API methods that can be used to post commands to field panels in a multi-tiered environment
    /// </summary>
    [Serializable()]
	public class TestingPanelServiceClient : ApplicationServicesClientBase
	{
        /// <summary>
        /// Message attached to the ArgumentNullException that the constructor raises for a null or
        /// empty computer name.
        /// </summary>
        public static string ERROR_NULL_ARGUMENT = "The specified argument can not be NULL or Empty";
        // private members to indicate that an invalid value was specified to the command
        private const int INVALID_NUMBER_QUEUED = -1;		// invalid number of queued commands

		private string _sPanelServiceComputer = string.Empty;

        /// <summary>
        /// Setting this changes only the stored name; the endpoint handed to the base constructor
        /// was built from the constructor argument.
        /// </summary>
        public string Computer
        {
            get { return _sPanelServiceComputer;  }
            set { _sPanelServiceComputer = value; }
        }

        /// <summary>
        /// Constructor to initialize the service object using a specific location computer
        /// </summary>
        /// <param name="Computer">The location computer at which the service object resides</param>
        public TestingPanelServiceClient(string Computer) : base(new ServicesUrl(TelmeVan.Runtime.Remoting.Channels.ChannelType.atcp.ToString(), Computer, 9000, "PanelServices"))
        {
            try
            {
                // Check for NULL before assigning local members
                if (Computer == null || Computer.Equals(string.Empty))  // Check for NULL computer string
                {
                    // Both null and "" end up here; the catch below traces the exception and
                    // rethrows it, so construction fails.
                    throw new ArgumentNullException("Computer", ERROR_NULL_ARGUMENT);
                }

                _sPanelServiceComputer = Computer;
            }
            catch (Exception e)
            {
                System.Diagnostics.Trace.WriteLine(string.Format("Source:{0}, Description:{1}", e.Source, e.Message));
                throw e;
            }
        }

        /// <summary>
        /// Same service name used in the endpoint URL that the constructor builds.
        /// </summary>
        public override string ServicesName
        {
            get { return "PanelServices"; }
        }

        /// <summary>
        /// Matches the cast performed in GetAssertedServices at the end of the class.
        /// </summary>
        public override Type ServicesType
        {
            get { return typeof(IPanelCommandServices); }
        }

        public AttachStatus IsPanelAttached(int PanelNumber)
        {
            // Returned unchanged when the service is unavailable or the call throws, so callers
            // get Unspecified rather than an exception.
            AttachStatus eIsPanelAttachedStatus = AttachStatus.Unspecified;
            try
            {
                if (IsAvailable)
                    eIsPanelAttachedStatus = GetAssertedServices("IsPanelAttached").IsPanelAttached(PanelNumber);
            }
            catch (Exception e)
            {
                System.Diagnostics.Trace.WriteLine(string.Format("Source:{0}, Description:{1}", e.Source, e.Message));
            }
            return eIsPanelAttachedStatus;
        }

        public OnlineStatus IsPanelOnline(int PanelNumber)
        {
            OnlineStatus eIsPanelOnlineStatus = OnlineStatus.Unspecified;
            try
            {
                if (IsAvailable)
                    eIsPanelOnlineStatus = GetAssertedServices("IsPanelOnline").IsPanelOnline(PanelNumber);
            }
            catch (Exception e)
            {
                System.Diagnostics.Trace.WriteLine(string.Format("Source:{0}, Description:{1}", e.Source, e.Message));
            }

            return eIsPanelOnlineStatus;

        }

        public ulong NumberOfQueuedCommands(int PanelNumber)
        {
            // Zero comes back both when nothing is queued and when the service is unavailable or
            // fails, so callers cannot tell these cases apart.
            ulong lNumOfQueuedCommands = 0;
            try
            {
                if (IsAvailable)
                    lNumOfQueuedCommands = GetAssertedServices("NumberOfQueuedCommands").NumberOfQueuedCommands(PanelNumber);
            }
            catch (Exception e)
            {
                System.Diagnostics.Trace.WriteLine(string.Format("Source:{0}, Description:{1}", e.Source, e.Message));
            }
            return lNumOfQueuedCommands;
        }

        public void ServiceEnabledTransactions(bool bEnableTransactions)
        {
            try
            {
                if (IsAvailable)
                    GetAssertedServices("ServiceEnabledTransactions").ServiceEnabledTransactions(bEnableTransactions);
            }
            catch (Exception e)
            {
                System.Diagnostics.Trace.WriteLine(string.Format("Source:{0}, Description:{1}", e.Source, e.Message));
                // Unlike the query methods, failures here go to the application's exception
                // handler, and the exception propagates only when Handle returns true.
                if (AppContext.One.ExHandler.Handle(e))
                    throw e;
            }
        }
        
        public Entities.APICmdResponse SendCommandToPanel(MercuryCmd Command)
        {
            // A freshly constructed response is returned if the service is unavailable or the call
            // throws.
            Entities.APICmdResponse retVal = new Entities.APICmdResponse();
            try
            {
                if (IsAvailable)
                {
                    retVal = GetAssertedServices("SendCommandToPanel").SendCommandToPanel(Command);
                }
            }
            catch (Exception e)
            {
                System.Diagnostics.Trace.WriteLine(string.Format("Source:{0}, Description:{1}", e.Source, e.Message));
            }
            return retVal;
		}

        /// <summary>
        /// Hands the reply to the remote PushTestMessageOntoQueue, with the same
        /// handler-decides-rethrow error path as ServiceEnabledTransactions.
        /// </summary>
        public void PushMessageOntoQueue(Access.Common.ReplyClasses.SCPReply replyMessage)
		{
            try
            {
                if (IsAvailable)
                    GetAssertedServices("PushMessageOntoQueue").PushTestMessageOntoQueue(replyMessage);
            }
            catch (Exception e)
            {
                System.Diagnostics.Trace.WriteLine(string.Format("Source:{0}, Description:{1}", e.Source, e.Message));
                if (AppContext.One.ExHandler.Handle(e))
                    throw e;
            }
		}

        /// <summary>
        /// Hides the base method to return the panel-command interface; the cast throws
        /// InvalidCastException if the base returns an object of another type.
        /// </summary>
        protected TelmeVan.Access.Common.Services.IPanelCommandServices GetAssertedServices(string actionDescription)
        {
            return (TelmeVan.Access.Common.Services.IPanelCommandServices)base.GetAssertedServices(actionDescription);
        }
    }
}

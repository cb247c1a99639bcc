namespace TelmeVan.Access.Common
{
	using System;
	using System.Collections;
	using System.Xml.Serialization;
	using TelmeVan.Access.Common.Exceptions;
	using TelmeVan.Access.Common.ReplyClasses;
	using TelmeVan.Extensions;
	using TelmeVan.Premisys;

	/// <summary>
	/// Serves as a state container for the MercuryCmdManager class during asynchronous invokation
	/// of it's methods.
	/// </summary>
	/// <remarks>
	/// The class holds the exception if any thrown during async execution, the method being called, and the 
	/// MercuryCmdManager object that is performing the call. 
	/// </remarks>
	[Serializable()]
	public class MercuryCmdManagerAsyncState
	{
		private System.Exception _ex = null;
		private MercuryCmdManager _cmdMgr = null;
		private VoidIntSignatureHandler _AsyncCmd;

		/// <summary>
		/// The exception thrown during asynchronous execution, if any.
		/// </summary>
		public System.Exception Error
		{
			get
			{
				return this._ex;
			}
		}


		/// <summary>
		/// Intialzies a new instance of the MercuryCmdManagerAsyncState with the passed in method and commandmanager for executing async.
		/// </summary>
		/// <param name="handler">An Asynchronous Handler for a method accepting an integer param and returning nothing.</param>
		/// <param name="mgr">A MercuryCmdManager class</param>
		public MercuryCmdManagerAsyncState(VoidIntSignatureHandler handler, MercuryCmdManager mgr)
		{
			this._AsyncCmd = handler;
			this._cmdMgr = mgr;
		}

		/// <summary>
		/// Ends the execution of the async method invokation and cleansup exception and returns the associated command manager.
		/// </summary>
		/// <param name="result"></param>
		/// <returns></returns>
		public MercuryCmdManager EndInvoke(IAsyncResult result)
		{
			try
			{
				// Since we are calling this async, this will complete it's method call
				this._AsyncCmd.EndInvoke(result);
			}
			catch (System.Exception exception)
			{
				this._ex = exception;
			}

			return this._cmdMgr;
		}
	}


	/// <summary>
	/// Class used by the service to accept callbacks from the service for MercuryCmd class objects that are in a transient state
	/// </summary>
	public class MercuryCmdStatusReciever : MarshalByRefObject, IMercuryCmdStatusReciever
	{
		private MercuryCmd m_MercuryCmdObject = null;

		/// <summary>
		/// Constructor which accepts a mercurycmd class object,  which will be called back on receipt of status from the service.
		/// </summary>
		/// <param name="CommandObj">An object of type MercuryCmd</param>
		[System.ComponentModel.Localizable(false)]
		public MercuryCmdStatusReciever(MercuryCmd CommandObj)
		{
			try
			{
				m_MercuryCmdObject = CommandObj;
			}
			catch (System.Exception ex)
			{
				ex.WriteToTrace();

				if (TelmeVan.AppContext.One.ExHandler.Handle(ex))
					throw;
			}
		}

		/// <summary>
		/// Sets the status of the a mercurycmd class based on a reply from the service.
		/// </summary>
		/// <param name="statusObj">A status object containing the status of the a command executing by the service.</param>
		[System.ComponentModel.Localizable(false)]
		public void SetCmdStatus( SCPReplyCmndStatus statusObj)
		{
			try
			{
				m_MercuryCmdObject.CmdStatus = statusObj;
			}
			catch (System.Exception ex)
			{
				ex.WriteToTrace();

				if (TelmeVan.AppContext.One.ExHandler.Handle(ex))
					throw;
			}
		}
	}

	/// <summary>
	/// Manages the status of command sent to the service but have not had a status returned yet from the service.
	/// </summary>
	public class MercuryCommandPendingStatusManager
	{
		private Hashtable _pendingStatus;
		private bool _useThreadPoolForSetStatus;

        /// <summary>
        /// Returns the number of key/value pairs contained in the System.Collections.Hashtable. 
        /// </summary>
        public int Count
        {
            get
            {
                return this._pendingStatus.Count;
            }
        }

		/// <summary>
		/// Initializes an empty instance of the MercuryCommandPendingStatusManager using the app settings to indicate if we use the ThreadPool for callbacks
		/// </summary>
		[System.ComponentModel.Localizable(false)]
		public MercuryCommandPendingStatusManager():this(Convert.ToBoolean(ConfigValue.ReadValue("UseThreadPoolForSetStatus", "true")))
		{ }
		
		/// <summary>
		/// Initializes a new instance of the MercuryCmdPendingStatusManager class using the explicitly additional flags to specify 
		/// whether we do callbacks on the theadpool or run the complete process chain on the calling thread,
		/// </summary>
		/// <param name="useThreadPoolForSetStatus">A boolean indicating whether we use the thread pool for callbacks, if true we call from the thread pool, else we do not.</param>
		public MercuryCommandPendingStatusManager(bool useThreadPoolForSetStatus)
		{
			try
			{
				this._pendingStatus = Hashtable.Synchronized(new Hashtable());
				this._useThreadPoolForSetStatus = useThreadPoolForSetStatus;
			}
			catch (System.Exception ex)
			{
				ex.WriteToTrace();

				if (TelmeVan.AppContext.One.ExHandler.Handle(ex))
					throw;
			}
		}

		/// <summary>
		/// Adds a single entry for a command contating in the hashtable associated with the tagnumber passed in.
		///			Those additional enties are the receivers who want status.
		/// </summary>
		/// <param name="tagNumber">A Tagnumber associated with a command sent to the service</param>
		/// <param name="newEntry">The new receiver interested in being notified of the status when the command is complete</param>
		[System.ComponentModel.Localizable(false)]
		public void AddSingle(ulong tagNumber, IMercuryCmdStatusReciever newEntry)
		{
			try
			{
				ArrayList aCollection = ArrayList.Synchronized(new ArrayList());
			
				// if an entry already exists we need to extend it to avoid a clobber
				object pendingItem = this._pendingStatus[tagNumber];

				
				// If we have an item, we have an entry in the hashtable, and we need to extend 
				// the current entry to account for the callback
				if (pendingItem != null)
				{
					if (pendingItem is Wrapper_IMercuryCommandStatusReceiver)
					{
						aCollection.Add(pendingItem);
					}
					else if (pendingItem is ArrayList)
					{
						aCollection = (ArrayList)pendingItem;
					}
					else
					{
						throw new MercuryCommandProcessingException("Invalid Type Found:" + pendingItem.GetType().FullName);
					}

					// Add to the array
					aCollection.Add( new Wrapper_IMercuryCommandStatusReceiver(newEntry));
					
					// Store back
					this._pendingStatus[tagNumber] = aCollection;
				}
					// otherwise we need to create a new entry in the hastable for the new receiver.
				else
				{
					this._pendingStatus[tagNumber] = new Wrapper_IMercuryCommandStatusReceiver(newEntry);
				}
			}
			catch (System.Exception ex)
			{
				ex.WriteToTrace();

				if (TelmeVan.AppContext.One.ExHandler.Handle(ex))
					throw;
			}
		}

		/// <summary>
		/// Adds multiple wrapper entries for status from a single returned status tagnumber from the service
		/// </summary>
		/// <param name="tagNumbers">An Array of Tagnumbers whose commands will all receive a callback when one returns 
		///			status from the service.  This is done to allow one tagnumber to represent many commands.</param>
		/// <param name="newEntry">A receiver interested in taking action when the command(s) transitions out of a tranient state.</param>
		[System.ComponentModel.Localizable(false)]
		public void AddPartial(ulong[] tagNumbers, IMercuryCmdStatusReciever newEntry)
		{
			try
			{
                PartialCommandStatusManager aPCSMObj = new PartialCommandStatusManager(tagNumbers, newEntry);

				foreach (ulong tagNum in tagNumbers)
                    this._pendingStatus[tagNum] = aPCSMObj;
			}
			catch (System.Exception ex)
			{
				ex.WriteToTrace();

				if (TelmeVan.AppContext.One.ExHandler.Handle(ex))
					throw;
			}

		}

		/// <summary>
		/// Excutes an asyncrhounous HandleStatusCmd delegate for the passed in object.
		/// </summary>
		/// <param name="item1">An Wrapper_IMercuryCommandStatusReceiver containing our status receiver delegate</param> 
		/// <param name="item2">A SCPReplyCmndStatus class object holding the status of a command sent to the service</param>
		[System.ComponentModel.Localizable(false)]
		private static void CallHandleSatus(Wrapper_IMercuryCommandStatusReceiver item1, SCPReplyCmndStatus item2, DateTime item3)
		{
			try
			{
				TimeSpan queueDelay = DateTime.Now.Subtract(item3);

				if(queueDelay > TimeSpan.FromSeconds(1))
					System.Diagnostics.Debug.WriteLine("Thread pool delay {0} processing CallHandleSatus", queueDelay);

				item1.HandleStatus(item2);
			}
			catch (Exception e)
			{
				TelmeVan.AppContext.One.ExHandler.Handle(e);
			}
		}

		/// <summary>
		/// Retrieves the known callback object and sets the status.
		/// </summary>
		/// <param name="cmdStatus">Status to send to our command receivers</param>
		[System.ComponentModel.Localizable(false)]
		public void SetStatus(SCPReplyCmndStatus cmdStatus)
		{
			object pendingItem;

			try
			{
				// pull an object with the associated tagnumber from the hashtable
				pendingItem = this._pendingStatus[cmdStatus.SequenceNumber];

				// if we don't have anything we don't know who to call back, and we should silently consume
				if (pendingItem != null)
				{
					// if we have the expected type, execute the callback
					if (pendingItem is Wrapper_IMercuryCommandStatusReceiver)
					{
						// Remove from hashtable
						this._pendingStatus.Remove(cmdStatus.SequenceNumber);

						cmdStatus.PackingType = MercuryCmdPackingType.Single;

                        if (this._useThreadPoolForSetStatus == true)
                        {
                            var createTime = DateTime.Now;

                            //We do this via a delegate so that if for some reason the call back
                            //takes some amount of time it will not return control to the service
                            //which could potentially cause a timeout.
                            System.Threading.Tasks.Task.Factory.StartNew(() =>
                            {
                                CallHandleSatus(((Wrapper_IMercuryCommandStatusReceiver)pendingItem), cmdStatus, createTime);
                            });
                        }
                        else
                        {
                            ((Wrapper_IMercuryCommandStatusReceiver)pendingItem).HandleStatus(cmdStatus);
                        }
                    }
						// Handle the scenario where we have multiple commands bundled in a single status messages
						// and then we would start a task for each status receiver to allow them to do work concurrently,
						// instead of synchronously.
					else if (pendingItem is ArrayList)
					{
						// Remove from hashtable
						this._pendingStatus.Remove(cmdStatus.SequenceNumber);

						cmdStatus.PackingType = MercuryCmdPackingType.Bundled;

						ArrayList aCmdList = (ArrayList)pendingItem;
                        
						foreach (Wrapper_IMercuryCommandStatusReceiver item in aCmdList)
						{
                            if (this._useThreadPoolForSetStatus == true)
                            {
                                var createTime = DateTime.Now;

                                //We do this via a delegate so that if for some reason the call back
                                //takes some amount of time it will not return control to the service
                                //which could potentially cause a timeout.
                                Wrapper_IMercuryCommandStatusReceiver callback = item;

                                System.Threading.Tasks.Task.Factory.StartNew(() =>
                                {
                                    CallHandleSatus(callback, cmdStatus, createTime);
                                });
                            }
                            else
                            {
                                item.HandleStatus(cmdStatus);
                            }                           
						}
					}
						// Handle the ability to received partial status associated with one or more command tagnumbers
					else if (pendingItem is PartialCommandStatusManager)
					{
						PartialCommandStatusManager obj = (PartialCommandStatusManager)pendingItem;

						obj.SetStatus(cmdStatus);
						if (obj.HasCompleteStatus == true)
						{
							foreach (ulong num in obj.TagNumbers)
								this._pendingStatus.Remove(num);

							obj.SendCompleteStatus();
						}
					}
					else
					{
						throw new System.Exception(String.Format("Error An unexpected type was found in the value portion of the internal hashtable of the MercuryCmdPendingStatusManager class; {0}",
							pendingItem.GetType().FullName));
					}
				}
			}
			catch (System.Exception ex)
			{
                ex.WriteToTrace();

				if (TelmeVan.AppContext.One.ExHandler.Handle(ex))
					throw;
			}
		}
	}
}

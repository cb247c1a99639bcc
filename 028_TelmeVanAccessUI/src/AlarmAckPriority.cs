using System;
using System.Linq;

using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Security;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;


namespace TelmeVan.AccessUI
{
	#region Class AlarmAckPriority

	/// <summary>
	/// Summary description for AlarmAckPriority
	/// </summary>
	public class AlarmAckPriority : AccessBO
	{
		/// <summary>
		/// Bit set of the FLAG_ constants below. For example, 1 + 4 + 32 = 37 allows one-step
		/// acknowledge, requires notes and allows acknowledge all, and every other flag reads
		/// false.
		/// </summary>
		private int _nPriorityFlags;

		private string _SoundFile;
		#region Constants-- flags

		// flags
		private const int FLAG_AllowOneStepAcknowledge = 1;
		private const int FLAG_AllowOneStepClear = 2;
		private const int FLAG_RequiresNotes = 4;
		private const int FLAG_RequireUsernameAndPasswordToAcknowledge = 8;
		private const int FLAG_RequireUsernameAndPasswordToClear = 16;
		private const int FLAG_AllowAcknowledgeAll = 32;
		private const int FLAG_AllowClearAll = 64;
		#endregion  // Constants-- flags
		/// <summary>
		///   ID to Access Priority Table record
		/// </summary>
		public int AlarmAckPriorityID
		{
			get { return _nAlarmAckPriorityID; }
		}

		/// <summary>
		///   ID to AlarmPriority table record
		/// </summary>
		public int PriorityLevelID
		{
			get { return _nPriorityLevelID; }
			set { _nPriorityLevelID = value; }
		}

		/// <summary>
		///   Flags for acknowledge:clear
		/// </summary>
		public int PriorityFlags
		{
			get { return _nPriorityFlags; }
			set { _nPriorityFlags = value; }
		}

		/// <summary>
		///   Acknowledge All priority
		/// </summary>
		public bool AllowAcknowledgeAll
		{
			get
			{
				// A flag is on when its bit is set. Other bits in the value do not affect it.
				return ((_nPriorityFlags & FLAG_AllowAcknowledgeAll) > 0);
			}
		}

		/// <summary>
		///   Clear All priority
		/// </summary>
		public bool AllowClearAll
		{
			get
			{
				return ((_nPriorityFlags & FLAG_AllowClearAll) > 0);
			}
		}

		/// <summary>
		///   One step acknowlege priority
		/// </summary>
		public bool AllowOneStepAcknowledge
		{
			get
			{
				return ((_nPriorityFlags & FLAG_AllowOneStepAcknowledge) > 0);
			}
		}

		/// <summary>
		///   One step clear priority
		/// </summary>
		public bool AllowOneStepClear
		{
			get
			{
				return ((_nPriorityFlags & FLAG_AllowOneStepClear) > 0);
			}
		}

		/// <summary>
		///   Requires notes
		/// </summary>
		public bool RequiresNotes
		{
			get
			{
				return ((_nPriorityFlags & FLAG_RequiresNotes) > 0);
			}
		}

		/// <summary>
		///   User name and passcode to acknowledge
		/// </summary>
		public bool RequiresUserAndPassToAcknowledge
		{
			get
			{
				return ((_nPriorityFlags & FLAG_RequireUsernameAndPasswordToAcknowledge) > 0);
			}
		}

		/// <summary>
		///   User name and passcode to clear
		/// </summary>
		public bool RequiresUserAndPassToClear
		{
			get
			{
				return ((_nPriorityFlags & FLAG_RequireUsernameAndPasswordToClear) > 0);
			}
		}

		/// <summary>
		///   author: current user or set by the system
		/// </summary>
		public Guid Author
		{
			get
			{
				// If the author is empty assume the current identity
				if (_guidAuthorUserID == Guid.Empty)
				{
					_guidAuthorUserID = CurrentIDentity.UserId;
				}
				return _guidAuthorUserID;
			}
			set { _guidAuthorUserID = value; }
		}

	  public string SoundFile
	  {
	    get
	    {
	      return _SoundFile;
	    }
	    set { _SoundFile = value; }
	  }

		#region Class data

		private int _nAlarmAckPriorityID = -1;
		private int _nPriorityLevelID = -1;
		private Guid _guidAuthorUserID = Guid.Empty;

		#endregion  // Class data
		/// <summary>
		/// False only between Create and the next GetPropertiesDialog. That call resets it to true
		/// after passing it to the dialog.
		/// </summary>
		bool isEditMode = true;
		
		#region Constructors

		/// <summary>
		/// Construct an AlarmAckPriority object for viewing
		/// </summary>
		/// <param name="linkNode">
		///   An object containing the ID and persistence information for
		///   this persistent object instance.
		/// </param>
		public AlarmAckPriority(LinkNode linkNode) : base(linkNode)
		{
			_nAlarmAckPriorityID = linkNode.Id;
			Read();
		}

		/// <summary>
		/// Construct an AlarmAckPriority object for create or merge
		/// </summary>
		/// <param name="nAlarmAckPriorityID">The AlarmAckPriorityID the retrived AlarmAckPriority is to have</param>
		public AlarmAckPriority(int nAlarmAckPriorityID) : base(nAlarmAckPriorityID, null)
		{
			_nAlarmAckPriorityID = nAlarmAckPriorityID;
			// An unchanged timestamp after Read means no row was found, so the id is reset to -1
			// so that a later save creates a new record.
			Modified_TimeStamp = Constant.DefaultStartTimeDateTime;
			Read();
			if (Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
			{
				_nAlarmAckPriorityID = -1;
			}
		}

		/// <summary>
		/// Construct an AlarmAckPriority object for editing
		/// </summary>
		/// <param name="nAlarmAckPriorityID">The AlarmAckPriorityID the retrived AlarmAckPriority is to have</param>
		/// /// <param name="parent">The parent Access Object, should be a AlarmAckPriorityCollection</param>
		public AlarmAckPriority(int nAlarmAckPriorityID, object parent) : base(nAlarmAckPriorityID, parent)
		{
			_nAlarmAckPriorityID = nAlarmAckPriorityID;
			ReadCreateIfAbsent();
		}

		#endregion  // Constructors

		#region IAccessObject Interface Implementation

		/// <summary>
		/// Create a new record on persistent store with parameters provided.
		/// </summary>
		public override void Create()
		{
			try
			{
			  isEditMode = false;
        using (PremisysDataContext database = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
				{
					// The author is passed through Author, so an author that was never set is
					// sent as the current user.
					database.ID_AlarmAckPriorityLevelCreateUpdate(_nAlarmAckPriorityID, _nPriorityLevelID, _nPriorityFlags, Author, _SoundFile);
				}

				// Parent must be an AccessBOCollection, or the cast throws and the exception is
				// wrapped as a CreateDataException.
				string strParentNodeName = ((AccessBOCollection) Parent).ChildName;

				Name = strParentNodeName + " (ID: " + _nAlarmAckPriorityID + ")";
				Description = Constant.Description + strParentNodeName;

				base.Create();
				AssociateLinkNode(((AccessBOCollection) Parent).Link, TreeType.User, false);
			}
			catch (CreateDataException eex)
			{
				if (AppContext.One.ExHandler.Handle(eex))
				{
					throw;
				}
			}
			catch (Exception sysex)
			{
				sysex.WriteToTrace();

				CreateDataException eex = new CreateDataException(sysex, Constant.ExceptionFailAccessBoCreate, GetType().Name);
				// When the handler returns false the failure is swallowed, and the caller sees a
				// normal return.
				if (AppContext.One.ExHandler.Handle(eex))
				{
					throw eex;
				}
			}
		}

		/// <summary>
		/// Fill in access object with data from the store
		/// </summary>
		public override void Read()
		{
			try
			{
				using (PremisysDataContext database = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
				{
					var results = database.ID_AlarmAckPriorityLevelRead(_nAlarmAckPriorityID);
					// Only the first row returned is used. When there are no rows the fields keep
					// their earlier values and the base read is skipped.
					var row = results.FirstOrDefault();
					if (row != null)
					{
						_nAlarmAckPriorityID = row.AlarmAckPriorityLevel_ID;
						// The flags and the priority level are nullable in the result. A null
						// value makes .Value throw, and the exception is wrapped as a
						// ReadDataException.
						_nPriorityFlags = row.AlarmAckPriorityFlags.Value;
						_guidAuthorUserID = row.UserID;
					  _SoundFile = row.SoundFile;
						_nPriorityLevelID = row.PriorityLevel_ID.Value;
						base.Read();
					}
				}
			}
			catch (ReadDataException eex)
			{
				if (AppContext.One.ExHandler.Handle(eex))
				{
					throw;
				}
			}
			catch (Exception sysex)
			{
				sysex.WriteToTrace();

				ReadDataException eex = new ReadDataException(sysex, Constant.ExceptionFailAccessBoRead, GetType().Name);
				if (AppContext.One.ExHandler.Handle(eex))
				{
					throw eex;
				}
			}
		}

		/// <summary>
		/// Update an existing record on persistent store with parameters provided.
		/// </summary>
		public override void Update()
		{
			try
			{
        using (PremisysDataContext database = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
				{
					// Update passes the same values as Create, but through the SoundFile property,
					// which returns the same field.
					database.ID_AlarmAckPriorityLevelCreateUpdate(_nAlarmAckPriorityID, _nPriorityLevelID, _nPriorityFlags, _guidAuthorUserID, SoundFile);
				}

				base.Update();
			}
			catch (UpdateDataException eex)
			{
				if (AppContext.One.ExHandler.Handle(eex))
				{
					throw;
				}
			}
			catch (Exception sysex)
			{
				sysex.WriteToTrace();

				UpdateDataException eex = new UpdateDataException(sysex, Constant.ExceptionFailAccessBoUpdate, GetType().Name);
				if (AppContext.One.ExHandler.Handle(eex))
				{
					throw eex;
				}
			}
		}

		/// <summary>
		/// Delete an existing record from persistent store.
		/// </summary>
		public override void Delete()
		{
			try
			{
				using (PremisysDataContext database = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
				{
					// The delete procedure runs when it is called. SubmitChanges follows it with
					// no pending entity changes.
					database.ID_AlarmAckPriorityLevelDelete(_nAlarmAckPriorityID);
					database.SubmitChanges();
				}

				base.Delete();
			}
			catch (IDDataException eex)
			{
				if (AppContext.One.ExHandler.Handle(eex))
				{
					throw;
				}
			}
			catch (Exception sysex)
			{
				sysex.WriteToTrace();

				DeleteDataException eex = new DeleteDataException(sysex, Constant.ExceptionFailAccessBoDelete, GetType().Name);
				if (AppContext.One.ExHandler.Handle(eex))
				{
					throw eex;
				}
			}
		}

		/// <summary>
		/// Returns UI to display persistent access object properties
		/// </summary>
		/// <returns>PropertiesBase object</returns>
		public override PropertiesBase GetPropertiesDialog()
		{
			AlarmAckPriorityProperties prpAlarmAckPriority = new AlarmAckPriorityProperties(this,isEditMode);
      isEditMode = true;
			return prpAlarmAckPriority;
		}

		/// <summary>
		/// Get string representation of some business object
		/// </summary>
		/// <returns>string</returns>
		public override string ToString()
		{
			return Name;
		}

		#endregion
	}

	#endregion

}

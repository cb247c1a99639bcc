using System;
using System.Data;
using System.Data.SqlClient;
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
	#region Class AlarmAckTrigger

	/// <summary>
	/// Summary description for AlarmAckTrigger.
	/// </summary>
	[Serializable]
	public class AlarmAckTrigger : AccessBO
	{

		#region Property Accessors

		/// <summary>
		///   Alarm Acknowledge Trigger ID
		/// </summary>
		public int AlarmAckTriggerID
		{
			get { return _nAlarmAckTriggerID; }
		}

		/// <summary>
		///   Alarm Trigger Source type ID
		/// </summary>
		public int SourceType
		{
			get { return _nSourceType; }
			set { _nSourceType = value; }
		}

		/// <summary>
		///   Alarm Trigger source DBID
		/// </summary>
		public int SourceItemDBID
		{
			get { return _nSourceItemDBID; }
			set { _nSourceItemDBID = value; }
		}

		/// <summary>
		///   Alarm Acknowledge time period
		/// </summary>
		public int TimePeriod
		{
			get { return _nTimePeriodID; }
			set { _nTimePeriodID = value; }
		}

		/// <summary>
		///   Alarm transaction type ID
		/// </summary>
		public int TransactionType
		{
			get { return _nTransactionType; }
			set { _nTransactionType = value; }
		}

		/// <summary>
		///   Alarm transaction code
		/// </summary>
		public int TransactionCode
		{
			get { return _nTransactionCode; }
			set { _nTransactionCode = value; }
		}

		/// <summary>
		///   Alarm priority ID
		/// </summary>
		public int PriorityLevelID
		{
			get { return _nPriorityLevelID; }
			set { _nPriorityLevelID = value; }
		}

		/// <summary>
		///   Alarm acknowledge instructions
		/// </summary>
		public int AlarmAckInstructionID
		{
			get { return _nAlarmAckInstructionID; }
			set { _nAlarmAckInstructionID = value; }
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

		/// <summary>
		/// Alarm Sound File
		/// </summary>
		public string SoundFilePath
		{
			get { return _soundfilepath; }
			set { _soundfilepath = value; }
		}

		#endregion

		#region Class data

		/// <summary>
		/// -1 marks a trigger with no stored record. The create and update procedures receive it as
		/// the trigger id.
		/// </summary>
		private int _nAlarmAckTriggerID = -1;
		/// <summary>
		/// New triggers default to a panel source raising an alarm-type transaction.
		/// </summary>
		private int _nSourceType = (int) PremisysTypes.SourceType.Panel;
		private int _nSourceItemDBID = -1;
		private int _nTimePeriodID = -1;
		private int _nTransactionType = (int) PremisysTypes.TransactionType.Alarm;
		private int _nTransactionCode = -1;
		private int _nPriorityLevelID = -1;
		private int _nAlarmAckInstructionID = -1;
		private Guid _guidAuthorUserID = Guid.Empty;
    private string _soundfilepath = string.Empty;

    
		#endregion  // Class data
		
		/// <summary>
		/// False only between Create and the next GetPropertiesDialog. That call passes the flag to
		/// the dialog and then sets it back to true, so only the first dialog after creation opens
		/// in create mode.
		/// </summary>
		bool isEditMode = true;
		#region Constructors

		/// <summary>
		/// Construct an AlarmAckTrigger object for viewing
		/// </summary>
		/// <param name="linkNode">
		///   An object containing the ID and persistence information for
		///   this persistent object instance.
		/// </param>
		public AlarmAckTrigger(LinkNode linkNode) : base(linkNode)
		{
			_nAlarmAckTriggerID = linkNode.Id;
			Read();
		}
		
		/// <summary>
		/// Construct an AlarmAckTrigger object for create or merge
		/// </summary>
		/// <param name="nAlarmAckTriggerID">The AlarmAckTriggerID the retrived AlarmAckTrigger is to have</param>
		public AlarmAckTrigger(int nAlarmAckTriggerID) : base(nAlarmAckTriggerID, null)
		{
			_nAlarmAckTriggerID = nAlarmAckTriggerID;
			// The timestamp is set to the default start time so that an unchanged value after Read
			// shows that no row was found. In that case the id is reset to -1 so that a later save
			// creates a new record.
			Modified_TimeStamp = Constant.DefaultStartTimeDateTime;
			Read();
			if (Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
			{
				_nAlarmAckTriggerID = -1;
			}
		}

		/// <summary>
		/// Construct an AlarmAckTrigger object for editing
		/// </summary>
		/// <param name="nAlarmAckTriggerID">The AlarmAckTriggerID the retrived AlarmAckTrigger is to have</param>
		/// <param name="parent">The parent Access Object, should be an AccessBOCollection</param>
		public AlarmAckTrigger(int nAlarmAckTriggerID, object parent) : base(nAlarmAckTriggerID, parent)
		{
			_nAlarmAckTriggerID = nAlarmAckTriggerID;
			// The editing constructor reads the record or creates it when no record exists,
			// through the base class.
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
				SqlCommand sqlCmd = null;

        // Cleared before the database call, so even a failed create marks the next dialog as
        // create mode.
        isEditMode = false;
        using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
				{
					sqlCmd = new SqlCommand("ID_AlarmAckTriggerCreateUpdate", conn);
					sqlCmd.CommandType = CommandType.StoredProcedure;
					// Add and set the parameters used for this procedure
					AddCreateUpdateParameters(sqlCmd);

					conn.Open();
					sqlCmd.ExecuteNonQuery();
				}

				// Parent must be an AccessBOCollection. Any other parent makes this cast throw,
				// and the exception is wrapped as a CreateDataException.
				string strParentNodeName = ((AccessBOCollection) Parent).ChildName;
				Name = strParentNodeName + " (ID: " + _nAlarmAckTriggerID + ")";
				Description = Constant.Description + strParentNodeName;

				base.Create();
				// The new object is linked under the parent collection's node only after the base
				// create has run.
				AssociateLinkNode(((AccessBOCollection) Parent).Link, TreeType.User, false);
			}
			catch (CreateDataException exIDD)
			{
				// The handler decides whether the exception goes on to the caller. When it returns
				// false, the failure is swallowed and the method returns normally.
				if (AppContext.One.ExHandler.Handle(exIDD))
				{
					throw;
				}
			}
			catch (Exception exSys)
			{
				exSys.WriteToTrace();

				CreateDataException exIDD = new CreateDataException(exSys, Constant.ExceptionFailAccessBoCreate, GetType().Name);
				if (AppContext.One.ExHandler.Handle(exIDD))
				{
					throw exIDD;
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
				SqlCommand sqlCmd = null;
				SqlParameter sqlParam = null;

        using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
				{
					sqlCmd = new SqlCommand("ID_AlarmAckTriggerRead", conn);
					sqlCmd.CommandType = CommandType.StoredProcedure;
					sqlParam = new SqlParameter("@AlarmAckTrigger_ID", SqlDbType.Int);
					sqlParam.SetInt(_nAlarmAckTriggerID);
					sqlCmd.Parameters.Add(sqlParam);

					conn.Open();
					using (SqlDataReader sqlRdr = sqlCmd.ExecuteReader())
					{
						if (sqlRdr.Read())
						{
							_nAlarmAckTriggerID = sqlRdr["AlarmAckTrigger_ID"].GetInt();
							_nPriorityLevelID = sqlRdr["PriorityLevel_ID"].GetInt();
							_nSourceItemDBID = sqlRdr["SourceItemDBID"].GetInt();
							_nSourceType = sqlRdr["SourceType_ID"].GetInt();
							_nTimePeriodID = sqlRdr["TimePeriod_ID"].GetInt();
							_nTransactionCode = sqlRdr["TransactionCode"].GetInt();
							_nTransactionType = sqlRdr["TransactionType_ID"].GetInt();
                            _nAlarmAckInstructionID = sqlRdr["AlarmAckInstruction_ID"].GetInt();
						  _soundfilepath = sqlRdr["SoundFile"].GetString();
							base.Read();
						}
					}
					// A panel-sourced record whose transaction code is above 7 is read back as a
					// cabinet trigger, so the source type and source item are rewritten after the
					// reader closes. Codes of 7 or less stay as plain panel triggers.
					if (_nSourceType == (int) PremisysTypes.SourceType.Panel && _nTransactionCode > 7) AlterReadForCabinetTrigger();
				}
			}
			catch (ReadDataException exIDD)
			{
				if (AppContext.One.ExHandler.Handle(exIDD))
				{
					throw;
				}
			}
			catch (Exception exSys)
			{
				exSys.WriteToTrace();

				ReadDataException exIDD = new ReadDataException(exSys, Constant.ExceptionFailAccessBoRead, GetType().Name);
				if (AppContext.One.ExHandler.Handle(exIDD))
				{
					throw exIDD;
				}
			}
		}

		/// <summary>
		/// Update an existing record on persistent store with parameters provided.
		/// </summary>
		public override void Update()
		{
			// This runs before the try block and changes the fields themselves, so a cabinet
			// trigger is saved as a panel trigger pointing at one cabinet component's node. After
			// this call the object no longer holds the cabinet values the UI set. Any exception
			// thrown while reading the cabinet here is not wrapped as an UpdateDataException.
			AlterUpdateForCabinetTrigger();
			try
			{
				SqlCommand sqlCmd = null;

        using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
				{
					sqlCmd = new SqlCommand("ID_AlarmAckTriggerCreateUpdate", conn);
					sqlCmd.CommandType = CommandType.StoredProcedure;
					// Add and set the parameters used for this procedure
					AddCreateUpdateParameters(sqlCmd);
					conn.Open();
					sqlCmd.ExecuteNonQuery();
				}

				base.Update();
			}
			catch (UpdateDataException exIDD)
			{
				if (AppContext.One.ExHandler.Handle(exIDD))
				{
					throw;
				}
			}
			catch (Exception exSys)
			{
				exSys.WriteToTrace();

				UpdateDataException exIDD = new UpdateDataException(exSys, Constant.ExceptionFailAccessBoUpdate, GetType().Name);
				if (AppContext.One.ExHandler.Handle(exIDD))
				{
					throw exIDD;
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
				SqlCommand sqlCmd = null;
				SqlParameter sqlParam = null;

        using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
				{
					sqlCmd = new SqlCommand("ID_AlarmAckTriggerDelete", conn);
					sqlCmd.CommandType = CommandType.StoredProcedure;

					sqlParam = new SqlParameter("@AlarmAckTrigger_ID", SqlDbType.Int);
					sqlParam.SetInt(_nAlarmAckTriggerID);
					sqlCmd.Parameters.Add(sqlParam);

					conn.Open();
					sqlCmd.ExecuteNonQuery();
				}

				base.Delete();
			}
			catch (IDDataException exIDD)
			{
				if (AppContext.One.ExHandler.Handle(exIDD))
				{
					throw;
				}
			}
			catch (Exception exSys)
			{
				exSys.WriteToTrace();

				DeleteDataException exIDD = new DeleteDataException(exSys, Constant.ExceptionFailAccessBoDelete, GetType().Name);
				if (AppContext.One.ExHandler.Handle(exIDD))
				{
					throw exIDD;
				}
			}
		}

		/// <summary>
		/// Returns UI to display persistent access object properties
		/// </summary>
		/// <returns>PropertiesBase object</returns>
		public override PropertiesBase GetPropertiesDialog()
		{
			AlarmAckTriggerProperties prpAlarmAckTrigger = new AlarmAckTriggerProperties(this, isEditMode);
		  isEditMode = true;
			return prpAlarmAckTrigger;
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

		#region ICheckUserPermissions Interface Implementations

		/// <summary>
		/// Returns if the UI user has permission to do action on
		/// this access object
		/// </summary>
		/// <param name="permissionType"> The permission type need (eg Execute, Modify, Add Child) </param>
		/// <returns> true if user has that permission on this access object; False otherwise </returns>
		public override bool UserHasComponentPermission(AccessPermissionType permissionType)
		{
			bool hasPermission = true;
			// All permission checks go to the node-level helper for this object's node id.
			hasPermission &= SecurityPermissionHelper.UserHasComponentPermissionForAlarmAckTrigger(_nodeId, permissionType);
			return hasPermission;
		}

		#endregion

		#region Private helper functions

		/// <summary>
		/// Add the parameters to the sqlCmd object, invoked by
		/// the create or update methods only.
		/// </summary>
		private void AddCreateUpdateParameters(SqlCommand sqlCmd)
		{
			SqlParameter sqlParam = new SqlParameter("@AlarmAckTrigger_ID", SqlDbType.Int);
			sqlParam.SetInt(_nAlarmAckTriggerID);
			sqlCmd.Parameters.Add(sqlParam);

			// Source type, source item and transaction type are sent as SmallInt, so they must fit
			// in 16 bits.
			sqlParam = new SqlParameter("@SourceType_ID", SqlDbType.SmallInt);
			sqlParam.SetInt(_nSourceType);
			sqlCmd.Parameters.Add(sqlParam);

			sqlParam = new SqlParameter("@SourceItemDBID", SqlDbType.SmallInt);
			sqlParam.SetInt(_nSourceItemDBID);
			sqlCmd.Parameters.Add(sqlParam);

			sqlParam = new SqlParameter("@TransactionType_ID", SqlDbType.SmallInt);
			sqlParam.SetInt(_nTransactionType);
			sqlCmd.Parameters.Add(sqlParam);

			sqlParam = new SqlParameter("@TransactionCode", SqlDbType.Int);
			sqlParam.SetInt(_nTransactionCode);
			sqlCmd.Parameters.Add(sqlParam);

			sqlParam = new SqlParameter("@TimePeriod_ID", SqlDbType.Int);
			sqlParam.SetInt(_nTimePeriodID);
			sqlCmd.Parameters.Add(sqlParam);

			sqlParam = new SqlParameter("@PriorityLevel_ID", SqlDbType.Int);
			sqlParam.SetInt(_nPriorityLevelID);
			sqlCmd.Parameters.Add(sqlParam);

			sqlParam = new SqlParameter("@AlarmAckInstruction_ID", SqlDbType.Int);
			sqlParam.SetInt(_nAlarmAckInstructionID);
			sqlCmd.Parameters.Add(sqlParam);

			sqlParam = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
			// Reading Author here fills an empty author with the current user before it is saved.
			sqlParam.Value = Author;
			sqlCmd.Parameters.Add(sqlParam);

		  sqlParam = new SqlParameter("@SoundFile", SqlDbType.NVarChar);
		  sqlParam.Value = SoundFilePath;
		  sqlCmd.Parameters.Add(sqlParam);
		}

		/// <summary>
		/// Change data to support reading cabinet triggers by the user
		/// </summary>
		/// <remarks> cabinet triggers read in a way as to make the UI think
		/// that they... are panel triggers (since they run on the panel)
		/// however, due to an oversight, the panel sourcetype has 127 source DBIDs, NOT
		/// the correct cabinet nodeid:
		/// this routine ismply corrects the read function
		/// </remarks>
		private void AlterReadForCabinetTrigger()
		{
			// TI5484 - cabinets and panels have the same node id
			// this is a little hack to tell the code that this is a cabinet trigger
			// the real panel source type is 7
			_nSourceType = (int) PremisysTypes.SourceType.CabinetOrAssembly;
			// TI5100 begin
			// panel SourceItemDBID=-1 and a non-system cabinet may also have with -1 DBID so this check is needed
			if (_nSourceItemDBID != -1)
			{
				using (PremisysDataContext database = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
				{
					// Only a node in the cabinet namespace with this id is accepted. If none is
					// found, or the node has no parent, the source item stays the stored component
					// node id.
					Node results = database.Nodes.FirstOrDefault(s => s.NameSpace_ID == (int) PremisysTypes.NameSpace.Cabinet && s.Node_ID == _nSourceItemDBID);

					if (results != null)
					{
						if (results.Parent_Node_ID.HasValue)
						{
							// parent node id is actually the ID for the panel
							// which happens to be the same as the cabinet node id:
							_nSourceItemDBID = results.Parent_Node_ID.Value;
						}
					}
				}
			}			// TI5100 end
		}

		/// <summary>
		/// Alter certain attributes and settings to enable storing of deternimistic trigger
		/// type (cabinet or panel)
		/// </summary>
		/// <remarks>This function is part of the cabinet/panel source type/DBID chicken-egg
		/// problem that occured do to properly adhering to Node IDs for cabinets and
		/// panels (=poor design)
		/// - cabinet triggers sourcetypes are set to 7 when they should be 127
		/// - cabinet trigger source IDs are fixed to be the nodeid of some
		/// 	cabinet/panel component
		/// </remarks>
		private void AlterUpdateForCabinetTrigger()
		{
			// Only alarm-type triggers on a cabinet or assembly are remapped. Other transaction
			// types keep their source type and item as set.
			if ((_nSourceType == (int) PremisysTypes.SourceType.CabinetOrAssembly) &&
				(_nTransactionType == (int) PremisysTypes.TransactionType.Alarm))
			{
				_nSourceType = (int) PremisysTypes.SourceType.Panel;
				// A source item of -1 has no cabinet to look up, so only the source type is
				// changed.
				if (_nSourceItemDBID != -1)
				{
					// now fix the source DBID:
					Objects.Cabinet cabinet = new Objects.Cabinet(_nSourceItemDBID, null);
					cabinet.Read();
					// build the node id of the component assocated w/ the event
					// this is the replacement source ItemID:
					switch (_nTransactionCode)
					{
						case (int) PremisysTypes.DpiState.Active:
						case (int) PremisysTypes.DpiState.Forced:
						case (int) PremisysTypes.DpiState.Held:
							_nSourceItemDBID = cabinet.FrontDpiNodeId;
							break;
						case (int) PremisysTypes.DpiState.BackDpi + (int) PremisysTypes.DpiState.Active:
						case (int) PremisysTypes.DpiState.BackDpi + (int) PremisysTypes.DpiState.Forced:
						case (int) PremisysTypes.DpiState.BackDpi + (int) PremisysTypes.DpiState.Held:
							_nSourceItemDBID = cabinet.BackDpiNodeId;
							break;
						case (int) PremisysTypes.DpiState.MechLock + (int) PremisysTypes.DpiState.Active:
						case (int) PremisysTypes.DpiState.MechLock + (int) PremisysTypes.DpiState.Forced:
						case (int) PremisysTypes.DpiState.MechLock + (int) PremisysTypes.DpiState.Held:
							_nSourceItemDBID = cabinet.FrontMechLockNodeId;
							break;
						case (int) PremisysTypes.DpiState.BackMechLock + (int) PremisysTypes.DpiState.Active:
						case (int) PremisysTypes.DpiState.BackMechLock + (int) PremisysTypes.DpiState.Forced:
						case (int) PremisysTypes.DpiState.BackMechLock + (int) PremisysTypes.DpiState.Held:
							_nSourceItemDBID = cabinet.BackMechLockNodeId;
							break;
						case (int) PremisysTypes.DpiState.HasElecLock + (int) PremisysTypes.DpiState.Active:
						case (int) PremisysTypes.DpiState.HasElecLock + (int) PremisysTypes.DpiState.Forced:
							_nSourceItemDBID = cabinet.FrontElecLockNodeId;
							break;
						case (int) PremisysTypes.DpiState.BackElecLock + (int) PremisysTypes.DpiState.Active:
						case (int) PremisysTypes.DpiState.BackElecLock + (int) PremisysTypes.DpiState.Forced:
							_nSourceItemDBID = cabinet.BackElecLockNodeId;
							break;
						case (int) PremisysTypes.DpiState.MonitorPoints + (int) PremisysTypes.DpiState.Active:
						case (int) PremisysTypes.DpiState.MonitorPoints + (int) PremisysTypes.DpiState.Forced:
							_nSourceItemDBID = cabinet.TopMonitorPointNodeId;
							break;
						// Monitor points are told apart by adding MonitorPoint2 or MonitorPoint3
						// to the MonitorPoints offset. A code with neither maps to the top monitor
						// point.
						case (int) PremisysTypes.DpiState.MonitorPoints + (int) PremisysTypes.DpiState.MonitorPoint2 + (int) PremisysTypes.DpiState.Active:
						case (int) PremisysTypes.DpiState.MonitorPoints + (int) PremisysTypes.DpiState.MonitorPoint2 + (int) PremisysTypes.DpiState.Forced:
							_nSourceItemDBID = cabinet.LeftMonitorPointNodeId;
							break;
						case (int) PremisysTypes.DpiState.MonitorPoints + (int) PremisysTypes.DpiState.MonitorPoint3 + (int) PremisysTypes.DpiState.Active:
						case (int) PremisysTypes.DpiState.MonitorPoints + (int) PremisysTypes.DpiState.MonitorPoint3 + (int) PremisysTypes.DpiState.Forced:
							_nSourceItemDBID = cabinet.RightMonitorPointNodeId;
							break;
					}
				}
			}
		}


		#endregion
	}

	#endregion

}

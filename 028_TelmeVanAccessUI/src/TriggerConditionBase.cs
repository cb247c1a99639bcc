/*
 * Base properties form with three linked combo boxes: choosing a source type reloads the source
 * items and transaction types from stored procedures, and changing the transaction type rebuilds
 * the list of transaction codes. Each rebuild clears and refills one shared list and raises
 * NewTransactionCodeList with that same list instance. A combo's SelectedIndexChanged handler is
 * detached while its DataSource is swapped and reattached before the first item is selected, so
 * handlers run against fully bound data. LoadControls starts the chain by binding the source types
 * and selecting an entry, which sets off the source-type handler.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Security;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using AppContext = TelmeVan.AppContext;
using Building = TelmeVan.AccessUI.Objects.Global.Building;

namespace TelmeVan.AccessUI
{
	/// <summary>
	/// Subclasses override HandleSourceItemSelectedIndexChanged to react to source-item changes,
	/// and they receive code lists by subscribing to NewTransactionCodeList.
	/// </summary>
	[Serializable]
	public class TriggerConditionBase : PropertiesBase
	{
		/// <summary>
		/// Raised by OnNewTransactionCodeList each time PopulateTransactionCodesList finishes a
		/// rebuild.
		/// </summary>
		public delegate void NewTransactionCodeListEventHandler(object sender, TransactionCodeListEventArgs e);

		#region Member Variables
		/// <summary>
		/// Transaction type id removed from the transaction combo when the source type is
		/// SIOTamperedWith.
		/// </summary>
		private const int SioTamperedWithTransactionTypeId = 193;

		private int _nSCPNumber = -1;
	    /// <summary>
	    /// Forwarded to each TransactionDefinition built in PopulateTransactionCodesList.
	    /// </summary>
	    private bool _bIncludeSoftwareTransactions = true;
		/// <summary>
		/// Created once in the constructor and cleared and refilled on every rebuild rather than
		/// replaced, so a reference already handed to subscribers stays current.
		/// </summary>
		private IList<TransactionCodeDescriber> _listTransactionCodes;

        private System.ComponentModel.IContainer components;
		#endregion

		#region Protected Controls
		protected ComboBox _comboTransactionType;
		protected Label _lblTransactionType;
		protected ComboBox _comboSourceItem;
		protected Label _lblSourceItem;
		protected ComboBox _comboSourceType;
		protected Label _lblSourceType;
		#endregion

		#region Public Properties

		
		// these are passed in from the calling form
		public int SCP_ID
		{
			// Read on every source-type change, so it must be set before the source type is chosen
			// to affect the item list.
			get { return _nSCPNumber;	}
			set { _nSCPNumber = value; }
		}
	    public bool IncludeSoftwareTransactions
	    {
	        get { return _bIncludeSoftwareTransactions; }
	        set { _bIncludeSoftwareTransactions = value; }
	    }

	    /// <summary>
	    /// Convert.ToInt32 turns a null SelectedValue into 0, so with nothing selected this reads
	    /// 0.
	    /// </summary>
	    public int SourceType
		{
			get
			{
				return Convert.ToInt32(this._comboSourceType.SelectedValue);
			}

			set
			{
				// Assigning SelectedValue fires SelectedIndexChanged when the selection moves,
				// which reloads items, transaction types and codes.
				this._comboSourceType.SelectedValue = value;
			}
		}

		public int SourceItem
		{
			get
			{
				// With the UserGroup source type, this is the group_id, so the added "any" entry
				// reads -1.
				return Convert.ToInt32(this._comboSourceItem.SelectedValue);
			}

			set
			{
				// Triggers _comboSourceItem_SelectedIndexChanged and so
				// HandleSourceItemSelectedIndexChanged when the selection moves.
				this._comboSourceItem.SelectedValue = value;
			}
		}

		public int TransactionType
		{
			get
			{
				// Reads 0 when the transaction list is empty, because SelectedValue is then null.
				return Convert.ToInt32(this._comboTransactionType.SelectedValue);
			}

			set
			{
				// A change fires the transaction handler, which rebuilds the code list for the
				// current source type.
				this._comboTransactionType.SelectedValue = value;
			}
		}

		public IList<TransactionCodeDescriber> TransactionCodes
		{
			get
			{
				return _listTransactionCodes;
			}

			set
			{				
				// The replacement is what later rebuilds clear and fill, so it must not be null
				// before a source or transaction change occurs.
				_listTransactionCodes = value;
			}
		}
		#endregion

		#region Events
		public event NewTransactionCodeListEventHandler NewTransactionCodeList;
		#endregion

		/// <summary>
		/// Chains with -1, the "no controller" value.
		/// </summary>
		public TriggerConditionBase()
            : this(-1)
		{
		}

        /// <summary>
        /// scpId is stored as SCP_ID; -1 means no controller has been set.
        /// </summary>
        public TriggerConditionBase(int scpId)
		{
			// Stored before InitializeComponent; that method only attaches handlers and sets no
			// data sources, so no handler runs before the code list below exists.
			this._nSCPNumber = scpId;
			// This call is required by the Windows Form Designer.
			this.InitializeComponent();
            this._listTransactionCodes = new List<TransactionCodeDescriber>();
		}

        [Localizable(false)]
		private void _comboSourceType_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
			    // Index 0 gets no tooltip, so the first entry keeps whatever tooltip was set
			    // before.
			    if( _comboSourceType.SelectedIndex > 0 )
			    {
			        DataRowView drvSourceType = (DataRowView) _comboSourceType.SelectedItem;
			        _ToolTip.SetToolTip(_comboSourceType, drvSourceType["Description"].ToString());
			    }

			    // Groups come from the data context rather than the stored procedure and bind on
			    // display_name and group_id, not on Name and Node_ID.
			    if (SourceType == (int) MercurySCPTransSrcType.UserGroup)
				{
					// Detached so that clearing and rebinding the data source does not run the
					// item handler, which casts SelectedItem to Group or DataRowView, against a
					// half-built list.
					_comboSourceItem.SelectedIndexChanged -= new System.EventHandler(this._comboSourceItem_SelectedIndexChanged);
					this._comboSourceItem.DataSource = null;
					this._comboSourceItem.DisplayMember = "display_name";
					this._comboSourceItem.ValueMember = "group_id";
					this._comboSourceItem.DataSource = GetUserGroups();
					_comboSourceItem.SelectedIndexChanged += new System.EventHandler(this._comboSourceItem_SelectedIndexChanged);

					// Selecting index 0 after reattaching fires the item handler once against the
					// new list.
					if (this._comboSourceItem.Items.Count > 0)
					{
						this._comboSourceItem.SelectedIndex = 0;
					}
				}
				else
				{
					using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
					{
						//First, build the SourceItem list for the selected source type.
						SqlCommand cmd = new SqlCommand("ID_GetSourceItemsForSourceType", conn);
						cmd.CommandType = CommandType.StoredProcedure;

						SqlParameter dbparam = new SqlParameter("@SourceTypeID", SqlDbType.SmallInt);
					
						SqlParamHelper.SetInt(dbparam, (int)this.SourceType);

						cmd.Parameters.Add(dbparam);

						dbparam = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
						// TimeZone items are queried with -1 instead of the chosen controller.
						if (this.SourceType != (int)MercurySCPTransSrcType.TimeZone)
						{
							SqlParamHelper.SetInt(dbparam, SCP_ID);
						}
						else // This is populated regardless of the SCP chosen on initial dialog
						{
							SqlParamHelper.SetInt(dbparam, -1);
						}
						cmd.Parameters.Add(dbparam);

						DataTable dtSourceItem = new DataTable();
						using (SqlDataAdapter adap = new SqlDataAdapter(cmd))
						{
							adap.Fill(dtSourceItem);
						}

						// Clearing DataSource here removes the old items even if the query
						// returned rows of a type the combo cannot show.
						this._comboSourceItem.SelectedIndexChanged -= new System.EventHandler(this._comboSourceItem_SelectedIndexChanged);
						this._comboSourceItem.DataSource = null;
						this._comboSourceItem.SelectedIndexChanged += new System.EventHandler(this._comboSourceItem_SelectedIndexChanged);

						if (dtSourceItem != null)
						{
							String nodeTypeDescription = string.Empty;
							// Maps the source type to the object type name that CreateFilteredView
							// uses to filter rows by Node_ID; types with no case pass
							// string.Empty.
							switch ((MercurySCPTransSrcType) (short) this.SourceType)
							{
								case MercurySCPTransSrcType.ACRRelay:
								case MercurySCPTransSrcType.TempFixedAccessLevel:
								case MercurySCPTransSrcType.TempElevatedAccessLevel:
								case MercurySCPTransSrcType.TimeBasedAntiPassback:
								case MercurySCPTransSrcType.AntiPassbackReset:
								case MercurySCPTransSrcType.TempFixedTimeZone:
									nodeTypeDescription = typeof(ACR).ToString();
									break;
								case MercurySCPTransSrcType.AccessArea:
									nodeTypeDescription = typeof(AccessArea).ToString();
									break;
								case MercurySCPTransSrcType.ControlPoint:
									nodeTypeDescription = typeof(ControlPoint).ToString();
									break;
								case MercurySCPTransSrcType.MonitorPoint:
									nodeTypeDescription = typeof(MonitorPoint).ToString();
									break;
								case MercurySCPTransSrcType.AlarmPointGroup:
									nodeTypeDescription = typeof(AlarmPointGroup).ToString();
									break;
								case MercurySCPTransSrcType.TriggerProcedures:
									nodeTypeDescription = typeof(TriggerProcedure).ToString();
									break;
                                case MercurySCPTransSrcType.TimeZone:
									nodeTypeDescription = typeof(TimeZone).ToString();
									break;
								case MercurySCPTransSrcType.Trigger:
									nodeTypeDescription = typeof(Trigger).ToString();
									break;
								case MercurySCPTransSrcType.OutputRelay:
								case MercurySCPTransSrcType.AuxRelayModule:
								case MercurySCPTransSrcType.SIOAntiPassbackReset:
								case MercurySCPTransSrcType.WatchdogTimer:
									nodeTypeDescription = typeof(SIO).ToString();
									break;
								case MercurySCPTransSrcType.SwitchChan:
								case MercurySCPTransSrcType.SingleCtrlReader:
									nodeTypeDescription = typeof(SCP).ToString();
									break;
                                case MercurySCPTransSrcType.UINTypeCabinet:
                                    nodeTypeDescription = typeof(TelmeVan.AccessUI.Objects.Cabinet).ToString();
								    break;
								case MercurySCPTransSrcType.Building:
									nodeTypeDescription = typeof(Building).ToString();
									break;
							}

							// Detached again because binding the new view below changes the
							// selection.
							_comboSourceItem.SelectedIndexChanged -= new System.EventHandler(this._comboSourceItem_SelectedIndexChanged);

							this._comboSourceItem.DisplayMember = "Name";
							this._comboSourceItem.ValueMember = "Node_ID";
							// The combo shows only rows that remain after the security permission
							// filter, so its item count can be lower than the query's row count.
							this._comboSourceItem.DataSource = SecurityPermissionHelper.CreateFilteredView(dtSourceItem, "Node_ID", nodeTypeDescription);

							_comboSourceItem.SelectedIndexChanged += new System.EventHandler(this._comboSourceItem_SelectedIndexChanged);

							if (this._comboSourceItem.Items.Count > 0)
							{
								this._comboSourceItem.SelectedIndex = 0;
							}
						}
					}
				}

				using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
				{
					//Second, change the Transation list based on the selected source type.
					SqlCommand sqlCommand = new SqlCommand("ID_GetTransactionTypeForSourceType", conn);
					sqlCommand.CommandType = CommandType.StoredProcedure;

					SqlParameter dbparam = new SqlParameter("@SourceTypeID", SqlDbType.SmallInt);

					SqlParamHelper.SetInt(dbparam, (int)this.SourceType);						
					sqlCommand.Parameters.Add(dbparam);

					DataTable dtTransaction = new DataTable();
					using (SqlDataAdapter adap = new SqlDataAdapter(sqlCommand))
					{
						adap.Fill(dtTransaction);
					}

					DataView view = dtTransaction.DefaultView;
					// The culture filter is set on the view, but the log rows below are removed
					// from the table itself, so ToTable later copies only rows that pass both
					// steps.
					view.RowFilter = "Culture = " + Thread.CurrentThread.CurrentCulture.AdjustedLCID();

					// remove log on and log off transaction from the transaction list.
					// these items are now handled in the SecurityAlarm condition screen.
					string filter = string.Format("TransactionType_ID = {0} OR TransactionType_ID = {1}", (int)MercurySCPTransType.paLogOn, (int)MercurySCPTransType.paLogOff);                        
					// Select returns an array first, so rows can be removed without changing the
					// collection while it is being enumerated.
					DataRow[] logRows = dtTransaction.Select(filter);
					foreach (DataRow logRow in logRows)
					{
						dtTransaction.Rows.Remove(logRow);
					}
					this._comboTransactionType.SelectedIndexChanged -= new System.EventHandler(this._comboTransactionType_SelectedIndexChanged);
					this._comboTransactionType.DataSource = null;
					this._comboTransactionType.DisplayMember = "Name";
					this._comboTransactionType.ValueMember = "TransactionType_ID";
					// ToTable makes a detached copy, so the combo is not tied to the fetched table
					// or its filtered view.
					DataView view2 = view.ToTable().DefaultView;
					this._comboTransactionType.DataSource = view2;
					_comboTransactionType.SelectedIndexChanged += new System.EventHandler(this._comboTransactionType_SelectedIndexChanged);

					if (_comboTransactionType.Items.Count > 0)
					{
						// PRM-38668 - filter out the 'SIO Tampered With' transaction; it can currently have no alarm transaction codes
						if ((MercurySCPTransSrcType)(short)SourceType == MercurySCPTransSrcType.SIOTamperedWith)
						{				
                            // The data source is replaced with a new view over a fresh copy that
                            // excludes this id, so this exclusion is applied after the log-row
                            // removal.
                            string sioTamperFilter = string.Format("{0} NOT IN ({1})", "TransactionType_ID", SioTamperedWithTransactionTypeId);
                            this._comboTransactionType.DataSource = new DataView(view.ToTable(), sioTamperFilter, string.Empty, DataViewRowState.CurrentRows);
						}

						// Setting the index after reattaching lets the transaction handler run for
						// the first entry.
						this._comboTransactionType.SelectedIndex = 0;
					}
				}

				// Runs even when no transaction is selected; TransactionType then reads 0, so the
				// code list is still cleared and the event still fires.
				PopulateTransactionCodesList(SourceType, TransactionType);
			}
			catch (Exception ex)
			{
				// Traced and sent to the global handler only; unlike the other two handlers, this
				// one does not call HandlePropertiesDialogError.
				ex.WriteToTrace();
				AppContext.One.ExHandler.Handle(ex);
			}
		}

		private void _comboSourceItem_SelectedIndexChanged(object sender, EventArgs e)
		{
		    try
		    {
		        // Index 0 is skipped; for user groups that is the "any group" entry added by
		        // GetUserGroups.
		        if( _comboSourceItem.SelectedIndex > 0 )
		        {
		            if( SourceType == (int) MercurySCPTransSrcType.UserGroup )
		            {
                        // With the UserGroup source type, the items are Group objects, not
                        // DataRowViews, so this cast depends on the source-type branch above.
                        TelmeVan.Premisys.Group group = (TelmeVan.Premisys.Group)_comboSourceItem.SelectedItem;
                        _ToolTip.SetToolTip(_comboSourceItem, group.description);
                    }
		            else
		            {
                        DataRowView item = (DataRowView)_comboSourceItem.SelectedItem;
                        _ToolTip.SetToolTip(_comboSourceItem, item["Description"].ToString());
                    }
		        }

		        // Subclass hook; it runs for every selection, including index 0 and -1.
		        HandleSourceItemSelectedIndexChanged();
		    }
		    catch( Exception ex )
		    {
		        AppContext.One.ExHandler.Handle( ex );
		        HandlePropertiesDialogError();
		    }
		}

		private void _comboTransactionType_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				// -1 occurs while the data source is cleared, and then there is no row to read.
				if (_comboTransactionType.SelectedIndex != -1)
				{
					DataRowView item = (DataRowView)_comboTransactionType.SelectedItem;
					_ToolTip.SetToolTip(_comboTransactionType, item["Description"].ToString());
					// Rebuilding here keeps the code list matched to the transaction chosen by the
					// user or set in code.
					PopulateTransactionCodesList(SourceType, TransactionType);
				}
			}
			catch (Exception ex)
			{
				AppContext.One.ExHandler.Handle(ex);
				HandlePropertiesDialogError();
			}
		}

		/// <summary>
		/// Returns true only when it has filled the list itself; that happens when the source is a
		/// cabinet, the transaction is SimpleStatusChange, and the edited object is an
		/// AlarmAckTrigger. Otherwise the generic filter runs.
		/// </summary>
		private bool PopulateTransactionCodesListForCabinet(int sourceType, TransactionDefinition transDef)
		{
			if( (MercurySCPTransSrcType)(short)sourceType != MercurySCPTransSrcType.UINTypeCabinet ||
				 (MercurySCPTransType)(short)transDef.TransactionType != MercurySCPTransType.SimpleStatusChange ||
				  !(_AccessObject is AlarmAckTrigger ))
			{
				return false;
			}

            using (PremisysDataContext cont = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Every other AlarmAckTrigger is loaded; the one being edited is left out, so
                // codes it already uses stay selectable.
                var usedCodes = cont.AlarmAckTriggers.Where(s => s.AlarmAckTrigger_ID != ((AlarmAckTrigger)_AccessObject).AlarmAckTriggerID).ToList();
                // No specific cabinet is chosen, so every code used by another MonitorPoint
                // SimpleStatusChange trigger is excluded, whatever its source item.
                if (_comboSourceItem.SelectedIndex < 1)
                {
                    // For example, if another trigger uses code 5 for a monitor point, code 5 is
                    // dropped from transDef.Items here.
                    var codeList = (from r in transDef.Items where !(from s in usedCodes where s.SourceType_ID == (short)MercurySCPTransSrcType.MonitorPoint && s.TransactionType_ID == (short)MercurySCPTransType.SimpleStatusChange select s.TransactionCode).Contains((short)r.TransactionCode) select r).ToList();
                    foreach (TransactionCodeDescriber item in codeList)
                    {
                        _listTransactionCodes.Add(item);
                    }
                }
                else
                {
                    // Node_ID of the chosen cabinet, read so that its monitor point ids and
                    // hardware node ids are loaded.
                    TelmeVan.AccessUI.Objects.Cabinet cabinet = new TelmeVan.AccessUI.Objects.Cabinet((int) _comboSourceItem.SelectedValue, null);
                    cabinet.Read();
                
                    List<short> monitorPointIds = cabinet.GetAllMonitorPointIds();
                    // Excludes codes that another trigger uses on any monitor point (no
                    // SourceItemDBID) or on one of this cabinet's monitor points; codes used only
                    // on other cabinets stay available.
                    var codeList = (from r in transDef.Items where !(from s in usedCodes where s.SourceType_ID == (short)MercurySCPTransSrcType.MonitorPoint && s.TransactionType_ID == (short)MercurySCPTransType.SimpleStatusChange && (!s.SourceItemDBID.HasValue || (_comboSourceItem.SelectedIndex > 0 && monitorPointIds.Contains(s.SourceItemDBID.Value))) select s.TransactionCode).Contains((short)r.TransactionCode) select r).ToList();

                    foreach (TransactionCodeDescriber item in codeList)
                    {
                        // A code is kept only if the cabinet has the matching part, which shows as
                        // a node id other than -1; codes that match no case are never added.
                        switch (item.TransactionCode)
                        {
                            case (int) MercuryTransactionCodeTransactionType.dpiSecureEntry:
                            case (int) MercuryTransactionCodeTransactionType.dpiLockedEntry:
                            case (int) MercuryTransactionCodeTransactionType.dpiUnlockedEntry:
                                if (cabinet.FrontDpiNodeId != -1)
                                    _listTransactionCodes.Add(item);
                                break;
                            case (int) MercuryTransactionCodeTransactionType.backDpiSecureEntry:
                            case (int) MercuryTransactionCodeTransactionType.backDpiLockedEntry:
                            case (int) MercuryTransactionCodeTransactionType.backDpiUnlockedEntry:
                                if (cabinet.BackDpiNodeId != -1)
                                    _listTransactionCodes.Add(item);
                                break;
                            case (int) MercuryTransactionCodeTransactionType.frontMechLockOpenRequest:
                            case (int) MercuryTransactionCodeTransactionType.frontMechLockOpen:
                            case (int) MercuryTransactionCodeTransactionType.frontMechLockClose:
                                if (cabinet.FrontMechLockNodeId != -1)
                                    _listTransactionCodes.Add(item);
                                break;
                            case (int) MercuryTransactionCodeTransactionType.backMechLockOpenRequest:
                            case (int) MercuryTransactionCodeTransactionType.backMechLockOpen:
                            case (int) MercuryTransactionCodeTransactionType.backMechLockClose:
                                if (cabinet.BackMechLockNodeId != -1)
                                    _listTransactionCodes.Add(item);
                                break;
                            case (int) MercuryTransactionCodeTransactionType.frontElecLockActivated:
                            case (int) MercuryTransactionCodeTransactionType.frontElecLockDeactivated:
                                if (cabinet.FrontElecLockNodeId != -1)
                                    _listTransactionCodes.Add(item);
                                break;
                            case (int) MercuryTransactionCodeTransactionType.backElecLockActivated:
                            case (int) MercuryTransactionCodeTransactionType.backElecLockDeactivated:
                                if (cabinet.BackElecLockNodeId != -1)
                                    _listTransactionCodes.Add(item);
                                break;
                            case (int) MercuryTransactionCodeTransactionType.topMonitorPointActivated:
                            case (int) MercuryTransactionCodeTransactionType.topMonitorPointDeactivated:
                                if (cabinet.TopMonitorPointNodeId != -1)
                                    _listTransactionCodes.Add(item);
                                break;
                            case (int) MercuryTransactionCodeTransactionType.leftMonitorPointActivated:
                            case (int) MercuryTransactionCodeTransactionType.leftMonitorPointDeactivated:
                                if (cabinet.LeftMonitorPointNodeId != -1)
                                    _listTransactionCodes.Add(item);
                                break;
                            case (int) MercuryTransactionCodeTransactionType.rightMonitorPointActivated:
                            case (int) MercuryTransactionCodeTransactionType.rightMonitorPointDeactivated:
                                if (cabinet.RightMonitorPointNodeId != -1)
                                    _listTransactionCodes.Add(item);
                                break;
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// A static helper that does not touch the combo; the caller binds the result.
        /// </summary>
        private static List<TelmeVan.Premisys.Group> GetUserGroups()
        {
            using (PremisysDataContext cont = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // ToList loads all rows before the context is disposed at the end of the using
                // block.
                List<TelmeVan.Premisys.Group> listGroups = cont.Groups.Select(groups => groups).ToList();
                // A group_id of -1 at index 0 stands for any group, so SourceItem reads -1 when it
                // is selected.
                listGroups.Insert(0, new TelmeVan.Premisys.Group
                    {
                        group_id = -1,
                        display_name = Properties.Resources.AnyDisplayName,
                        description = Properties.Resources.
                            TriggerConditionBase_GetUserGroups_Any_group_within_the_system_,
                        time_period = Properties.Resources.TimeZone247Name
                    });
                return listGroups;
            }
        }

	    /// <summary>
	    /// Empty by default; called after the source item's tooltip is updated, and wrapped in the
	    /// handler's try block, so exceptions thrown here reach HandlePropertiesDialogError.
	    /// </summary>
	    protected virtual void HandleSourceItemSelectedIndexChanged()
	    {
	    }

        /// <summary>
        /// The transaction definition comes from the given arguments, not from the combos, so
        /// callers decide which source and transaction it describes.
        /// </summary>
        protected void PopulateTransactionCodesList(int nSourceType, int nTransactionType)
        {
            TransactionDefinition transDef = new TransactionDefinition(nSourceType, nTransactionType, IncludeSoftwareTransactions);
            // Cleared before any branch, so the event fires with an empty list if the definition
            // has no items.
            _listTransactionCodes.Clear();

            bool cabinetProcessed = PopulateTransactionCodesListForCabinet(nSourceType, transDef);
			
			if (!cabinetProcessed)
			{
				foreach (TransactionCodeDescriber item in transDef.Items)
				{
					// Monitor point sources keep only codes up to doorOpenTimeout; every source
					// then also drops codes at or above dmCommumicationFault.
					if ((MercurySCPTransSrcType)(short)nSourceType != MercurySCPTransSrcType.MonitorPoint ||
						item.TransactionCode <= (int)MercuryTransactionCodeTransactionType.doorOpenTimeout)
					{
						// PRM-42569 Transaction codes for digital hardware faults are not fully supported in this version of Readers
						//            'anymore then the cabinet and rack codes are. We are removing them from the available monitor point codes.
						//            'If we ever bring them back we need a way to provide serialized I/P replacement instructions somewhere.
						if (item.TransactionCode < (int)MercuryTransactionCodeTransactionType.dmCommumicationFault)
							_listTransactionCodes.Add(item);
					}
				}
			}

			// The event sends the shared list itself, not a copy, so the next rebuild changes what
			// subscribers hold.
			OnNewTransactionCodeList(_listTransactionCodes);
        }

        [Localizable(false)]
		protected override void LoadControls()
		{
			// Returns null when there is no lookup data; the combo is then left unbound but
			// base.LoadControls still runs.
			DataTable dataTableLookup1 = Lookup.GetDataTableLookup("ID_TransSourceTypeLookup");
			if (dataTableLookup1 != null)
			{
				// These four source types are removed from the lookup, so the user cannot pick
				// them.
				string filter = string.Format("SourceType_ID = {0} OR SourceType_ID = {1} OR SourceType_ID = {2} OR SourceType_ID = {3}", (int) MercurySCPTransSrcType.IOBoard, (int) MercurySCPTransSrcType.UserGroup, (int) MercurySCPTransSrcType.AccessControlSystemCheck, (int) MercurySCPTransSrcType.ApplicationLoginInstance);
				DataRow[] dataRowArray = dataTableLookup1.Select(filter);
				foreach (DataRow row in dataRowArray)
				{
					dataTableLookup1.Rows.Remove(row);
				}
				DataView dataView = dataTableLookup1.DefaultView;
				dataView.RowFilter = "Culture = " + Thread.CurrentThread.CurrentCulture.AdjustedLCID();
				// Detached so that binding the data source does not start loading before the full
				// list is in place.
				_comboSourceType.SelectedIndexChanged -= _comboSourceType_SelectedIndexChanged;
				_comboSourceType.DisplayMember = "Name";
				_comboSourceType.ValueMember = "SourceType_ID";
				DataView view = dataView.ToTable().DefaultView;
				this._comboSourceType.DataSource = view;
			    _comboSourceType.SelectedIndexChanged += new System.EventHandler(this._comboSourceType_SelectedIndexChanged);
                // Set after the handler is reattached, so selecting the eighth entry of the
                // filtered list loads its items, transactions and codes; the list must hold at
                // least eight rows or this assignment throws.
                _comboSourceType.SelectedIndex = 7;
			}
			// Runs after the cascade, so the base class sees the combos already populated.
			base.LoadControls();
		}

		protected void OnNewTransactionCodeList(IList<TransactionCodeDescriber> transCodeList)
		{
			// With no subscribers, nothing is raised, but the shared list has still been rebuilt.
			if (NewTransactionCodeList != null)
				NewTransactionCodeList(this, new TransactionCodeListEventArgs(transCodeList));
		}

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Only the managed container is released here; the base class disposes the controls
            // and everything else.
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this._comboSourceItem = new System.Windows.Forms.ComboBox();
            this._lblSourceItem = new System.Windows.Forms.Label();
            this._comboSourceType = new System.Windows.Forms.ComboBox();
            this._lblSourceType = new System.Windows.Forms.Label();
            this._comboTransactionType = new System.Windows.Forms.ComboBox();
            this._lblTransactionType = new System.Windows.Forms.Label();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._comboTransactionType);
            this._TabPageMain.Controls.Add(this._lblTransactionType);
            this._TabPageMain.Controls.Add(this._comboSourceItem);
            this._TabPageMain.Controls.Add(this._lblSourceItem);
            this._TabPageMain.Controls.Add(this._comboSourceType);
            this._TabPageMain.Controls.Add(this._lblSourceType);
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._lblSourceType, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboSourceType, 0);
            this._TabPageMain.Controls.SetChildIndex(this._lblSourceItem, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboSourceItem, 0);
            this._TabPageMain.Controls.SetChildIndex(this._lblTransactionType, 0);
            this._TabPageMain.Controls.SetChildIndex(this._comboTransactionType, 0);
            // 
            // _comboSourceItem
            // 
            this._comboSourceItem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboSourceItem.FormattingEnabled = true;
            this._comboSourceItem.Location = new System.Drawing.Point(96, 102);
            this._comboSourceItem.Name = "_comboSourceItem";
            this._comboSourceItem.Size = new System.Drawing.Size(280, 21);
            this._comboSourceItem.TabIndex = 13;
            this._comboSourceItem.SelectedIndexChanged += new System.EventHandler(this._comboSourceItem_SelectedIndexChanged);
            // 
            // _lblSourceItem
            // 
            this._lblSourceItem.AutoSize = true;
            this._lblSourceItem.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this._lblSourceItem.Location = new System.Drawing.Point(8, 102);
            this._lblSourceItem.Name = "_lblSourceItem";
            this._lblSourceItem.Size = new System.Drawing.Size(67, 13);
            this._lblSourceItem.TabIndex = 12;
            this._lblSourceItem.Text = "Source Item:";
            // 
            // _comboSourceType
            // 
            this._comboSourceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboSourceType.FormattingEnabled = true;
            this._comboSourceType.Location = new System.Drawing.Point(96, 82);
            this._comboSourceType.Name = "_comboSourceType";
            this._comboSourceType.Size = new System.Drawing.Size(280, 21);
            this._comboSourceType.TabIndex = 11;
            this._comboSourceType.SelectedIndexChanged += new System.EventHandler(this._comboSourceType_SelectedIndexChanged);
            // 
            // _lblSourceType
            // 
            this._lblSourceType.AutoSize = true;
            this._lblSourceType.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this._lblSourceType.Location = new System.Drawing.Point(8, 82);
            this._lblSourceType.Name = "_lblSourceType";
            this._lblSourceType.Size = new System.Drawing.Size(71, 13);
            this._lblSourceType.TabIndex = 10;
            this._lblSourceType.Text = "Source Type:";
            // 
            // _comboTransactionType
            // 
            this._comboTransactionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboTransactionType.FormattingEnabled = true;
            this._comboTransactionType.Location = new System.Drawing.Point(96, 122);
            this._comboTransactionType.Name = "_comboTransactionType";
            this._comboTransactionType.Size = new System.Drawing.Size(280, 21);
            this._comboTransactionType.TabIndex = 15;
            this._comboTransactionType.SelectedIndexChanged += new System.EventHandler(this._comboTransactionType_SelectedIndexChanged);
            // 
            // _lblTransactionType
            // 
            this._lblTransactionType.AutoSize = true;
            this._lblTransactionType.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this._lblTransactionType.Location = new System.Drawing.Point(8, 122);
            this._lblTransactionType.Name = "_lblTransactionType";
            this._lblTransactionType.Size = new System.Drawing.Size(66, 13);
            this._lblTransactionType.TabIndex = 14;
            this._lblTransactionType.Text = "Transaction:";
            // 
            // TriggerConditionBase
            // 
            this.ClientSize = new System.Drawing.Size(518, 355);
            this.Name = "TriggerConditionBase";
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
	}
}

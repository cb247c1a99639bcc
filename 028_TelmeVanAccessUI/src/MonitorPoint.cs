/*
 * Loads, creates, updates and deletes one monitor point record through the ID_MonitorPoint* stored
 * procedures on the system database, then hands off to the AccessBO base for the shared part of
 * each operation. Constructors fill the identifying fields from a tree link node, a database id, a
 * parent collection or explicit values, and then read. Create clears isEditMode so that the next
 * GetPropertiesDialog opens in non-edit mode; that call turns it back on. Each data method wraps
 * unexpected exceptions in a matching DataException and passes it to AppContext.One.ExHandler,
 * which decides whether it is rethrown or swallowed.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using TelmeVan.Access.Common;

using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Security;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Security.Common;

namespace TelmeVan.AccessUI
{
    public class MonitorPoint : AccessBO
    {
        /// <summary>
        /// Field defaults below stay in effect until a database row, a template or a constructor
        /// argument replaces them; -1 ids mean not yet known.
        /// </summary>
        private int m_MonitorPointMode = 0;
        private int m_MonitorPoint_ID = -1;
        private int m_Input_ID = -1;
        private int m_SCP_ID = -1;
        private int m_LogFunc_ID = 1;
        private int m_EntryDelay = 30;
        private int m_ExitDelay = 30;
        /// <summary>
        /// -1 is a sentinel meaning no state icon has been set, so StateIcon falls back to
        /// DefaultIcon.
        /// </summary>
        private int m_StateIcon = -1;

        /// <summary>
        /// True except between Create and the next GetPropertiesDialog call, which passes it to the
        /// properties dialog.
        /// </summary>
        private bool isEditMode = true;

        public MonitorPoint()
        {
        }

        public MonitorPoint(LinkNode linkNode)
            : base(linkNode)
        {
            this.m_MonitorPoint_ID = linkNode.Id;
            // The SCP id comes from the link node's grandparent in the tree, not its direct
            // parent.
            this.m_SCP_ID = linkNode.Parent.Parent.Id;
            Read();
        }

        public MonitorPoint(int DB_ID)
            : base(DB_ID, null)
        {
            this.m_MonitorPoint_ID = DB_ID;
            // The SCP id is unknown here; Read replaces it with the SCP_ID column if a row comes
            // back.
            this.m_SCP_ID = -1;
            Read();
        }

        public MonitorPoint(int databaseId, int mercuryIndex, object parent)
            : base(databaseId, parent)
        {
            this.m_MonitorPoint_ID = databaseId;
            // The parent must be a MonitorPointCollection, otherwise the cast throws
            // InvalidCastException before any read happens.
            this.m_SCP_ID = ((MonitorPointCollection)parent).SCP_ID;
            this.NameSpaceID = Convert.ToInt16(ID_ObjectNameSpace.ID_MonitorPoint);
            // Template defaults are put into the fields before ReadCreateIfAbsent runs, so that
            // call starts from them.
            this.SetDefault();
            this.MercuryIndex = mercuryIndex;
            this.ReadCreateIfAbsent();
        }

        public MonitorPoint(int DB_ID, int Input_ID, int SCP_ID, int Mercury_Index, int Monitor_Point_Mode,
            int Log_Func, int Entry_Delay, int Exit_Delay, object Parent)
            : base(DB_ID, Parent)
        {
            this.m_MonitorPoint_ID = DB_ID;
            this.m_Input_ID = Input_ID;
            this.m_SCP_ID = SCP_ID;
            this.MercuryIndex = Mercury_Index;
            this.m_MonitorPointMode = Monitor_Point_Mode;
            this.m_LogFunc_ID = Log_Func;
            this.m_EntryDelay = Entry_Delay;
            this.m_ExitDelay = Exit_Delay;
            // Only base.Read is called, so the values passed in are not replaced by the monitor
            // point row.
            base.Read();
        }

        public int SCP_ID
        {
            get { return m_SCP_ID; }
            set { m_SCP_ID = value; }
        }

        public int Input_ID
        {
            get { return m_Input_ID; }
            set { m_Input_ID = value; }
        }

        public int MonitorPoint_ID
        {
            get { return m_MonitorPoint_ID; }
            set { m_MonitorPoint_ID = value; }
        }

        public int LogFunction
        {
            get { return m_LogFunc_ID; }
            set { m_LogFunc_ID = value; }
        }

        public int MonitorPointMode
        {
            get { return m_MonitorPointMode; }
            set { m_MonitorPointMode = value; }
        }

        public int EntryDelay
        {
            get { return m_EntryDelay; }
            set { m_EntryDelay = value; }
        }

        public int ExitDelay
        {
            get { return m_ExitDelay; }
            set { m_ExitDelay = value; }
        }

        public override int MenuMask
        {
            // Adds bit 8 to whatever the base mask allows; for example a base mask of 2 gives 10.
            get { return base.MenuMask | 8; }
        }

        public override int ControlMenuMask
        {
            get { return 1; }
        }
        
        public int StateIcon
        {
            get
            {
                // Use the default icon until a state icon has been assigned.
                if (m_StateIcon == -1)
                {
                    return DefaultIcon;
                }
                else
                {
                    return m_StateIcon;
                }
            }
            set { m_StateIcon = value; }
        }

        
		/// <summary>
		/// The stored procedure row is written first, and the base record and tree link are added
		/// only if that succeeds; any exception skips the steps after it.
		/// </summary>
		public override void Create()
		{
	        try
	        {
		        // Cleared first so the properties dialog opened right after creation runs in
		        // non-edit mode.
		        isEditMode = false;

		        using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
		        {
			        // Create the command object
			        SqlCommand cmd_addMonitorPoint = new SqlCommand("ID_MonitorPointCreate", conn);
			        // Every parameter below is SmallInt, so each value must fit in -32768..32767.
			        cmd_addMonitorPoint.CommandType = CommandType.StoredProcedure;

			        // Supply parameters
			        SqlParameter parm_MonitorPointDBID = new SqlParameter("@MonitorPoint_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_MonitorPointDBID, m_MonitorPoint_ID);
			        cmd_addMonitorPoint.Parameters.Add(parm_MonitorPointDBID);

			        SqlParameter parm_InputDBID = new SqlParameter("@Input_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_InputDBID, m_Input_ID);
			        cmd_addMonitorPoint.Parameters.Add(parm_InputDBID);

			        SqlParameter parm_SCPDBID = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_SCPDBID, m_SCP_ID);
			        cmd_addMonitorPoint.Parameters.Add(parm_SCPDBID);

			        SqlParameter parm_Mercury_MonitorPoint_Index = new SqlParameter("@Mercury_MonitorPoint_Index", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_Mercury_MonitorPoint_Index, this.MercuryIndex);
			        cmd_addMonitorPoint.Parameters.Add(parm_Mercury_MonitorPoint_Index);

			        SqlParameter parm_MonitorPointMode = new SqlParameter("@MonitorPointMode_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_MonitorPointMode, this.m_MonitorPointMode);
			        cmd_addMonitorPoint.Parameters.Add(parm_MonitorPointMode);

			        SqlParameter parm_LogFunc_ID = new SqlParameter("@LogFunctionCode_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_LogFunc_ID, this.m_LogFunc_ID);
			        cmd_addMonitorPoint.Parameters.Add(parm_LogFunc_ID);

			        SqlParameter parm_EntryDelay = new SqlParameter("@Entry_Delay", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_EntryDelay, this.m_EntryDelay);
			        cmd_addMonitorPoint.Parameters.Add(parm_EntryDelay);

			        SqlParameter parm_ExitDelay = new SqlParameter("@Exit_Delay", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_ExitDelay, this.m_ExitDelay);
			        cmd_addMonitorPoint.Parameters.Add(parm_ExitDelay);

			        conn.Open();
			        cmd_addMonitorPoint.ExecuteNonQuery();
		        }

		        // The parent must be an AccessBOCollection; with ChildName "X" and id 5 the name
		        // becomes "X(ID: 5)".
		        string parentName = ((AccessBOCollection)this.Parent).ChildName;
		        this.Name = parentName + "(ID: " + this.m_MonitorPoint_ID.ToString() + ")";
		        this.Description = Constant.Description + parentName;
		        // Runs after the monitor point row exists, so the shared record is only created
		        // for a stored row.
		        base.Create();
		        // Hooks the new object under its collection's link in the panel tree.
		        this.AssociateLinkNode(((AccessBOCollection)this.Parent).Link, TreeType.Panel_Tree,
			        false);
	        }
	        catch (CreateDataException ex)
	        {
		        // When the handler returns false the exception is swallowed and Create returns as
		        // if it had finished.
		        if (AppContext.One.ExHandler.Handle(ex))
		        {
			        throw;
		        }
	        }
	        catch (Exception ex)
	        {
		        // Any other exception is traced, then wrapped so callers only see
		        // CreateDataException.
		        ex.WriteToTrace();

		        CreateDataException createEx =
			        new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate, this.GetType().Name);

		        if (AppContext.One.ExHandler.Handle(createEx))
		        {
			        throw createEx;
		        }
	        }
		}
        
        /// <summary>
        /// Looks the row up by monitor point id and SCP id; when no row comes back the fields keep
        /// their current values and base.Read is not called.
        /// </summary>
        public override void Read()
        {
            try
	        {
		        // Create the command object
		        using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
		        {
			        SqlCommand cmd_MonitorPointRead = new SqlCommand("ID_MonitorPointRead", conn);
			        cmd_MonitorPointRead.CommandType = CommandType.StoredProcedure;

			        // Supply parameters
			        SqlParameter parm_MonitorPointDBID = new SqlParameter("@MonitorPoint_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_MonitorPointDBID, m_MonitorPoint_ID);
			        cmd_MonitorPointRead.Parameters.Add(parm_MonitorPointDBID);

			        SqlParameter parm_SCP_ID = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_SCP_ID, m_SCP_ID);
			        cmd_MonitorPointRead.Parameters.Add(parm_SCP_ID);

			        conn.Open();
			        // Query database for this monitor point
			        using (SqlDataReader reader = cmd_MonitorPointRead.ExecuteReader())
			        {
				        if (reader.Read())
				        {
					        // Every field is overwritten from the row, including the ids used for
					        // the lookup.
					        m_MonitorPoint_ID = SqlParamHelper.GetInt(reader["MonitorPoint_ID"]);
					        m_Input_ID = SqlParamHelper.GetInt(reader["Input_ID"]);
					        m_SCP_ID = SqlParamHelper.GetInt(reader["SCP_ID"]);
					        this.MercuryIndex = SqlParamHelper.GetInt(reader["Mercury_MonitorPoint_Index"]);
					        m_MonitorPointMode = SqlParamHelper.GetInt(reader["MonitorPointMode_ID"]);
					        m_LogFunc_ID = SqlParamHelper.GetInt(reader["LogFunctionCode_ID"]);
					        m_EntryDelay = SqlParamHelper.GetInt(reader["Entry_Delay"]);
					        m_ExitDelay = SqlParamHelper.GetInt(reader["Exit_Delay"]);
					        // Inside the row check, so the base part is read only for an existing
					        // monitor point.
					        base.Read();
				        }
			        }
		        }
	        }
	        catch (ReadDataException ex)
            {
                // Same handling as Create: rethrown only when the handler asks for it.
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();

                ReadDataException readEx =
                    new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, this.GetType().Name);

                if (AppContext.One.ExHandler.Handle(readEx))
                {
                    throw readEx;
                }
            }
        }

        /// <summary>
        /// Sends the same eight values as Create to the update procedure; base.Update runs only
        /// after that call returns without error.
        /// </summary>
        public override void Update()
        {
            try
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Create the command object
                    SqlCommand cmd_monitorPointUpdate = new SqlCommand("ID_MonitorPointUpdate", conn);
                    cmd_monitorPointUpdate.CommandType = CommandType.StoredProcedure;

                    // Supply parameters
                    SqlParameter parm_MonitorPointDBID = new SqlParameter("@MonitorPoint_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parm_MonitorPointDBID, m_MonitorPoint_ID);
                    cmd_monitorPointUpdate.Parameters.Add(parm_MonitorPointDBID);

                    SqlParameter parm_InputDBID = new SqlParameter("@Input_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parm_InputDBID, m_Input_ID);
                    cmd_monitorPointUpdate.Parameters.Add(parm_InputDBID);

                    SqlParameter parm_SCPDBID = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parm_SCPDBID, m_SCP_ID);
                    cmd_monitorPointUpdate.Parameters.Add(parm_SCPDBID);

                    SqlParameter parm_Mercury_MonitorPoint_Index =
                        new SqlParameter("@Mercury_MonitorPoint_Index", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parm_Mercury_MonitorPoint_Index, this.MercuryIndex);
                    cmd_monitorPointUpdate.Parameters.Add(parm_Mercury_MonitorPoint_Index);

                    SqlParameter parm_MonitorPointMode = new SqlParameter("@MonitorPointMode_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parm_MonitorPointMode, this.m_MonitorPointMode);
                    cmd_monitorPointUpdate.Parameters.Add(parm_MonitorPointMode);

                    SqlParameter parm_LogFunc_ID = new SqlParameter("@LogFunctionCode_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parm_LogFunc_ID, this.m_LogFunc_ID);
                    cmd_monitorPointUpdate.Parameters.Add(parm_LogFunc_ID);

                    SqlParameter parm_EntryDelay = new SqlParameter("@Entry_Delay", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parm_EntryDelay, this.m_EntryDelay);
                    cmd_monitorPointUpdate.Parameters.Add(parm_EntryDelay);

                    SqlParameter parm_ExitDelay = new SqlParameter("@Exit_Delay", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parm_ExitDelay, this.m_ExitDelay);
                    cmd_monitorPointUpdate.Parameters.Add(parm_ExitDelay);

                    conn.Open();
                    cmd_monitorPointUpdate.ExecuteNonQuery();
                }
                base.Update();
            }
            catch (UpdateDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();

                UpdateDataException updateEx =
                    new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate, this.GetType().Name);

                if (AppContext.One.ExHandler.Handle(updateEx))
                {
                    throw updateEx;
                }
            }
        }

        /// <summary>
        /// Removes the row, then this node's indicator icon links in the monitor point namespace,
        /// then the base record; a failure stops the later steps.
        /// </summary>
        public override void Delete()
        {
            try
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Create the command object
                    SqlCommand cmd_monitorPointDelete = new SqlCommand("ID_MonitorPointDelete", conn);
                    cmd_monitorPointDelete.CommandType = CommandType.StoredProcedure;

                    // Supply parameters
                    SqlParameter parm_MonitorPointDBID = new SqlParameter("@MonitorPoint_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parm_MonitorPointDBID, m_MonitorPoint_ID);
                    cmd_monitorPointDelete.Parameters.Add(parm_MonitorPointDBID);

                    conn.Open();
                    cmd_monitorPointDelete.ExecuteNonQuery();
                }

                // Uses Node_ID, which belongs to the base part and still holds this node's id
                // until base.Delete runs.
                IndicatorIcon.DeleteIndicatorIconLinks((short)ID_ObjectNameSpace.ID_MonitorPoint, this.Node_ID);

                base.Delete();
            }
            catch (DeleteDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();

                DeleteDataException deleteEx =
                    new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, this.GetType().Name);

                if (AppContext.One.ExHandler.Handle(deleteEx))
                {
                    throw deleteEx;
                }
            }
        }

        public override PropertiesBase GetPropertiesDialog()
        {
            // The dialog receives the current mode, and the flag is reset so later dialogs open in
            // edit mode.
            MonitorPointProperties monitorPointProperties = new MonitorPointProperties(this, this.isEditMode);
            this.isEditMode = true;
            return monitorPointProperties;
        }

        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            return new MonitorPointActions(this, methods);
        }

        /// <summary>
        /// When the deletion form lists related items, the user must confirm with OK before Delete
        /// runs; with none, the base dialog decides.
        /// </summary>
        public override DeleteDialogResult DeleteDialog()
        {
            var deleteDialogResult = new DeleteDialogResult();

            try
            {
                using (var deleteForm = new ComponentSingleDeletionForm(this))
                {
                    if (deleteForm.RelatedItemsView.Rows.Count > 0)
                    {
                        deleteForm.ShowDialog();

                        deleteDialogResult = deleteForm.DeleteDialogResult;

                        if (deleteDialogResult.Result == System.Windows.Forms.DialogResult.OK)
                        {
                            this.Delete();
                        }
                    }
                    else
                    {
                        // With no related items the base dialog handles both confirmation and
                        // deletion.
                        deleteDialogResult = base.DeleteDialog();
                    }
                }
            }
            catch (IDDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                // Other failures are wrapped in a DeleteDataException with a fixed message before
                // the handler sees them.
                var deleteEx = new DeleteDataException("Failed to delete the database records.", ex);

                if (AppContext.One.ExHandler.Handle(deleteEx))
                {
                    throw deleteEx;
                }
            }

            // If a handled exception is not rethrown, the caller gets the result gathered so far,
            // which may be the default new DeleteDialogResult.
            return deleteDialogResult;
        }

        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            // Starting from true and AND-ing once makes the result equal to the helper's answer
            // for this node.
            bool hasPermission = true;

            hasPermission &= SecurityPermissionHelper.UserHasComponentPermissionForMonitorPoint(this._nodeId,
                permissionType);

            return hasPermission;
        }

        /// <summary>
        /// This method sets the parameters of this monitor point to the defaults found in it's template.  The value of any parameter
        /// that doesn't exist in the template is left unchanged.
        /// </summary>
        public override void SetDefault()
        {
            // Nothing changes when there is no template, the template has no node id, or the
            // template's monitor point record reads as null.
            if (this.TemplateObj != null)
            {
                if (TemplateObj.Node_ID.HasValue)
                {
                    TelmeVan.Premisys.MonitorPoint templateObj = TelmeVan.Premisys.MonitorPoint.Read(TemplateObj.Node_ID.Value);
                    if (templateObj != null)
                    {
                        // Only values present in the template are copied; a null mode or log
                        // function keeps the current field value.
                        if (templateObj.MonitorPointMode_ID.HasValue)
                        {
                            this.MonitorPointMode = templateObj.MonitorPointMode_ID.Value;
                        }

                        if (templateObj.LogFunctionCode_ID.HasValue)
                        {
                            this.LogFunction = templateObj.LogFunctionCode_ID.Value;
                        }

                        // rest of the defaults come from the constructor
                    }
                }
            }
        }
    }
}

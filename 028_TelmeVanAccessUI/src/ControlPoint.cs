/*
 * Loads, stores and deletes one control point of an SCP controller through the
 * ID_ControlPointCreate, Read, Update and Delete stored procedures, then hands the shared fields
 * to the AccessBO base. The link-node and id-only constructors read the full row; the creation
 * constructor reads or creates it and then applies template defaults; the database constructor
 * takes the values as given and reads only the base fields. Every data method wraps unexpected
 * exceptions in a typed data exception and passes it to AppContext.One.ExHandler, rethrowing only
 * when Handle returns true. Create clears isEditMode, and the next GetPropertiesDialog consumes
 * that flag and restores it.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Security;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
 {
	public class ControlPoint : AccessBO
	{
        #region Fields
        private int _controlPointId = -1;
        private int _outputId = -1;
        private int _controllerId = -1;
        /// <summary>
        /// Kept at 5 unless Read, the database constructor or a template in SetDefault replaces it.
        /// </summary>
        private int _defaultPulse = 5;
        /// <summary>
        /// -1 is a sentinel that makes StateIcon fall back to DefaultIcon.
        /// </summary>
        private int _stateIcon = -1;
        /// <summary>
        /// True by default; Create sets it false so only the first properties dialog after creation
        /// gets false, because GetPropertiesDialog resets it to true.
        /// </summary>
        private bool isEditMode = true;
        #endregion


        #region Constructor
        //***************************************************************
        // Constructor - Do not use - This constructor is required by the Clone() method
        // A Control Point must always be associated with a SCP
        // Immediately after cloning a Control Point, associate it
        // with a SCP using the SCP collection's Add() method
        //***************************************************************
        public ControlPoint()
		{ }

        /// <summary>
        /// The controller id comes from the link node's grandparent, so linkNode.Parent and its
        /// Parent must both be non-null or this throws before Read runs.
        /// </summary>
        public ControlPoint(LinkNode linkNode) : base(linkNode)
        {
            _controlPointId = linkNode.Id;
            _controllerId = linkNode.Parent.Parent.Id;
            this.Read();
        }

		/// <summary>
		/// No parent is passed, so this object has no collection to reach through Parent; the
		/// controller id is left at -1 for Read.
		/// </summary>
		public ControlPoint(int DB_ID) : base(DB_ID, null)
		{
            _controlPointId = DB_ID;
            _controllerId = -1;
            this.Read();
        }

        // Creation Constructor
        public ControlPoint(int databaseId,
                            int mercuryIndex,
                            object parent) : base(databaseId, parent)
        {
            _controlPointId = databaseId;
            // Parent must be a ControlPointCollection or this cast throws InvalidCastException
            // before any database work.
            _controllerId = ((ControlPointCollection)this.Parent).SCP_ID;
            this.MercuryIndex = mercuryIndex;
            // SetDefault runs after the row is read or created, so a template's pulse overrides
            // the pulse just loaded.
            this.ReadCreateIfAbsent();
            this.SetDefault();
        }

        // Database Constructor
        public ControlPoint(int DB_ID,
                            int Output_ID,
                            int SCP_ID,
                            int Mercury_Index,
                            int Defalut_Pulse,
                            object Parent)
            : base(DB_ID, Parent)
        {
            _controlPointId = DB_ID;
            _outputId = Output_ID;
            _controllerId = SCP_ID;
            this.MercuryIndex = Mercury_Index;
            _defaultPulse = Defalut_Pulse;
            // Calls base.Read() rather than this.Read(), so the values passed in are kept and
            // ID_ControlPointRead is not run; only the common fields are loaded.
            base.Read();
        }
		#endregion


		#region Properties
		public int SCP_ID
		{
			get
			{
				return _controllerId;
			}
			set
			{
				_controllerId = value;
			}
		}

		public int Output_ID
		{
			get
			{
				return _outputId;
			}
			set
			{
				_outputId = value;
			}
		}

		public int ControlPoint_ID
		{
			get
			{
				return _controlPointId;
			}
			set
			{
				_controlPointId = value;
			}
		}

		public int DefaultPulse
		{
			get
			{
				return _defaultPulse;
			}
			set
			{
				_defaultPulse = value;
			}
		}

        public override int MenuMask
        {
            get
            {
                // Adds the value 8 to the base mask, for example a base mask of 5 becomes 13; if
                // the base already has that bit, the result is unchanged.
                return (base.MenuMask | 8);
            }
        }

        public override int ControlMenuMask
        {
            get
            {
                // Fixed at 1 whatever the base class returns.
                return 1;
            }
        }

        public int StateIcon
        {
            get
            {
                if (_stateIcon == -1)
                {
                    return this.DefaultIcon;
                }
                else
                {
                    return _stateIcon;
                }
            }
            set
            {
                _stateIcon = value;
            }
        }
        #endregion


		#region Enums
		public enum ControlPointActionTransCode
		{
			/// <summary>
			/// Values are set explicitly, so each member keeps its number if members are reordered.
			/// </summary>
			TurnOn=1,
			TurnOff=2,
			Pulse=3
		}
        #endregion


        #region Methods
        public override void Create()
        {
            try
            {
                // We don't want to edit
                // the properties after we have created a CP
                this.isEditMode = false;

                // Call the Create stored procedure defined for this class
                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The command is built before the connection opens; the using block disposes
                    // the connection after ExecuteNonQuery, also when it throws.
                    SqlCommand sqlComm = new SqlCommand("ID_ControlPointCreate", sqlConn);
                    sqlComm.CommandType = CommandType.StoredProcedure;

                    // Every id and the pulse are declared as SmallInt, so the procedure receives
                    // them as 16-bit values.
                    SqlParameter sqlParam = new SqlParameter("@ControlPoint_ID", SqlDbType.SmallInt);
                    sqlParam.SetInt(_controlPointId);
                    sqlComm.Parameters.Add(sqlParam);

                    sqlParam = new SqlParameter("@Output_ID", SqlDbType.SmallInt);
                    sqlParam.SetInt(_outputId);
                    sqlComm.Parameters.Add(sqlParam);

                    sqlParam = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
                    sqlParam.SetInt(_controllerId);
                    sqlComm.Parameters.Add(sqlParam);

                    sqlParam = new SqlParameter("@Mercury_ControlPoint_Index", SqlDbType.SmallInt);
                    sqlParam.SetInt(this.MercuryIndex);
                    sqlComm.Parameters.Add(sqlParam);

                    sqlParam = new SqlParameter("@DefaultPulse", SqlDbType.SmallInt);
                    sqlParam.SetInt(_defaultPulse);
                    sqlComm.Parameters.Add(sqlParam);

                    sqlConn.Open();
                    sqlComm.ExecuteNonQuery();
                }

                // The name is built only after the row is stored, for example ChildName "Output"
                // with id 12 gives "Output(ID: 12)".
                string ctrlPointName = ((ControlPointCollection)this.Parent).ChildName;
                this.Name = ctrlPointName + "(ID: " + _controlPointId.ToString() + ")";
                // Description is Constant.Description followed by the collection's child name,
                // without the id.
                this.Description = TelmeVan.Access.Common.Constant.Description + ctrlPointName;

                // Call our base class which assignes the Node_ID
                base.Create();

                // Associate with tree - specific to this class
                this.AssociateLinkNode(((ControlPointCollection)(this.Parent)).Link, TreeType.Hardware, false);
            }
            catch (CreateDataException createException)
            {
                // When Handle returns false the exception is swallowed and Create returns
                // normally, with isEditMode already set to false.
                if (AppContext.One.ExHandler.Handle(createException))
                {
                    throw;
                }
            }
            /////////////////////////////////////////////////////////////////////
            catch (Exception ex)
            {
                // Any other exception is traced, then wrapped with the create-failure message and
                // this type's name before the handler decides whether to rethrow it.
                ex.WriteToTrace();
                // Wrap the exception into an application-specific exception and rethrow it    
                CreateDataException createException = new CreateDataException(ex, Access.Common.Constant.ExceptionFailAccessBoCreate, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(createException))
                {
                    throw createException;
                }
            }
        }

        public override void Read()
        {
            try
            {
                // Call the Read stored procedure defined for this class
                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Both the control point id and the controller id are sent, so the read
                    // depends on both fields set by the constructor.
                    SqlCommand sqlComm = new SqlCommand("ID_ControlPointRead", sqlConn);
                    sqlComm.CommandType = CommandType.StoredProcedure;

                    SqlParameter sqlParam = new SqlParameter("@ControlPoint_ID", SqlDbType.SmallInt);
                    sqlParam.SetInt(_controlPointId);
                    sqlComm.Parameters.Add(sqlParam);

                    sqlParam = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
                    sqlParam.SetInt(_controllerId);
                    sqlComm.Parameters.Add(sqlParam);

                    sqlConn.Open();

                    using (SqlDataReader sqlRead = sqlComm.ExecuteReader())
                    {
                        // Only the first row is consumed; if there is none, every field keeps its
                        // current value and base.Read() is skipped.
                        if (sqlRead.Read())
                        {
                            // The row overwrites the ids themselves too, so the values used to
                            // look the row up can change here.
                            _controlPointId = sqlRead["ControlPoint_ID"].GetInt();
                            _outputId = sqlRead["Output_ID"].GetInt();
                            _controllerId = sqlRead["SCP_ID"].GetInt();
                            this.MercuryIndex = sqlRead["Mercury_ControlPoint_Index"].GetInt();
                            _defaultPulse = sqlRead["DefaultPulse"].GetInt();

                            // Call our base class which reads the common fields
                            base.Read();
                        }
                    }
                }
            }
            catch (ReadDataException readException)
            {
                // As in Create, the handler's answer decides whether the typed exception leaves
                // this method.
                if (AppContext.One.ExHandler.Handle(readException))
                {
                    throw;
                }
            }
            /////////////////////////////////////////////////////////////////////
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Wrap the exception into an application-specific exception and rethrow it    
                ReadDataException readException = new ReadDataException(ex, TelmeVan.Access.Common.Constant.ExceptionFailAccessBoRead, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(readException))
                {
                    throw readException;
                }
            }
        }

        public override void Update()
        {
            try
            {
                // Call the Update stored procedure defined for this class
                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Sends the same five values as Create, all taken from the current fields.
                    SqlCommand sqlComm = new SqlCommand("ID_ControlPointUpdate", sqlConn);
                    sqlComm.CommandType = CommandType.StoredProcedure;

                    SqlParameter sqlParam = new SqlParameter("@ControlPoint_ID", SqlDbType.SmallInt);
                    sqlParam.SetInt(_controlPointId);
                    sqlComm.Parameters.Add(sqlParam);

                    sqlParam = new SqlParameter("@Output_ID", SqlDbType.SmallInt);
                    sqlParam.SetInt(_outputId);
                    sqlComm.Parameters.Add(sqlParam);

                    sqlParam = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
                    sqlParam.SetInt(_controllerId);
                    sqlComm.Parameters.Add(sqlParam);

                    sqlParam = new SqlParameter("@Mercury_ControlPoint_Index", SqlDbType.SmallInt);
                    sqlParam.SetInt(this.MercuryIndex);
                    sqlComm.Parameters.Add(sqlParam);

                    sqlParam = new SqlParameter("@DefaultPulse", SqlDbType.SmallInt);
                    sqlParam.SetInt(_defaultPulse);
                    sqlComm.Parameters.Add(sqlParam);

                    sqlConn.Open();
                    sqlComm.ExecuteNonQuery();
                }
                // Call our base class which updates our common items
                base.Update();
            }
            catch (UpdateDataException updateException)
            {
                if (AppContext.One.ExHandler.Handle(updateException))
                {
                    throw;
                }
            }
            /////////////////////////////////////////////////////////////////////
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Wrap the exception into an application-specific exception and rethrow it    
                UpdateDataException updateException = new UpdateDataException(ex, TelmeVan.Access.Common.Constant.ExceptionFailAccessBoUpdate, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(updateException))
                {
                    throw updateException;
                }
            }
        }

        public override void Delete()
        {
            try
            {
                // Call the Delete stored procedure defined for this class
                using (SqlConnection sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Only the control point id identifies the row to delete; the controller id is
                    // not sent.
                    SqlCommand sqlComm = new SqlCommand("ID_ControlPointDelete", sqlConn);
                    sqlComm.CommandType = CommandType.StoredProcedure;

                    SqlParameter sqlParam = new SqlParameter("@ControlPoint_ID", SqlDbType.SmallInt);
                    sqlParam.SetInt(_controlPointId);
                    sqlComm.Parameters.Add(sqlParam);

                    sqlConn.Open();
                    sqlComm.ExecuteNonQuery();
                }
                // Call our base class which deletes our common items
                base.Delete();
            }
            catch (DeleteDataException deleteException)
            {
                if (AppContext.One.ExHandler.Handle(deleteException))
                {
                    throw;
                }
            }
            /////////////////////////////////////////////////////////////////////
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Wrap the exception into an application-specific exception and rethrow it    
                DeleteDataException deleteException = new DeleteDataException(ex, TelmeVan.Access.Common.Constant.ExceptionFailAccessBoDelete, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(deleteException))
                {
                    throw deleteException;
                }
            }
        }

		//********************************************************************
		//	Retrieve the dialog associated with the 'Properties' context menu
		//********************************************************************
		public override PropertiesBase GetPropertiesDialog()
		{
            // Passes the current flag, which is false only right after Create, then restores it so
            // later dialogs get true.
            ControlPointProperties myProps = new ControlPointProperties(this, this.isEditMode);

            this.isEditMode = true;

            return myProps;
		}

		//********************************************************************
		//	Retrieve the dialog associated with the 'Actions' context menu
		//********************************************************************
        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
		{
            // A new actions dialog is built on every call.
            return new ControlPointActions(this, methods);
		}

        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            bool result = true;

            // result starts true and is ANDed with one check, so it equals the helper's answer for
            // this object's node id.
            result &= SecurityPermissionHelper.UserHasComponentPermissionForControlPoint(this._nodeId, permissionType);

            return result;
        }

        public override DeleteDialogResult DeleteDialog()
        {
            // This default result is returned when a handled exception is swallowed below.
            DeleteDialogResult deleteResult = new DeleteDialogResult();
            try
            {
                using (ComponentSingleDeletionForm deleteForm = new ComponentSingleDeletionForm(this))
                {
                    // When related items exist, the custom form is shown and the control point is
                    // deleted only on OK; otherwise the base dialog handles the whole deletion.
                    if (deleteForm.RelatedItemsView.Rows.Count > 0)
                    {
                        deleteForm.ShowDialog();
                        deleteResult = deleteForm.DeleteDialogResult;
                        if (deleteResult.Result == DialogResult.OK)
                        {
                            Delete();
                        }
                    }
                    else
                    {
                        deleteResult = base.DeleteDialog();
                    }
                }
            }
            catch (IDDataException idException)
            {
                if (AppContext.One.ExHandler.Handle(idException))
                {
                    throw;

                }
            }
            /////////////////////////////////////////////////////////////////////
            catch (Exception ex)
            {
                // Unlike the data methods, this path does not trace the exception and uses a fixed
                // message.
                DeleteDataException deleteException = new DeleteDataException("Failed to delete the database records.", ex);
                if (AppContext.One.ExHandler.Handle(deleteException))
                {
                    throw deleteException;
                }
            }
            return deleteResult;
        }

        public override void SetDefault()
        {
            // Only the default pulse is copied, and only when the template, its Node_ID, the
            // stored record and its DefaultPulse are all present; in every other case the pulse is
            // unchanged.
            if(this.TemplateObj != null)
            {
                if(this.TemplateObj.Node_ID.HasValue)
                {
                    // Fully qualified because this class is also named ControlPoint.
                    TelmeVan.Premisys.ControlPoint premCtrlPoint = TelmeVan.Premisys.ControlPoint.Read(this.TemplateObj.Node_ID.Value);
                    if (premCtrlPoint != null)
                    {
                        //Pulse
                        if (premCtrlPoint.DefaultPulse.HasValue)
                        {
                            this.DefaultPulse = premCtrlPoint.DefaultPulse.Value;
                        }
                    }
                    
                }
            }
        }
        #endregion
    }
}

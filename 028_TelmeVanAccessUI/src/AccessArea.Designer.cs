namespace TelmeVan.AccessUI
{
    using System;
    using System.Data.SqlClient;
    using System.Windows.Forms;

    using TelmeVan.Access.Common;
    using TelmeVan.AccessUI.OtherDialogs;
    using TelmeVan.Data;
    using TelmeVan.Data.SqlClient;
    using TelmeVan.Extensions;
    using TelmeVan.Resources;
    using TelmeVan.AccessUI.Properties;
    using AppContext = TelmeVan.AppContext;
    using TelmeVan.Access;

    /// <summary>
    /// Access area object encapsulates all the behavior and data required to fully maintain an access area.
    /// </summary>
    public class AccessArea : AccessBO
    {
        private int m_AccessArea_ID = -1;

        /// <summary>
        /// The m_ multi_ occupancy.
        /// </summary>
        private int m_Multi_Occupancy;

        /// <summary>
        /// The m_ access area mode_ id.
        /// </summary>
        private int m_AccessAreaMode_ID = 2;

        /// <summary>
        /// The m_ occupancy control.
        /// </summary>
        private int m_OccupancyControl;

        /// <summary>
        /// The m_ occupancy set.
        /// </summary>
        private int m_OccupancySet;

        /// <summary>
        /// The m_ occupancy max.
        /// </summary>
        private int m_OccupancyMax;

        /// <summary>
        /// The m_ occupancy up.
        /// </summary>
        private int m_OccupancyUp;

        /// <summary>
        /// The m_ occupancy down.
        /// </summary>
        private int m_OccupancyDown;

        /// <summary>
        /// The m_ flags.
        /// </summary>
        private short m_Flags;

        private bool isEditMode = true; //By default Edit mode has to be true

        /// <summary>
        /// Initializes a new instance of the <see cref="AccessArea"/> class.
        /// </summary>
        /// <param name="linkNode">
        /// The link node.
        /// </param>
        public AccessArea(LinkNode linkNode)
            : base(linkNode)
        {
            this.m_AccessArea_ID = linkNode.Id;
            this.Read();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AccessArea"/> class.
        /// </summary>
        /// <param name="DB_ID">
        /// The db_ id.
        /// </param>
        /// <param name="Parent">
        /// The parent.
        /// </param>
        public AccessArea(int DB_ID, object Parent)
            : base(DB_ID, Parent)
        {
            this.m_AccessArea_ID = DB_ID;
            this.ReadCreateIfAbsent();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AccessArea"/> class with no parent.
        /// </summary>
        public AccessArea(int DB_ID)
            : this(DB_ID, null)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AccessArea"/> class.
        /// </summary>
        /// <param name="DB_ID">
        /// The db_ id.
        /// </param>
        /// <param name="Multi_Occupancy">
        /// The multi_ occupancy.
        /// </param>
        /// <param name="AccessAreaMode_ID">
        /// The access area mode_ id.
        /// </param>
        /// <param name="OccupancyControl">
        /// The occupancy control.
        /// </param>
        /// <param name="OccupancySet">
        /// The occupancy set.
        /// </param>
        /// <param name="OccupancyMax">
        /// The occupancy max.
        /// </param>
        /// <param name="OccupancyUp">
        /// The occupancy up.
        /// </param>
        /// <param name="OccupancyDown">
        /// The occupancy down.
        /// </param>
        /// <param name="flags">
        /// The flags.
        /// </param>
        /// <param name="musterZone">
        /// The muster zone.
        /// </param>
        /// <param name="Parent">
        /// The parent.
        /// </param>
        public AccessArea(
                int DB_ID,
                int Multi_Occupancy,
                int AccessAreaMode_ID,
                int OccupancyControl,
                int OccupancySet,
                int OccupancyMax,
                int OccupancyUp,
                int OccupancyDown,
                short flags,
                bool musterZone,
                object Parent)
            : base(DB_ID, Parent)


        {
            base.Read();

            // set AccessArea specific fields
            this.m_AccessArea_ID = DB_ID;
            this.m_Multi_Occupancy = Multi_Occupancy;
            this.m_AccessAreaMode_ID = AccessAreaMode_ID;
            this.m_OccupancyControl = OccupancyControl;
            this.m_OccupancySet = OccupancySet;
            this.m_OccupancyMax = OccupancyMax;
            this.m_OccupancyUp = OccupancyUp;
            this.m_OccupancyDown = OccupancyDown;
            this.MusterZone = musterZone;
            this.m_Flags = flags;
        }
        /// <summary>
        /// Gets the access area_ id.
        /// </summary>
        public int AccessArea_ID { get { return this.m_AccessArea_ID; } }

        /// <summary>
        /// Gets or sets the multi_ occupancy.
        /// </summary>
        public int Multi_Occupancy { get { return this.m_Multi_Occupancy; } set { this.m_Multi_Occupancy = value; } }

        /// <summary>
        /// Gets or sets the access area mode_ id.
        /// </summary>
        public int AccessAreaMode_ID { get { return this.m_AccessAreaMode_ID; } set { this.m_AccessAreaMode_ID = value; } }

        /// <summary>
        /// Gets or sets the occupancy control.
        /// </summary>
        public int OccupancyControl { get { return this.m_OccupancyControl; } set { this.m_OccupancyControl = value; } }

        /// <summary>
        /// Gets or sets the occupancy set.
        /// </summary>
        public int OccupancySet { get { return this.m_OccupancySet; } set { this.m_OccupancySet = value; } }

        /// <summary>
        /// Gets or sets the occupancy max.
        /// </summary>
        public int OccupancyMax { get { return this.m_OccupancyMax; } set { this.m_OccupancyMax = value; } }

        /// <summary>
        /// Gets or sets the occupancy up.
        /// </summary>
        public int OccupancyUp { get { return this.m_OccupancyUp; } set { this.m_OccupancyUp = value; } }

        /// <summary>
        /// Gets or sets the occupancy down.
        /// </summary>
        public int OccupancyDown { get { return this.m_OccupancyDown; } set { this.m_OccupancyDown = value; } }

        /// <summary>
        /// Gets or sets the flags.
        /// </summary>
        public short Flags { get { return this.m_Flags; } set { this.m_Flags = value; } }
        /// <summary>
        /// Gets the operations available for the AccessArea object.
        /// </summary>
        public override int ControlMenuMask
        {
            get { return 1; }
        }

        /// <summary>
        /// The muster zone.
        /// </summary>
        public bool MusterZone
        {
            get;

            set;
        }

        /// <summary>
        /// Create a new access area record.
        /// </summary>
        public override void Create()
        {
            this.isEditMode = false;
            try
            {
                // Create the access area
                using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    connection.Open();
                    using (SqlCommand command = new SqlCommand("ID_AccessAreaCreate", connection))
                    {
                        command.CommandType = System.Data.CommandType.StoredProcedure;

                        command.Parameters.AddWithValue("@AccessArea_ID", m_AccessArea_ID);
                        command.Parameters.AddWithValue("@Multi_Occupancy", m_Multi_Occupancy);
                        command.Parameters.AddWithValue("@AccessAreaMode_ID", m_AccessAreaMode_ID);
                        command.Parameters.AddWithValue("@Occupancy_Control_Enable", m_OccupancyControl);
                        command.Parameters.AddWithValue("@Occupancy_Set", m_OccupancySet);
                        command.Parameters.AddWithValue("@Occupancy_Max", m_OccupancyMax);
                        command.Parameters.AddWithValue("@Occupancy_Up", m_OccupancyUp);
                        command.Parameters.AddWithValue("@Occupancy_Down", m_OccupancyDown);
                        command.Parameters.AddWithValue("@Flags", m_Flags);
                        command.Parameters.AddWithValue("@musterZone", MusterZone);
                        command.ExecuteNonQuery();
                    }
                }

                // Set the name of the access area
                string basename = ((AccessBOCollection)Parent).ChildName;
                Name = basename + "(ID: " + m_AccessArea_ID.ToString() + ")";
                Description = Constant.Description + basename;

                // Create the network components
                base.Create();

                // Associate our database record with a new link node
                base.AssociateLinkNode(((AccessBOCollection)this.Parent).Link, TreeType.Area, false);
            }
            catch (CreateDataException cde)
            {
                if (AppContext.One.ExHandler.Handle(cde))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var cde = new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(cde))
                {
                    throw cde;
                }
            }
        }

        /// <summary>
        /// Read the access area record.
        /// </summary>
        public override void Read()
        {
            try
            {
                using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand command = new SqlCommand("ID_AccessAreaRead", connection) { CommandType = System.Data.CommandType.StoredProcedure };
                    SqlParameter parameter = new SqlParameter("@AccessArea_ID", System.Data.SqlDbType.SmallInt);
                    parameter.SetInt(this.m_AccessArea_ID);
                    command.Parameters.Add(parameter);
                    connection.Open();
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            // set the parent class properties
                            base.Read();

                            // set AccessArea specific fields
                            this.m_Multi_Occupancy = reader["Multi_Occupancy"].GetInt();
                            this.m_AccessAreaMode_ID = reader["AccessAreaMode_ID"].GetInt();
                            this.m_OccupancyControl = reader["Occupancy_Control_Enable"].GetInt();
                            this.m_OccupancySet = reader["Occupancy_Set"].GetInt();
                            this.m_OccupancyMax = reader["Occupancy_Max"].GetInt();
                            this.m_OccupancyUp = reader["Occupancy_Up"].GetInt();
                            this.m_OccupancyDown = reader["Occupancy_Down"].GetInt();
                            this.m_Flags = reader["Flags"].GetShort();
                            this.MusterZone = reader["MusterZone"].GetBool(false);
                        }
                    }
                }
            }
            catch (ReadDataException rde)
            {
                if (AppContext.One.ExHandler.Handle(rde))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var rde = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(rde))
                {
                    throw rde;
                }
            }
        }

        /// <summary>
        /// Update the database record.
        /// </summary>
        public override void Update()
        {
            try
            {
                using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    connection.Open();
                    using (SqlCommand command = new SqlCommand("ID_AccessAreaUpdate", connection))
                    {
                        command.CommandType = System.Data.CommandType.StoredProcedure;

                        command.Parameters.AddWithValue("@AccessArea_ID", m_AccessArea_ID);
                        command.Parameters.AddWithValue("@Multi_Occupancy", m_Multi_Occupancy);
                        command.Parameters.AddWithValue("@AccessAreaMode_ID", m_AccessAreaMode_ID);
                        command.Parameters.AddWithValue("@Occupancy_Control_Enable", m_OccupancyControl);
                        command.Parameters.AddWithValue("@Occupancy_Set", m_OccupancySet);
                        command.Parameters.AddWithValue("@Occupancy_Max", m_OccupancyMax);
                        command.Parameters.AddWithValue("@Occupancy_Up", m_OccupancyUp);
                        command.Parameters.AddWithValue("@Occupancy_Down", m_OccupancyDown);
                        command.Parameters.AddWithValue("@Flags", m_Flags);
                        command.Parameters.AddWithValue("@musterZone", MusterZone);

                        command.ExecuteNonQuery();
                    }
                }

                base.Update();
            }
            catch (UpdateDataException ude)
            {
                if (AppContext.One.ExHandler.Handle(ude))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var ude = new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(ude))
                {
                    throw ude;
                }
            }
        }

        /// <summary>
        /// Delete the current access area.
        /// </summary>
        public override void Delete()
        {
            try
            {
                using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand command = new SqlCommand("ID_AccessAreaDelete", connection)
                                                     { CommandType = System.Data.CommandType.StoredProcedure };
                    SqlParameter parameter = new SqlParameter("@AccessArea_ID", System.Data.SqlDbType.SmallInt);
                    parameter.SetInt(this.m_AccessArea_ID);
                    command.Parameters.Add(parameter);
                    connection.Open();
                    command.ExecuteNonQuery();
                }

                base.Delete();
            }
            catch (DeleteDataException dde)
            {
                if (AppContext.One.ExHandler.Handle(dde))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var dde = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(dde))
                {
                    throw dde;
                }
            }
        }

        /// <summary>
        /// Get the properties dialog for this access area.
        /// </summary>
        /// <returns>
        /// Returns a dialog for modifying the access area.
        /// </returns>
        public override PropertiesBase GetPropertiesDialog()
        {
            var result = new AccessAreaProperties(this,isEditMode);
            isEditMode = true;

            return result;
        }

        /// <summary>
        /// Get a dialog with all the action for this access area.
        /// </summary>
        /// <returns>
        /// Returns a dialog with all the actions for the access area.
        /// </returns>
        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            return new AccessAreaActions(this, methods);
        }

        /// <summary>
        /// Deletes the current access area and performs clean up on the schedules table.
        /// </summary>
        /// <returns>
        /// Returns DialogResult.OK if the delete was successful.
        /// </returns>
        public override DeleteDialogResult DeleteDialog()
        {
            var result = new DeleteDialogResult();
            try
            {
                using (ComponentSingleDeletionForm form = new ComponentSingleDeletionForm(this))
                {
                    if (form.RelatedItemsView.Rows.Count > 0)
                    {
                        form.ShowDialog();
                        result = form.DeleteDialogResult;
                        if (result.Result == DialogResult.OK)
                        {
                            this.Delete();
                        }
                       
                    }
                    else
                    {
                        result = base.DeleteDialog();
                    }
                }
            }
            catch (IDDataException iddata)
            {
                if (AppContext.One.ExHandler.Handle(iddata))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                var iddata = new DeleteDataException("Failed to delete the database records.", ex);
                if (AppContext.One.ExHandler.Handle(iddata))
                {
                    throw iddata;
                }
            }

            return result;
        }
    }
}

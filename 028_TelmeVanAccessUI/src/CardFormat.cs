using System;
using System.Linq;

namespace TelmeVan.AccessUI
{
    using System.Data;
    using System.Data.SqlClient;

    using TelmeVan.Access.Common;
    using TelmeVan.Data;
    using TelmeVan.Data.SqlClient;
    using TelmeVan.Extensions;

    /// <summary>
    /// The CardFormat business object class.
    /// </summary>
    public class CardFormat : AccessBO
    {
        /// <summary>
        /// A value of -1 marks an ID not yet loaded or set. Read leaves it unchanged when the
        /// procedure returns no row.
        /// </summary>
        private int m_CardFormat_ID = -1;
        /// <summary>
        /// This keeps -1 whenever Read finds no row, so a default-constructed format carries -1 as
        /// its facility code.
        /// </summary>
        private int m_FacilityCode = -1;
        private int m_Cardholder_ID_Offset;
        private int m_Function_ID = 1;
        private int m_Value8;
        private int m_Value9;
        private int m_Value10;
        private int m_Value11;
        private int m_Value12;
        private int m_Value13;
        private int m_Value14;
        private int m_Value15;
        private int m_Value16;
        private int m_Value17;
        private int m_Value18;
        private int m_Value19;
        private bool m_Active;
        /// <summary>
        /// Create sets this to false so the next properties dialog opens in add mode.
        /// GetPropertiesDialog puts it back to true.
        /// </summary>
        private bool isEditMode = true; // Flag to check edit/ add operation.

        /// <summary>
        /// Initializes a new instance of the CardFormat class.
        /// </summary>
        /// <param name="linkNode">
        /// The object link node.
        /// </param>
        public CardFormat(LinkNode linkNode)
            : base(linkNode)
        {
            // Link node contains the card format ID
            this.m_CardFormat_ID = linkNode.Id;
            // This only reads. If no row exists, the ID comes from the link node and the other
            // fields keep their defaults.
            this.Read();
        }

        /// <summary>
        /// Initializes a new instance of the CardFormat class.
        /// </summary>
        /// <param name="CardFormat_ID">
        /// The card format id.
        /// </param>
        /// <param name="Parent">
        /// The parent object.
        /// </param>
        public CardFormat(int CardFormat_ID, object Parent)
            : base(CardFormat_ID, Parent)
        {
            this.m_CardFormat_ID = CardFormat_ID;
            // Unlike the link-node constructor, this path goes through ReadCreateIfAbsent.
            this.ReadCreateIfAbsent();
        }

        /// <summary>
        /// Initializes a new instance of the CardFormat class.
        /// </summary>
        /// <param name="CardFormat_ID">
        /// The card format id.
        /// </param>
        /// <param name="FacilityCode">
        /// The facility code.
        /// </param>
        /// <param name="Cardholder_ID_Offset">
        /// The cardholder id offset.
        /// </param>
        /// <param name="Function_ID">
        /// The function id.
        /// </param>
        /// <param name="Value8">
        /// Value8.
        /// </param>
        /// <param name="Value9">
        /// Value9.
        /// </param>
        /// <param name="Value10">
        /// Value10.
        /// </param>
        /// <param name="Value11">
        /// Value11.
        /// </param>
        /// <param name="Value12">
        /// Value12.
        /// </param>
        /// <param name="Value13">
        /// Value13.
        /// </param>
        /// <param name="Value14">
        /// Value14.
        /// </param>
        /// <param name="Value15">
        /// Value15.
        /// </param>
        /// <param name="Value16">
        /// Value16.
        /// </param>
        /// <param name="Value17">
        /// Value17.
        /// </param>
        /// <param name="Value18">
        /// Value18.
        /// </param>
        /// <param name="Value19">
        /// Value19.
        /// </param>
        /// <param name="Active">
        /// The active flag.
        /// </param>
        /// <param name="Parent">
        /// The parent object.
        /// </param>
        public CardFormat(int CardFormat_ID, int FacilityCode, int Cardholder_ID_Offset, int Function_ID, int Value8, int Value9, int Value10, int Value11, int Value12, int Value13, 
                      int Value14, int Value15, int Value16, int Value17, int Value18, int Value19, bool Active, object Parent)
            : base(CardFormat_ID, Parent)
        {
            // Only the common base properties are loaded here. The card format fields come from
            // the arguments and are never read from the database by this constructor.
            base.Read();

            // Set the member variables
            this.m_CardFormat_ID = CardFormat_ID;
            this.m_FacilityCode = FacilityCode;
            this.m_Cardholder_ID_Offset = Cardholder_ID_Offset;
            this.m_Function_ID = Function_ID;
            this.m_Value8 = Value8;
            this.m_Value9 = Value9;
            this.m_Value10 = Value10;
            this.m_Value11 = Value11;
            this.m_Value12 = Value12;
            this.m_Value13 = Value13;
            this.m_Value14 = Value14;
            this.m_Value15 = Value15;
            this.m_Value16 = Value16;
            this.m_Value17 = Value17;
            this.m_Value18 = Value18;
            this.m_Value19 = Value19;
            this.m_Active = Active;
        }

        // properties

        /// <summary>
        /// Gets the CardFormat_ID.
        /// </summary>
        public int CardFormat_ID
        {
            get
            {
                return this.m_CardFormat_ID;
            }
        }

        /// <summary>
        /// Gets or sets the facility code.
        /// </summary>
        public int FacilityCode
        {
            get
            {
                return this.m_FacilityCode;
            }

            set
            {
                this.m_FacilityCode = value;
            }
        }

        /// <summary>
        /// Gets or sets the cardholder id offset.
        /// </summary>
        public int Cardholder_ID_Offset
        {
            get
            {
                return this.m_Cardholder_ID_Offset;
            }

            set
            {
                this.m_Cardholder_ID_Offset = value;
            }
        }

        /// <summary>
        /// Gets or sets the function id.
        /// </summary>
        public int Function_ID
        {
            get
            {
                return this.m_Function_ID;
            }

            set
            {
                this.m_Function_ID = value;
            }
        }

        /// <summary>
        /// Gets or sets Value8.
        /// </summary>
        public int Value8
        {
            get
            {
                return this.m_Value8;
            }

            set
            {
                this.m_Value8 = value;
            }
        }

        /// <summary>
        /// Gets or sets Value9.
        /// </summary>
        public int Value9
        {
            get
            {
                return this.m_Value9;
            }

            set
            {
                this.m_Value9 = value;
            }
        }

        /// <summary>
        /// Gets or sets Value10.
        /// </summary>
        public int Value10
        {
            get
            {
                return this.m_Value10;
            }

            set
            {
                this.m_Value10 = value;
            }
        }

        /// <summary>
        /// Gets or sets Value11.
        /// </summary>
        public int Value11
        {
            get
            {
                return this.m_Value11;
            }

            set
            {
                this.m_Value11 = value;
            }
        }

        /// <summary>
        /// Gets or sets Value12.
        /// </summary>
        public int Value12
        {
            get
            {
                return this.m_Value12;
            }

            set
            {
                this.m_Value12 = value;
            }
        }

        /// <summary>
        /// Gets or sets Value13.
        /// </summary>
        public int Value13
        {
            get
            {
                return this.m_Value13;
            }

            set
            {
                this.m_Value13 = value;
            }
        }

        /// <summary>
        /// Gets or sets Value14.
        /// </summary>
        public int Value14
        {
            get
            {
                return this.m_Value14;
            }

            set
            {
                this.m_Value14 = value;
            }
        }

        /// <summary>
        /// Gets or sets Value15.
        /// </summary>
        public int Value15
        {
            get
            {
                return this.m_Value15;
            }

            set
            {
                this.m_Value15 = value;
            }
        }

        /// <summary>
        /// Gets or sets Value16.
        /// </summary>
        public int Value16
        {
            get
            {
                return this.m_Value16;
            }

            set
            {
                this.m_Value16 = value;
            }
        }

        /// <summary>
        /// Gets or sets Value17.
        /// </summary>
        public int Value17
        {
            get
            {
                return this.m_Value17;
            }

            set
            {
                this.m_Value17 = value;
            }
        }

        /// <summary>
        /// Gets or sets Value18.
        /// </summary>
        public int Value18
        {
            get
            {
                return this.m_Value18;
            }

            set
            {
                this.m_Value18 = value;
            }
        }

        /// <summary>
        /// Gets or sets Value19.
        /// </summary>
        public int Value19
        {
            get
            {
                return this.m_Value19;
            }

            set
            {
                this.m_Value19 = value;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether Active.
        /// </summary>
        public bool Active
        {
            get
            {
                return this.m_Active;
            }

            set
            {
                this.m_Active = value;
            }
        }

        /// <summary>
        /// Create card data in database.
        /// </summary>
        public override void Create()
        {
            try
            {
                // This is set before any database work, so a failed insert still leaves the next
                // dialog in add mode.
                this.isEditMode = false; // Set as add.

                // Create the record in the db
                using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand command = new SqlCommand("ID_CardFormatCreate", connection);
                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    // The ID travels as SmallInt, so it must fit in -32768..32767. A larger int
                    // fails when the command runs, and the general catch reports that failure.
                    SqlParameter param = new SqlParameter("@CardFormat_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_CardFormat_ID);
                    command.Parameters.Add(param);

                    // Facility code and offset go as Int. Function_ID and Value8 through Value19
                    // go as SmallInt and share the 16-bit range limit.
                    param = new SqlParameter("@FacilityCode", System.Data.SqlDbType.Int);
                    SqlParamHelper.SetInt(param, this.m_FacilityCode);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@CardholderIDOffset", System.Data.SqlDbType.Int);
                    SqlParamHelper.SetInt(param, this.m_Cardholder_ID_Offset);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Function_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Function_ID);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value8", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value8);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value9", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value9);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value10", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value10);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value11", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value11);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value12", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value12);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value13", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value13);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value14", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value14);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value15", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value15);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value16", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value16);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value17", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value17);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value18", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value18);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value19", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value19);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Active", System.Data.SqlDbType.Bit);
                    SqlParamHelper.SetBool(param, this.m_Active);
                    command.Parameters.Add(param);

                    connection.Open();
                    // The row is inserted before Name, Description and the tree link are set. A
                    // failure in those later steps leaves the database row in place.
                    command.ExecuteNonQuery();
                }

                // Get this proper name for trace
                var parent = (AccessBOCollection)this.Parent;
                string strName = parent.ChildName;
                // Set the Name field to some initial value
                this.Name = strName + "(ID: " + this.m_CardFormat_ID + ")";
                base.Description = Constant.Description + strName;

                // Call the common base class properties
                base.Create();

                // Associate this card format with its tree parent
                base.AssociateLinkNode(parent.Link, TreeType.AccessType, false);
            }

            // Rethrow data access exception
            catch (CreateDataException de)
            {
                // A CreateDataException is already in the layer's own type, so it is rethrown as
                // is to keep its stack. If Handle returns false, it is swallowed.
                if (AppContext.One.ExHandler.Handle(de))
                {
                    throw;
                }
            }

            // Handle any other exceptions
            catch (Exception e)
            {
                e.WriteToTrace();

                // Convert to a DataAccessException
                var de = new CreateDataException(e, Constant.ExceptionFailAccessBoCreate, this.GetType().Name);

                // Handle the exception
                if (AppContext.One.ExHandler.Handle(de))
                {
                    throw de;
                }
            }
        }

        /// <summary>
        /// Read CardFormat data.
        /// </summary>
        public override void Read()
        {
            try
            {
                using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand command = new SqlCommand("ID_CardFormatRead", connection);
                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    SqlParameter param = new SqlParameter("@CardFormat_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_CardFormat_ID);
                    command.Parameters.Add(param);

                    connection.Open();
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        // Only the first row is used. An empty result leaves every field,
                        // including the base properties, as it was.
                        if (reader.Read())
                        {
                            this.m_CardFormat_ID = SqlParamHelper.GetInt(reader["CardFormat_ID"]);
                            this.m_FacilityCode = SqlParamHelper.GetInt(reader["FacilityCode"]);                      
                            this.m_Cardholder_ID_Offset = SqlParamHelper.GetInt(reader["CardholderIDOffset"]);
                            this.m_Function_ID = SqlParamHelper.GetInt(reader["Function_ID"]);
                            this.m_Value8 = SqlParamHelper.GetInt(reader["Value8"]);
                            this.m_Value9 = SqlParamHelper.GetInt(reader["Value9"]);
                            this.m_Value10 = SqlParamHelper.GetInt(reader["Value10"]);
                            this.m_Value11 = SqlParamHelper.GetInt(reader["Value11"]);
                            this.m_Value12 = SqlParamHelper.GetInt(reader["Value12"]);
                            this.m_Value13 = SqlParamHelper.GetInt(reader["Value13"]);
                            this.m_Value14 = SqlParamHelper.GetInt(reader["Value14"]);
                            this.m_Value15 = SqlParamHelper.GetInt(reader["Value15"]);
                            this.m_Value16 = SqlParamHelper.GetInt(reader["Value16"]);
                            this.m_Value17 = SqlParamHelper.GetInt(reader["Value17"]);
                            this.m_Value18 = SqlParamHelper.GetInt(reader["Value18"]);
                            this.m_Value19 = SqlParamHelper.GetInt(reader["Value19"]);
                            // Unlike the integer columns, this goes through Convert.ToBoolean, so
                            // a DBNull Active value throws InvalidCastException and surfaces as a
                            // ReadDataException.
                            this.m_Active = Convert.ToBoolean(reader["Active"]);

                            // Read the base properties common to all classes
                            base.Read();
                        }
                    }
                }
            }

            // Rethrow DataAccessExceptions for the handler elsewhere
            catch (ReadDataException de)
            {
                // A ReadDataException passes through unchanged. Any other error is wrapped below,
                // and Handle's result decides whether either one is rethrown.
                if (AppContext.One.ExHandler.Handle(de))
                {
                    throw;
                }
            }

            // Handle any other exceptions
            catch (Exception e)
            {
                e.WriteToTrace();

                // Convert the exception to a DataAccessException
                var de = new ReadDataException(e, Constant.ExceptionFailAccessBoRead, this.GetType().Name);

                // Handle the exception
                if (AppContext.One.ExHandler.Handle(de))
                {
                    throw de;
                }
            }
        }

        /// <summary>
        /// Update card data in database.
        /// </summary>
        public override void Update()
        {
            try
            {
                using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand command = new SqlCommand("ID_CardFormatUpdate", connection);
                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    SqlParameter param = new SqlParameter("@CardFormat_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_CardFormat_ID);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@FacilityCode", System.Data.SqlDbType.Int);
                    SqlParamHelper.SetInt(param, this.m_FacilityCode);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@CardholderIDOffset", System.Data.SqlDbType.Int);
                    SqlParamHelper.SetInt(param, this.m_Cardholder_ID_Offset);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Function_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Function_ID);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value8", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value8);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value9", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value9);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value10", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value10);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value11", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value11);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value12", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value12);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value13", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value13);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value14", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value14);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value15", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value15);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value16", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value16);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value17", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value17);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value18", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value18);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Value19", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_Value19);
                    command.Parameters.Add(param);

                    param = new SqlParameter("@Active", System.Data.SqlDbType.Bit);
                    SqlParamHelper.SetBool(param, this.m_Active);
                    command.Parameters.Add(param);

                    connection.Open();
                    // The update and the push of reader flags to the affected panels happen
                    // together. If the push throws, base.Update is skipped.
                    ExecuteCardFormatAndUpdateUsage(command);
                }

                // Call the common base class properties
                base.Update();
            }
                // Let the UI layer handle it
            catch (UpdateDataException de)
            {
                // An UpdateDataException keeps its original stack. All other errors are wrapped
                // into one first.
                if (AppContext.One.ExHandler.Handle(de))
                    throw;
            }

            // Handle any other exceptions and rethrow in the data access namespace
            catch (Exception e)
            {
                e.WriteToTrace();

                var de = new UpdateDataException(e, Constant.ExceptionFailAccessBoUpdate, this.GetType().Name);

                if (AppContext.One.ExHandler.Handle(de))
                    throw de;
            }
        }

        /// <summary>
        /// Delete card data in database.
        /// </summary>
        public override void Delete()
        {
            try
            {
                using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand command = new SqlCommand("ID_CardFormatDelete", connection);
                    command.CommandType = System.Data.CommandType.StoredProcedure;
                    SqlParameter param = new SqlParameter("@CardFormat_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, this.m_CardFormat_ID);
                    command.Parameters.Add(param);

                    connection.Open();

                    // The delete also returns the affected panels, so readers get their format
                    // flags rewritten after the format is removed.
                    ExecuteCardFormatAndUpdateUsage(command);
                }

                // Call the common base class properties
                base.Delete();
            }

            // Handle IDDataException instances by passing them up, since we may have displayed an error message to the user
            // and no longer want to deal with the exception here.
            catch (IDDataException ide)
            {
                // This catches the whole IDDataException family, not just DeleteDataException, so
                // those pass through unwrapped.
                if (AppContext.One.ExHandler.Handle(ide))
                    throw;
            }

            // Handle any other exceptions and rethrow in the data access namespace
            catch (Exception e)
            {
                e.WriteToTrace();

                // Anything outside the IDDataException family is wrapped as a DeleteDataException
                // before Handle decides whether it propagates.
                var de = new DeleteDataException(e, Constant.ExceptionFailAccessBoDelete, this.GetType().Name);

                if (AppContext.One.ExHandler.Handle(de))
                    throw de;
            }
        }

        /// <summary>
        /// The get properties dialog.
        /// </summary>
        /// <returns>
        /// Returns properties dialog window.
        /// </returns>
        public override PropertiesBase GetPropertiesDialog()
        {
            // The dialog gets the mode as it stands now, before the reset on the next line.
            var properties = new CardFormatProperties(this, this.isEditMode);
            // The reset happens after the dialog is built, so only the first dialog after a Create
            // opens in add mode, even if that add was cancelled.
            this.isEditMode = true; // Reset to edit mode after an add is requested after a cancel.

            return properties;
        }

        /// <summary>
        /// Execute CardFormat command and also updates the card format flags of the readers on the affected panels
        /// </summary>
        /// <param name="command">The Sql command to execute </param>
        private static void ExecuteCardFormatAndUpdateUsage(SqlCommand command)
        {
            // Load the form masking for all PCUs.  We want to look at both feedback and cancel bytes since a
            // CardFormat could be being updated, deleted, or activated.     
            int maxCardFmtIndex = Lookup.ReadMaxCount("CFMT");        
            // The four mask arrays are indexed by each row's Mercury_Index. That index must stay
            // below the size built from the "CFMT" maximum count, or the lookups below throw
            // IndexOutOfRangeException.
            ACR.CardFormatMask[] cFmtMask, cFmtCancelByteMask;
            ACR.CardFormatCancelMask[] cFmtCancelMasks, cFmtCancelByteClearMasks;
            // The masks are loaded once, before the command runs, so every panel row returned by
            // the procedure is checked against the same mask set.
            ACR.LoadCardDataMasks(out cFmtMask, out cFmtCancelByteMask, out cFmtCancelMasks, out cFmtCancelByteClearMasks, maxCardFmtIndex);
            
            // The procedure runs only here. Whatever changed the card format is executed by this
            // reader, and each returned row names one affected panel and the format slot to push.
            using (SqlDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                {
                    int panelId = Convert.ToInt32(reader["SCP_ID"]);
                    int dbId = Convert.ToInt32(reader["DB_ID"]);
                    // This value is used only as the index into the mask arrays, never as a flag
                    // value itself.
                    int cfmtFlag = Convert.ToInt32(reader["Mercury_Index"]);

                    // Get the acrs for that panel
                    DataSet acrs = Lookup.GetPanelAcrs(panelId);
                    // A panel whose lookup returns no table has no readers to update and is
                    // skipped without error.
                    if (acrs.Tables.Count > 0)
                    {
                        foreach (DataRow row in acrs.Tables[0].Rows)
                        {
                            int acrId = Convert.ToInt32(row["ACR_ID"]);
                            // The stored Int16 is converted before masking so the bit tests below
                            // work on the reader's own flag layout.
                            int flags = ACR.ConvertFromDatabaseInt16(Convert.ToInt16(row["CDFormatFlag"]));
                            // This records whether either mask matched. If neither did, the reader
                            // still gets one push at the end.
                            bool updated = false;

                            // Feedback mask
                            if ((Convert.ToInt32(cFmtMask[cfmtFlag]) & flags) == Convert.ToInt32(cFmtMask[cfmtFlag]))
                            {
                                // clears any flags not supported by the hardware, such as the Mag flag (0x20)
                                flags = flags & Convert.ToInt32(cFmtCancelMasks[cfmtFlag]);
                                // The feedback branch writes the masked flags to the reader at
                                // once, before the cancel test runs.
                                ACR.UpdateCardFormat(panelId, acrId, flags);
                                updated = true;
                            }

                            // Cancel mask
                            if ((Convert.ToInt32(cFmtCancelByteMask[cfmtFlag]) & flags) == Convert.ToInt32(cFmtCancelByteMask[cfmtFlag]))
                            {
                                // clears any flags not supported by the hardware, such as the Mag flag (0x20)
                                flags = flags & Convert.ToInt32(cFmtCancelByteClearMasks[cfmtFlag]);
                                // When both masks match, the reader receives two writes, and the
                                // second one carries the flags after both clears.
                                ACR.UpdateCardFormat(panelId, acrId, flags);
                                updated = true;
                            }

                            // Non supported CdFormat, send down anyways to wipe out these flags if present.
                            if (!updated)
                            {
                                // The flags are sent exactly as read from the database, with no
                                // mask applied.
                                ACR.UpdateCardFormat(panelId, acrId, flags);
                            }
                        }
                    }
                }
            }
        }
    }
}

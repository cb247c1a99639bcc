/*
 * Keeps one access-control reader's settings in step with the system database: keypad mode, LED
 * drive mode, card data format flags and the OSDP baud rate, address, secure mode and tracing.
 * Each data method calls an ID_Reader stored procedure for the reader's own row and then the
 * matching AccessBO base method, so the row is written before the base step runs. The constructors
 * differ in where values come from: the tree node's ancestors plus a read, the hardware template
 * plus ReadCreateIfAbsent, or explicit arguments plus the base read only. Create applies fixed
 * values for some SIO types before inserting, then builds a default name and links the reader into
 * the system tree. A failure in any data method becomes a typed data exception that goes to the
 * application's exception handler, and it is rethrown only when the handler asks for it.
 */
using System;

using TelmeVan.Access.Common;
using TelmeVan.Data.SqlClient;
using TelmeVan.Data;
using TelmeVan.Premisys;
using TelmeVan.Extensions;
using TelmeVan.Security;
using SIOType = TelmeVan.Access.Common.SIOType;

namespace TelmeVan.AccessUI
{
    /// <summary>  
    /// Reader access-related business object. Inherits from the AccessBO class.
    /// </summary> 
    public class Reader : AccessBO
    {
        /// <summary>Keypad mode selector</summary>
        private int    m_KeypadMode_ID;    
        /// <summary>Card data format flag variable</summary>
        private int m_CardDataFormatFlags = 1;
        /// <summary>Link number of the parent serial controller</summary>  
        private int  m_SCP_ID = -1;   
        /// <summary>Link number of the parent serial input/output</summary>  
        private int  m_SIO_ID = -1;
        /// <summary>Link number of the reader</summary>   
        private int  m_Reader_ID = -1;
        /// <summary>LED drive mode selector</summary>
        private int m_LEDDriveMode_ID = 1;
        /// <summary>
        /// Stores if tree and database have been synced
        /// </summary>
        private bool isEditMode = true;

        /// <summary>
        /// Holds 7 until SetDefault, Read or the explicit constructor replaces it, and Create sets
        /// it to 1 when the parent SIO is type 87.
        /// </summary>
        public int OsdpBaudRate { get; set; } = 7;
        /// <summary>
        /// Stays true unless the template, a database row or a constructor argument supplies
        /// another value.
        /// </summary>
        public bool OsdpSecureMode { get; set; } = true;

        /// <summary>
        /// Standard constructor for creating a new instance of a Reader.
        /// </summary>
        /// <param name="linkNode">LinkNode (in treeview) with which this table is associated.</param>
        public Reader(LinkNode linkNode)
            : base(linkNode)
        {
            // The SIO id comes from the grandparent node and the SCP id from four levels up, so
            // the tree must have exactly that nesting or the Parent chain fails or picks the wrong
            // ids.
            m_Reader_ID = linkNode.Id;
            m_SIO_ID = linkNode.Parent.Parent.Id;
            m_SCP_ID = linkNode.Parent.Parent.Parent.Parent.Id;
            // Runs last because ID_ReaderRead looks the row up by the reader and SIO ids set just
            // above.
            this.Read();
        }
        /// <summary>
        /// Constructor for the Reader class
        /// </summary>
        /// <param name="DB_ID">The value of the Reader's ID in the database</param>
        /// <param name="MercuryIndex">The value of the Reader's Mercury number</param>
        /// <param name="parent">the reader's parent in the access control tree view</param>
        public Reader(int DB_ID, int MercuryIndex, object parent)
            : base(DB_ID, parent)
        {
            // The parent must be a ReaderCollection, or this cast throws before any field is set;
            // the SIO and SCP ids are taken from it.
            ReaderCollection readerCollection = (ReaderCollection)parent;

            m_Reader_ID = DB_ID;
            this.MercuryIndex = MercuryIndex;         
            m_SIO_ID = readerCollection.SIO_ID;
            m_SCP_ID = readerCollection.SCP_ID;
            // Must be set before SetDefault, which passes NameSpaceID to HardwareTemplate.Read to
            // find the reader template.
            NameSpaceID = (short)TelmeVan.Premisys.NameSpace.ReaderParameter;

            // Grab default parameters for the properties dialog
            SetDefault();

            // Called after the ids, the index and the template defaults are in place, so it works
            // with those values.
            this.ReadCreateIfAbsent();
        }
        /// <summary>
        /// Overloaded Reader class constructor.
        /// </summary>
        /// <param name="DB_ID">Link number of the reader in the database.</param>
        /// <param name="SIO_ID">Link number of the parent serial input/output in the database.</param>
        /// <param name="SCP_ID">Link number of the parent serial controller in the database.</param>
        /// <param name="MercuryIndexToSet">Index of the reader in the parent serial input/output.</param>
        /// <param name="KeypadMode_ID">Keypad operational mode.</param>
        /// <param name="LEDDriveMode_ID">LED drive mode.</param>
        /// <param name="CardDataFormatFlags">Card data format.</param>
        /// <param name="Parent">Reader's parent in the access control tree view.</param>
        public Reader(int DB_ID, int SIO_ID, int SCP_ID, int MercuryIndexToSet, int KeypadMode_ID, int LEDDriveMode_ID, int CardDataFormatFlags, int osdpBaudRate, int osdpAddress, bool osdpSecureMode, bool osdpTracing, object Parent)
            : base(DB_ID, Parent)
        {
            // Every setting is taken as given, and no template lookup happens in this constructor.
            m_Reader_ID = DB_ID;
            m_SIO_ID = SIO_ID;
            m_SCP_ID = SCP_ID;
            MercuryIndex = MercuryIndexToSet;
            m_KeypadMode_ID = KeypadMode_ID;
            m_LEDDriveMode_ID = LEDDriveMode_ID;
            m_CardDataFormatFlags = CardDataFormatFlags;
            OsdpBaudRate = osdpBaudRate;
            OsdpAddress = osdpAddress;
            OsdpSecureMode = osdpSecureMode;
            OsdpTracing = osdpTracing;

            // Only the base read runs, so the reader values passed in stay as they are and
            // ID_ReaderRead does not replace them.
            base.Read();
        }
        /// <summary>
        /// Copies reader defaults from the hardware template into the fields; if no template is
        /// found or it has no Node_ID, every field keeps its current value.
        /// </summary>
        public override void SetDefault()
        {
            // Use default values for reader parameters stored in the Hardware Template.
            SIO parent = new SIO(SIO_ID);
            // A null second argument is passed; the result can be null and is checked below.
            ID_HardwareTemplateReadResult hardwareTemplateResult = HardwareTemplate.Read(NameSpaceID, null);

            if (hardwareTemplateResult != null)
            {
                if (hardwareTemplateResult.Node_ID.HasValue)
                {
                    // The template is itself a stored reader, loaded by the template's Node_ID.
                    TelmeVan.Premisys.Reader readerTemplate = TelmeVan.Premisys.Reader.Read(hardwareTemplateResult.Node_ID.Value);

                    // Keypad mode, LED drive mode and card format flags are read with Value and so
                    // must be present on the template; the OSDP fields below are only copied when
                    // they are set.
                    m_KeypadMode_ID = readerTemplate.KeypadMode_ID.Value;
                    // On SIO type 143 the LED drive mode keeps its current value, and Create later
                    // sets it to 7 for that type in any case.
                    if ((short)parent.SIOType_ID != (short)143)
                    {
                        m_LEDDriveMode_ID = readerTemplate.LEDDriveMode_ID.Value;
                    }
                    m_CardDataFormatFlags = readerTemplate.CardDataFormatFlags.Value;
                    // Example: on SIO type 87 a template baud rate of 2 is copied, while 5 leaves
                    // OsdpBaudRate at 7; on any other SIO type both values are copied.
                    if (readerTemplate.OSDP_BaudRate != null)
                    {
                        // Baud rates of 3 and above from the template are ignored on this SIO type.
                        if ((short)parent.SIOType_ID != (short)87 ||
                            readerTemplate.OSDP_BaudRate.Value < 3)
                        {
                            this.OsdpBaudRate = readerTemplate.OSDP_BaudRate.Value;
                        }
                    }
                    // The address and secure mode are copied only when the template has a value,
                    // otherwise the current ones remain.
                    if (readerTemplate.OSDP_Address.HasValue)
                    {
                        this.OsdpAddress = (int)readerTemplate.OSDP_Address;
                    }
                    if (readerTemplate.OSDP_SecureMode.HasValue)
                    {
                        this.OsdpSecureMode = (bool)readerTemplate.OSDP_SecureMode;
                    }
                }
            }
        }        

        /// <summary>
        /// Sets or fetches the m_SCP_ID property of a Reader object.
        /// </summary>
        /// <value>Sets or fetches the link number of the parent serial controller in the database.</value>
        public int SCP_ID 
        {
            // No range check is made here; the value is sent as SmallInt by Create and Update.
            get { return m_SCP_ID; }
            set { m_SCP_ID = value; }
        }
        /// <summary>
        /// Sets or fetches the m_SIO_ID property of a Reader object.
        /// </summary>
        /// <value>Sets or fetches the link number of the parent serial input/output in the database.</value>
        public int SIO_ID
        {
            // Read uses this id as a lookup key, so it must match the stored row before Read is
            // called.
            get { return m_SIO_ID; }
            set { m_SIO_ID = value; }
        }
        /// <summary>
        /// Sets or fetches the m_Reader_ID property of a Reader object.
        /// </summary>
        /// <value>Sets or fetches the link number of the reader in the database.</value>
        public int Reader_ID
        {
            // Create, Read, Update and Delete all key on this id.
            get { return m_Reader_ID; }
            set { m_Reader_ID = value; }
        }
        /// <summary>
        /// Sets or fetches the m_CardDataFormat property of a Reader object.
        /// </summary>
        /// <value>Sets or fetches the card data format.</value>
        public int CardDataFormat
        {
            // Exposes the card data format flags field; Create sets it to 0 when the parent SIO is
            // type 55.
            get { return m_CardDataFormatFlags; }
            set { m_CardDataFormatFlags = value; }
        }
        /// <summary>
        /// Sets or fetches the m_LEDDriveMode property of a Reader object.
        /// </summary>
        /// <value>Sets or fetches the LED drive mode.</value>
        public int LEDDriveMode
        {
            // Create can set this value regardless of what is stored here: 7 on SIO type 143 and 0
            // on type 55.
            get { return m_LEDDriveMode_ID; }
            set { m_LEDDriveMode_ID = value; }
        }
        /// <summary>
        /// Sets or fetches the m_KeypadModeproperty of a Reader object.
        /// </summary>
        /// <value>Sets or fetches the keypad operational mode.</value>
        public int KeypadMode 
        {
            // Create sets this to 1 when the parent SIO is type 55.
            get { return m_KeypadMode_ID; }
            set { m_KeypadMode_ID = value; }
        }
        /// <summary>
        /// Defaults to 0 unless a template, a row or the explicit constructor sets it.
        /// </summary>
        public int OsdpAddress { get; set; }

        /// <summary>
        /// Defaults to false, and a null column read by Read also gives false.
        /// </summary>
        public bool OsdpTracing { get; set; }
        public override int MenuMask
        {
            // Combines the Edit and Delete flags with a bitwise OR, so those are the two menu
            // actions offered for a reader.
            get { return (int)BOMenuMask.Edit | (int)BOMenuMask.Delete; }
        }
        [System.ComponentModel.Localizable(false)]
        public override void Create()
        {
            try
            {
                // Cleared first so the next GetPropertiesDialog call opens the dialog in create
                // mode.
                isEditMode = false;

                using (System.Data.SqlClient.SqlConnection cn = new System.Data.SqlClient.SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The parent SIO is loaded fresh by id so the fixed per-type values can be
                    // applied before the parameters are built; these values replace anything the
                    // caller set.
                    SIO sio = new SIO(m_SIO_ID);
                    if ((short)sio.SIOType_ID == (short)143)
                    {
                        this.LEDDriveMode = 7;
                    }
                    // For SIO type 55 the keypad mode, LED drive mode and card format are fixed at
                    // 1, 0 and 0.
                    if ((short)sio.SIOType_ID == (short)55)
                    {
                        this.KeypadMode = 1;
                        this.LEDDriveMode = 0;
                        this.CardDataFormat = 0;
                    }

                    // All ids and settings are sent as SmallInt and the two OSDP flags as Bit.
                    System.Data.SqlClient.SqlCommand sqlCom = new System.Data.SqlClient.SqlCommand("ID_ReaderCreate", cn);
                    sqlCom.CommandType = System.Data.CommandType.StoredProcedure;

                    System.Data.SqlClient.SqlParameter sqlPar;
                    sqlPar = new System.Data.SqlClient.SqlParameter("@Reader_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_Reader_ID);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@SIO_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_SIO_ID);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@SCP_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_SCP_ID);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@Mercury_Reader_Index", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, MercuryIndex);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@KeypadMode_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_KeypadMode_ID);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@LEDDriveMode_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_LEDDriveMode_ID);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@CardDataFormatFlags", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_CardDataFormatFlags);
                    sqlCom.Parameters.Add(sqlPar);
                    // Set before the baud rate parameter is built, so the stored row and the
                    // object hold the same value.
                    if ((short)sio.SIOType_ID == (short)87)
                    {
                        this.OsdpBaudRate = 1;
                    }
                    sqlPar = new System.Data.SqlClient.SqlParameter("@OSDP_BaudRate", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, OsdpBaudRate);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@OSDP_Address", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, OsdpAddress);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@OSDP_SecureMode", System.Data.SqlDbType.Bit);
                    SqlParamHelper.SetBool(sqlPar, OsdpSecureMode);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@OSDP_Tracing", System.Data.SqlDbType.Bit);
                    SqlParamHelper.SetBool(sqlPar, OsdpTracing);
                    sqlCom.Parameters.Add(sqlPar);

                    // The connection opens only after every parameter is in place, and the using
                    // block disposes it after the insert.
                    cn.Open();

                    sqlCom.ExecuteNonQuery();
                }
                
                //Create default name/description
                string node = ((AccessBO)((AccessBOCollection)Parent).Parent).Name;
                // Reaches the SIO through the same Parent chain, this time cast to
                // ReaderCollection and SIO, to get its type and door setting.
                SIO sioObj = (SIO)((ReaderCollection)Parent).Parent;
                // The board type derived from the SIO type feeds GenerateName along with the SIO's
                // GenDoors value.
                BoardType boardType = AccessBO.DetermineBoardType((SIOType)(short)sioObj.SIOType_ID);
                this.Name = base.GenerateName(node, sioObj.GenDoors, boardType);
                // The description is the constant prefix followed directly by the generated name.
                this.Description = String.Format("{0}{1}", Constant.Description, Name);

                // Runs only after the reader row is inserted and the name is set, so the base
                // record gets the generated name and description.
                base.Create();
                
                // Attaches the reader under the collection's link in the system tree.
                this.AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.System, false);
            }
            catch (CreateDataException ex)
            {
                // An existing CreateDataException is rethrown unchanged only when the handler
                // returns true; otherwise Create returns as if it had succeeded.
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                // Any other error is traced and wrapped with this class's name, and it is thrown
                // only if the handler asks.
                ex.WriteToTrace();
                CreateDataException createDataException = new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate, new System.String[] { this.GetType().Name });
                if (AppContext.One.ExHandler.Handle(createDataException))
                {
                    throw createDataException;
                }
            }
        }
        /// <summary>
        /// Loads the settings from the first row returned; if there is no row the fields keep their
        /// values and base.Read is skipped.
        /// </summary>
        public override void Read()
        {
            try
            {
                using (System.Data.SqlClient.SqlConnection cn = new System.Data.SqlClient.SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    System.Data.SqlClient.SqlCommand sqlCom = new System.Data.SqlClient.SqlCommand("ID_ReaderRead", cn);
                    sqlCom.CommandType = System.Data.CommandType.StoredProcedure;

                    System.Data.SqlClient.SqlParameter sqlPar;
                    sqlPar = new System.Data.SqlClient.SqlParameter("@Reader_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_Reader_ID);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@SIO_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_SIO_ID);
                    sqlCom.Parameters.Add(sqlPar);

                    cn.Open();

                    using (System.Data.SqlClient.SqlDataReader Rdr = sqlCom.ExecuteReader())
                    {
                        if (Rdr.Read())
                        {
                            // SCP_ID is replaced from the row, while Reader_ID and SIO_ID stay as
                            // the keys used for the lookup.
                            m_SCP_ID = SqlParamHelper.GetInt(Rdr["SCP_ID"]);
                            MercuryIndex = SqlParamHelper.GetInt(Rdr["Mercury_Reader_Index"]);
                            m_KeypadMode_ID = SqlParamHelper.GetInt(Rdr["KeypadMode_ID"]);
                            m_LEDDriveMode_ID = SqlParamHelper.GetInt(Rdr["LEDDriveMode_ID"]);
                            m_CardDataFormatFlags = SqlParamHelper.GetInt(Rdr["CardDataFormatFlags"]);
                            OsdpBaudRate = SqlParamHelper.GetInt(Rdr["OSDP_BaudRate"]);
                            OsdpAddress = SqlParamHelper.GetInt(Rdr["OSDP_Address"]);
                            // A null secure mode or tracing value reads as false, not as the
                            // property defaults.
                            OsdpSecureMode = SqlParamHelper.GetBool(Rdr["OSDP_SecureMode"], false);
                            OsdpTracing = SqlParamHelper.GetBool(Rdr["OSDP_Tracing"], false);

                            // Only reached when a row exists, so base data is never loaded for a
                            // reader that has no row.
                            base.Read();
                        }
                    }
                }
            }
            catch (ReadDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                ReadDataException readDataException = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, new System.String[] { this.GetType().Name });
                if (AppContext.One.ExHandler.Handle(readDataException))
                {
                    throw readDataException;
                }
            }
        }
        /// <summary>
        /// Writes every reader field back and then calls base.Update; if the stored procedure
        /// throws, the base update is skipped and the error goes to the handler.
        /// </summary>
        public override void Update()
        {
            try
            {
                using (System.Data.SqlClient.SqlConnection cn = new System.Data.SqlClient.SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // No per-SIO-type values are applied here, so Update stores the fields exactly
                    // as they stand.
                    System.Data.SqlClient.SqlCommand sqlCom = new System.Data.SqlClient.SqlCommand("ID_ReaderUpdate", cn);
                    sqlCom.CommandType = System.Data.CommandType.StoredProcedure;
                    System.Data.SqlClient.SqlParameter sqlPar;
                    sqlPar = new System.Data.SqlClient.SqlParameter("@Reader_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_Reader_ID);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@SIO_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_SIO_ID);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@SCP_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_SCP_ID);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@Mercury_Reader_Index", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, MercuryIndex);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@KeypadMode_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_KeypadMode_ID);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@LEDDriveMode_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_LEDDriveMode_ID);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@CardDataFormatFlags", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_CardDataFormatFlags);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@OSDP_BaudRate", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, OsdpBaudRate);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@OSDP_Address", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, OsdpAddress);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@OSDP_SecureMode", System.Data.SqlDbType.Bit);
                    SqlParamHelper.SetBool(sqlPar, OsdpSecureMode);
                    sqlCom.Parameters.Add(sqlPar);
                    sqlPar = new System.Data.SqlClient.SqlParameter("@OSDP_Tracing", System.Data.SqlDbType.Bit);
                    SqlParamHelper.SetBool(sqlPar, OsdpTracing);
                    sqlCom.Parameters.Add(sqlPar);

                    cn.Open();
                    sqlCom.ExecuteNonQuery();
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
                UpdateDataException updateDataException = new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate, new System.String[] { this.GetType().Name });
                if (AppContext.One.ExHandler.Handle(updateDataException))
                {
                    throw updateDataException;
                }
            }
        }
        /// <summary>
        /// Deletes the row by reader id alone, then calls base.Delete.
        /// </summary>
        public override void Delete()
        {
            try
            {
                using (System.Data.SqlClient.SqlConnection cn = new System.Data.SqlClient.SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    System.Data.SqlClient.SqlCommand sqlCom = new System.Data.SqlClient.SqlCommand("ID_ReaderDelete", cn);
                    sqlCom.CommandType = System.Data.CommandType.StoredProcedure;
                    System.Data.SqlClient.SqlParameter sqlPar;
                    sqlPar = new System.Data.SqlClient.SqlParameter("@Reader_ID", System.Data.SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(sqlPar, m_Reader_ID);
                    sqlCom.Parameters.Add(sqlPar);
                    
                    cn.Open();

                    sqlCom.ExecuteNonQuery();
                }

                // Skipped when the stored procedure throws, so the base record stays unless the
                // reader row was deleted.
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
                DeleteDataException deleteDataException = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, new System.String[] { this.GetType().Name });
                if (AppContext.One.ExHandler.Handle(deleteDataException))
                {
                    throw deleteDataException;
                }
            }
        }
        /// <summary>
        /// Passes the current mode to the dialog and then sets it back to true. Example: after
        /// Create the first dialog gets false and every later one gets true.
        /// </summary>
        public override PropertiesBase GetPropertiesDialog()
        {
            ReaderProperties pd = new ReaderProperties(this, isEditMode);
            
            isEditMode = true;
            
            return pd;
        }
    }
}

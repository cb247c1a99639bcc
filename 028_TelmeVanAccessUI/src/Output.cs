/*
 * Loads, creates, updates and deletes one output record through the ID_Output* stored procedures,
 * and then lets the AccessBO base handle the shared part of each operation. Each output belongs to
 * an SIO, which belongs to an SCP. Constructors take these ids from the tree link node, from the
 * parent OutputCollection or from arguments. When the object is built from a collection, its relay
 * mode comes from the hardware template for the SIO's type. Create builds the display name from
 * the parent SIO's name, door setting and board type. Errors are wrapped and passed to
 * AppContext.One.ExHandler, which decides whether they are rethrown.
 */
using System;
using System.ComponentModel;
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
using TelmeVan.Security.Common;

namespace TelmeVan.AccessUI
{
	public class Output : AccessBO
	{
	    /// <summary>
	    /// No initializer, so it is 0 until a template, a database row or a constructor argument
	    /// sets it.
	    /// </summary>
	    private int m_RelayMode_ID;

        private int m_SCP_ID = -1;

        private int m_SIO_ID = -1;

        private int m_Output_ID = -1;

        /// <summary>
        /// Set to false by Create and used by the next GetPropertiesDialog call, which turns it
        /// back on.
        /// </summary>
        private bool isEditMode = true;

        public Output(LinkNode linkNode)
            : base(linkNode)
        {
            this.m_Output_ID = linkNode.Id;
            // The SIO id is two levels up the link tree and the SCP id four levels up.
            this.m_SIO_ID = linkNode.Parent.Parent.Id;
            this.m_SCP_ID = linkNode.Parent.Parent.Parent.Parent.Id;
            Read();
        }

        /// <summary>
        ///     constructor.
        /// </summary>
        public Output(int DB_ID, int MercuryIndex, object parent)
            : base(DB_ID, parent)
        {
            // The parent must be an OutputCollection; it supplies both the SIO and SCP ids.
            OutputCollection collection = (OutputCollection)parent;
            this.m_Output_ID = DB_ID;
            this.m_SIO_ID = collection.SIO_ID;
            this.m_SCP_ID = collection.SCP_ID;
            this.NameSpaceID = Convert.ToInt16(ID_ObjectNameSpace.ID_Output);

            // The SIO id is converted to Int16, so a value above 32767 throws OverflowException.
            Premisys.SIO tmpSio = Premisys.SIO.Read(Convert.ToInt16(this.SIO_ID));
            // The hardware template is looked up by the output namespace and the SIO's type flag.
            var tmp = Premisys.HardwareTemplate.Read(this.NameSpaceID, Convert.ToInt32(tmpSio.SioTypeFlag));
            if (tmp != null)
            {
                // When there is no template or it has no node id, the relay mode stays 0.
                if (tmp.Node_ID.HasValue)
                {
                    Premisys.OutputPoint tmpOut = Premisys.OutputPoint.Read(tmp.Node_ID.Value);
                    this.m_RelayMode_ID = tmpOut.RelayMode_ID.Value;
                }
            }

            // The index is set before ReadCreateIfAbsent so that call sees the right index.
            this.MercuryIndex = MercuryIndex;
            this.ReadCreateIfAbsent();
        }

        public Output(int DB_ID, int SIO_ID, int SCP_ID, int MercuryIndex, int RelayMode_ID, object Parent)
            : base(DB_ID, Parent)
        {
            this.m_Output_ID = DB_ID;
            this.m_SIO_ID = SIO_ID;
            this.m_SCP_ID = SCP_ID;
            this.MercuryIndex = MercuryIndex;
            this.m_RelayMode_ID = RelayMode_ID;
            // Only base.Read is called, so the values passed in are not replaced by the output
            // row.
            base.Read();
        }

        /// <summary>
        /// Returns the output's SCP Location ID
        /// </summary>
        public int SCP_ID
        {
            get { return this.m_SCP_ID; }
            set { this.m_SCP_ID = value; }
        }

        /// <summary>
        /// Returns the output's SIO Location ID
        /// </summary>
        public int SIO_ID
        {
            get { return this.m_SIO_ID; }
            set { this.m_SIO_ID = value; }
        }

        /// <summary>
        /// Returns the Output ID number
        /// </summary>
        public int Output_ID
        {
            get { return this.m_Output_ID; }
            set { this.m_Output_ID = value; }
        }

        /// <summary>
        /// Returns the Output Mode ID number
        /// </summary>
        public int RelayMode_ID
        {
            get { return this.m_RelayMode_ID; }
            set { this.m_RelayMode_ID = value; }
        }

        /// <summary>
        /// A menu mask for outputs only want delete and properties.
        /// </summary>
        public override int MenuMask
        {
            // Ignores base.MenuMask and always returns 10, which is bits 8 and 2.
            get { return 10; }
        }

        [System.ComponentModel.Localizable(false)]
		public override void Create()
		{
	        try
	        {
		        // Cleared first so the properties dialog opened right after creation runs in
		        // non-edit mode.
		        this.isEditMode = false;
		        using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
		        {
			        // Create the command object
			        SqlCommand cmd_addOutput = new SqlCommand("ID_OutputCreate", conn);
			        // All parameters are SmallInt, so each value must fit in -32768..32767.
			        cmd_addOutput.CommandType = CommandType.StoredProcedure;

			        // Supply parameters
			        SqlParameter parm_OutputDBID = new SqlParameter("@Output_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_OutputDBID, m_Output_ID);
			        cmd_addOutput.Parameters.Add(parm_OutputDBID);

			        SqlParameter parm_SIODBID = new SqlParameter("@SIO_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_SIODBID, m_SIO_ID);
			        cmd_addOutput.Parameters.Add(parm_SIODBID);

			        SqlParameter parm_SCPDBID = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_SCPDBID, m_SCP_ID);
			        cmd_addOutput.Parameters.Add(parm_SCPDBID);

			        SqlParameter parm_Mercury_Output_Index =
				        new SqlParameter("@Mercury_Output_Index", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_Mercury_Output_Index, this.MercuryIndex);
			        cmd_addOutput.Parameters.Add(parm_Mercury_Output_Index);

			        SqlParameter parm_RelayMode_ID = new SqlParameter("@RelayMode_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parm_RelayMode_ID, m_RelayMode_ID);
			        cmd_addOutput.Parameters.Add(parm_RelayMode_ID);

			        conn.Open();
			        cmd_addOutput.ExecuteNonQuery();
		        }

		        // Parent is the OutputCollection, and its parent must be the SIO; parentName is
		        // that SIO's name.
		        string parentName = ((AccessBO)((AccessBOCollection)this.Parent).Parent).Name;
		        SIO parentSio = (SIO)((OutputCollection)this.Parent).Parent;

		        // The SIO's type id is cast to SIOType to choose the board type used in the name.
		        var boardType = DetermineBoardType((SIOType)parentSio.SIOType_ID);

		        Name = GenerateName(parentName, parentSio.GenDoors, boardType);
		        // Unlike the name, the description is built from the generated name rather than
		        // the parent's name.
		        this.Description = Constant.Description + this.Name;

		        // Runs only after the output row is stored; an exception before this point skips
		        // it.
		        base.Create();

		        AssociateLinkNode(((AccessBOCollection)this.Parent).Link, TreeType.Panel_Tree, false);
	        }
	        catch (CreateDataException ex)
	        {
		        if (AppContext.One.ExHandler.Handle(ex))
		        {
			        throw;
		        }
	        }
	        catch (Exception ex)
	        {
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
        /// Looks the row up by output id and SIO id, and fills only the SCP id, index and relay
        /// mode; base.Read runs even when no row is found.
        /// </summary>
        public override void Read()
	    {
            try
	        {
		        using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
		        {
			        // Create the command object
			        SqlCommand cmd_OutputRead = new SqlCommand("ID_OutputRead", conn);
			        cmd_OutputRead.CommandType = CommandType.StoredProcedure;

			        // Supply parameters
			        SqlParameter parmOutputDBID = new SqlParameter("@Output_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parmOutputDBID, m_Output_ID);
			        cmd_OutputRead.Parameters.Add(parmOutputDBID);

			        SqlParameter parmSIODBID = new SqlParameter("@SIO_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parmSIODBID, m_SIO_ID);
			        cmd_OutputRead.Parameters.Add(parmSIODBID);

			        conn.Open();
			        // Query database for this output
			        using (SqlDataReader reader = cmd_OutputRead.ExecuteReader())
			        {
				        if (reader.Read())
				        {
					        m_SCP_ID = SqlParamHelper.GetInt(reader["SCP_ID"]);
					        // The column name here is Mercury_OutPut_Index, spelled differently
					        // from the parameter name used for writes.
					        this.MercuryIndex = SqlParamHelper.GetInt(reader["Mercury_OutPut_Index"]);
					        m_RelayMode_ID = SqlParamHelper.GetInt(reader["RelayMode_ID"]);
				        }
			        }
		        }

		        base.Read();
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

		        ReadDataException readEx =
			        new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, this.GetType().Name);
		        if (AppContext.One.ExHandler.Handle(readEx))
		        {
			        throw readEx;
		        }
	        }
	    }


        /// <summary>
        ///     Updates the data for this output
        /// </summary>
		public override void Update()
		{
	        try
	        {
		        using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
		        {
			        // Create the command object
			        SqlCommand cmd_OutputUpdate = new SqlCommand("ID_OutputUpdate", conn);
			        cmd_OutputUpdate.CommandType = CommandType.StoredProcedure;

			        // Supply parameters
			        SqlParameter parmOutputDBID = new SqlParameter("@Output_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parmOutputDBID, m_Output_ID);
			        cmd_OutputUpdate.Parameters.Add(parmOutputDBID);

			        SqlParameter parmSIODBID = new SqlParameter("@SIO_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parmSIODBID, m_SIO_ID);
			        cmd_OutputUpdate.Parameters.Add(parmSIODBID);

			        SqlParameter parmSCPDBID = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parmSCPDBID, m_SCP_ID);
			        cmd_OutputUpdate.Parameters.Add(parmSCPDBID);

			        SqlParameter parmMercuryOutputIndex =
				        new SqlParameter("@Mercury_Output_Index", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parmMercuryOutputIndex, this.MercuryIndex);
			        cmd_OutputUpdate.Parameters.Add(parmMercuryOutputIndex);

			        SqlParameter parmRelayModeID = new SqlParameter("@RelayMode_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parmRelayModeID, m_RelayMode_ID);
			        cmd_OutputUpdate.Parameters.Add(parmRelayModeID);

			        conn.Open();
			        cmd_OutputUpdate.ExecuteNonQuery();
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
		/// Deletes the output row first; base.Delete is skipped if the procedure throws.
		/// </summary>
		public override void Delete()
		{
	        try
	        {
		        // Create the command object
		        using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
		        {
			        SqlCommand cmd_DoorDelete = new SqlCommand("ID_OutputDelete", conn);
			        cmd_DoorDelete.CommandType = CommandType.StoredProcedure;

			        // Supply parameters
			        SqlParameter parmDoorDBID = new SqlParameter("@Output_ID", SqlDbType.SmallInt);
			        SqlParamHelper.SetInt(parmDoorDBID, m_Output_ID);
			        cmd_DoorDelete.Parameters.Add(parmDoorDBID);

			        conn.Open();
			        cmd_DoorDelete.ExecuteNonQuery();
		        }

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
            OutputProperties outputProperties = new OutputProperties(this, this.isEditMode);
            this.isEditMode = true;
            return outputProperties;
		}
    }
}

/*
 * Loads one reader group, stored as a DoorGroups row flagged V8Only, and exposes its ID, GUID,
 * name, and Tag and Alert flags. All values are read once in the constructor; the Name, Tag and
 * Alert setters change only the in-memory fields.
 */
using System;
using System.Data.SqlClient;

using VelocityDoorGroups.Utilities;
using VelocityAdapter.Exceptions;

namespace VelocityDoorGroups.Readers
    {
    /// <summary>
    /// A reader group database object.
    /// </summary>
    class ReaderGroup : IReaderGroup
    {
        /// <summary>
        /// The reader group ID.
        /// </summary>
		public int ID
        {
			get { return _Id; }
		}

		public string GUID
        {
			get { return this._GUID; }
		}

        /// <summary>
        /// The reader group name.
        /// </summary>
        public string Name 
        {
            get { return _Name; }
            set { _Name = value; }
        }

        /// <summary>
        /// The reader group's Tag flag.
        /// </summary>
        public bool Tag 
        {
            get { return _Tag; }
            set { _Tag = value; }
        }

        /// <summary>
        /// The reader group's Alert flag.
        /// </summary>
        public bool Alert 
        {
            get { return _Alert; }
            set { _Alert = value; }
        }
        private int _Id;
        private string _Name = "";
        private string _GUID = "";
        private bool _Tag;
        private bool _Alert;
        private VelocityAdapter.IComponent _Security;

        /// <summary>
        /// A reader group database object constructor.
        /// </summary>
        /// <param name="readerGroupId">The reader group ID.</param>
        public ReaderGroup(int readerGroupId, DoorUtil dFunctions)
        {
            // The version check comes before a connection is taken, so a Velocity 3.1 client gets
            // a VelocityException without touching the database.
            if (dFunctions.VelocityClient.Version == VelocityAdapter.VelocityVersion.V31)
            {
                throw new VelocityException("Reader Groups not supported in Velocity 3.1");
            }
            VelocityAdapter.ISQLConnect qcon = null;
            qcon = dFunctions.GetConnection();
            SqlCommand oSqlCommand = qcon.Connection.CreateCommand();

            // Get reader group name
            
            oSqlCommand.CommandText = string.Format("Select * From [DoorGroups] Where [V8Only] = 1 AND [DoorGroupID] = {0}", readerGroupId);
            oSqlCommand.CommandType = System.Data.CommandType.Text;

            SqlDataReader reader = null;
            try
            {
                reader = oSqlCommand.ExecuteReader();
                // Only rows with V8Only = 1 qualify, so a DoorGroupID that exists without that
                // flag is reported as missing.
                if (reader.HasRows)
                {
                    while (reader.Read())
                    {
                        _Name = reader["DoorGroupName"].ToString();
                        _GUID = reader["GUID"].ToString();
                        // Boolean.Parse accepts the 'True' and 'False' text that a bit column
                        // yields through ToString; a NULL gives an empty string and a
                        // FormatException.
                        _Tag = Boolean.Parse(reader["Tag"].ToString());
                        _Alert = Boolean.Parse(reader["Alert"].ToString());
                    }
                    _Id = readerGroupId;
                    // The ID and the component from DoorUtil.ReaderGroupComponent are stored only
                    // when a row was found.
                    _Security = dFunctions.ReaderGroupComponent;
                    return;
                }
                // This is a plain Exception rather than a VelocityException, so callers that catch
                // only VelocityException will not handle a missing group.
                throw new Exception("Reader Group [" + readerGroupId.ToString() + "] does not exist.");
            }
            finally
            {
                if (reader != null)
                    reader.Close();
                dFunctions.ReleaseConnection(qcon);
            }
        }

    }
} 

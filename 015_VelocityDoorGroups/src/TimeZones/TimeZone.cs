/*
 * Loads one time zone record by ID when the object is constructed. It borrows a pooled connection
 * from the DoorUtil passed in, reads the row's Name and Type, and turns the Type integer into a
 * TimeZoneType. The connection goes back to the pool in finally. After that the properties only
 * return what was stored, and no later call touches the database.
 */
using System;
using VelocityAdapter;

namespace VelocityDoorGroups.TimeZones
{
    /// <summary>
    /// Time Zone class definition.
    /// </summary>
    class TimeZone : ITimeZone
    {
        private int _TimeZoneID;
        private string _Name;
        private TimeZoneType _TimeZoneType;

        /// <summary>
        /// The ID is set only when a row exists. If no row matches, TimeZoneID stays 0, Name stays
        /// null and TZType keeps the enum's default value.
        /// </summary>
        public TimeZone(int iTimeZoneID, Utilities.DoorUtil dFunctions)
        {
            int nTZType = -1;
            System.Data.SqlClient.SqlCommand command;
            System.Data.SqlClient.SqlDataReader myReader = null;

            ISQLConnect myConnect = dFunctions.GetConnection();
            try
            {
                command = myConnect.Connection.CreateCommand();
                command.CommandText = "Select * From GenericTimeZones Where [GenericTimeZoneID] = " + iTimeZoneID.ToString();
                command.CommandType = System.Data.CommandType.Text;
                myReader = command.ExecuteReader();

                if (myReader.HasRows)
                {
                    // If several rows come back, each one overwrites the fields, so the last row
                    // read wins.
                    while (myReader.Read())
                    {
                        _Name = myReader[@"Name"].ToString();

                        // Throws when Type is not an integer. The reader is then closed and the
                        // connection released before the exception propagates.
                        nTZType = int.Parse(myReader[@"Type"].ToString());

                        // A Type value other than 0, 1 or 2 leaves _TimeZoneType at whatever it
                        // already held.
                        if (nTZType == 0)
                        {
                            _TimeZoneType = TimeZoneType.STANDARD;
                        }
                        else if (nTZType == 1)
                        {
                            _TimeZoneType = TimeZoneType.MASTER;
                        }
                        else if (nTZType == 2)
                        {
                            _TimeZoneType = TimeZoneType.GRAND_MASTER;
                        }
                    }

                    _TimeZoneID = iTimeZoneID;
                }
            }
            finally
            {
                if (myReader != null)
                {
                    myReader.Close();
                }
                // This runs after the reader is closed, so the connection is never handed back
                // while a reader is still open on it.
                dFunctions.ReleaseConnection(myConnect);
            }
        }

        public int TimeZoneID
        {
            get
            {
                return _TimeZoneID;
            }
        }

        public string Name
        {
            get
            {
                return _Name;
            }
        }

        public TimeZoneType TZType
        {
            get
            {
                return _TimeZoneType;
            }
        }
    }
}

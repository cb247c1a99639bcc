/*
 * Loads one reader row by its ID, joined to the door it belongs to, and exposes the columns
 * through read-only properties. The constructor borrows a connection from DoorUtil, runs a single
 * query, copies the values into private fields and returns the connection, so every property is
 * fixed once construction succeeds.
 */
using System.Data.SqlClient;

using VelocityDoorGroups.Utilities;
using VelocityAdapter.Exceptions;

namespace VelocityDoorGroups.Readers
{
    /// <summary>
    /// A reader groups reader object.
    /// </summary>
    class Reader : IReader
    {
        /// <summary>
        /// A reader groups reader object constructor.
        /// </summary>
        /// <param name="iReaderId">The reader ID</param>
        public Reader(int iReaderId, DoorUtil dFunctions)
        {
            // Loads one reader that belongs to a door. It throws VelocityException when there is
            // no matching row, and the connection is released on every path.
            VelocityAdapter.ISQLConnect qcon = dFunctions.GetConnection();

            SqlCommand oSqlCommand = qcon.Connection.CreateCommand();

            System.Text.StringBuilder consoleString = new System.Text.StringBuilder();
            // Get reader name

            consoleString.AppendLine("SELECT Readers.ReaderID, Readers.Name, Readers.ControllerID, Readers.ReaderIndex,");
            consoleString.AppendLine("Readers.BelongToDoor, Readers.Address,");
            // The computed DoorName depends on two columns. When BelongToDoor is above 1, the door
            // name gets a side suffix chosen by ReaderIndex; otherwise the bare door name is used.
            // For example, on door 'Lobby', BelongToDoor 2 with ReaderIndex 9 gives 'Lobby - Exit'
            // and ReaderIndex 3 gives 'Lobby - Entry', while BelongToDoor 1 gives 'Lobby'.
            consoleString.AppendLine("case ");
            consoleString.AppendLine("    when Readers.BelongToDoor > 1 then");
            consoleString.AppendLine("        case");
            consoleString.AppendLine("            when Readers.ReaderIndex > 8 then");
            consoleString.AppendLine("                Doors.DoorName + ' - Exit'");
            consoleString.AppendLine("            else Doors.DoorName + ' - Entry'");
            consoleString.AppendLine("        end");
            consoleString.AppendLine("    else ");
            consoleString.AppendLine("        Doors.DoorName");
            consoleString.AppendLine("end As DoorName");
            consoleString.AppendLine("From Readers ");
            // The join drops the first character of BelongTo and compares the rest with
            // Doors.DoorID, so 'D17' matches door 17. Because this is a LEFT JOIN, a reader with
            // no matching door still returns a row, and its NULL DoorName reads back as an empty
            // string.
            consoleString.AppendLine("LEFT JOIN Doors ON  SubString(BelongTo, 2, len(BelongTo) - 1) = Doors.DoorID");
            // Readers with BelongToDoor equal to 0 are filtered out, so such an ID gets the same
            // 'does not exist' exception as an unknown one.
            consoleString.AppendFormat("WHERE (Readers.ReaderID = {0} AND BelongToDoor <> 0 ) ORDER BY Readers.ReaderIndex", iReaderId);
            oSqlCommand.CommandText = consoleString.ToString();
            oSqlCommand.CommandType = System.Data.CommandType.Text;

            SqlDataReader reader = null;
            try
            {
                reader = oSqlCommand.ExecuteReader();
                if (reader.HasRows)
                {
                    // If several rows match, each one overwrites the fields, and the last one in
                    // ReaderIndex order wins.
                    while (reader.Read())
                    {
                        _ReaderName = reader["Name"].ToString();
                        // A NULL column reads as an empty string here, which int.Parse rejects
                        // with a FormatException; the finally block still releases the connection.
                        _ReaderIndex = int.Parse(reader["ReaderIndex"].ToString());
                        _ControllerID = int.Parse(reader["ControllerID"].ToString());
                        _BelongToDoor = int.Parse(reader["BelongToDoor"].ToString());
                        _Address = reader["Address"].ToString();
                        _DoorName = reader["DoorName"].ToString();
                    }
                    // _ReaderID is set only after a row was read; on the exception path the object
                    // is never constructed.
                    _ReaderID = iReaderId;
                    return;
                }
                throw new VelocityException("Reader ID [" + iReaderId.ToString() + "] does not exist.");
            }
            finally
            {
                // reader stays null when ExecuteReader itself throws, so this check avoids a
                // NullReferenceException that would skip ReleaseConnection.
                if (reader != null)
                    reader.Close();
                dFunctions.ReleaseConnection(qcon);
            }
        }

        /// <summary>
        /// The reader's ID.
        /// </summary>
        public int ReaderID
        {
            get { return _ReaderID; }
        }
        private int _ReaderID;

        /// <summary>
        /// The reader's name.
        /// </summary>
        public string ReaderName
        {
            get { return _ReaderName; }
        }
        private string _ReaderName;

        /// <summary>
        /// The reader's index.
        /// </summary>
        public int ReaderIndex
        {
            get { return _ReaderIndex; }
        }
        private int _ReaderIndex;
        
        /// <summary>
        /// The reader's controller ID.
        /// </summary>
        public int ControllerID
        {
            get { return _ControllerID; }
        }
        private int _ControllerID;

        /// <summary>
        /// The reader's belong to door flag.
        /// </summary>
        public int BelongToDoor
        {
            get { return _BelongToDoor; }
        }
        private int _BelongToDoor;

        /// <summary>
        /// The reader's address.
        /// </summary>
        public string Address
        {
            get { return _Address; }
        }
        private string _Address;

        public string DoorName
        {
            get { return _DoorName; }
        }
        private string _DoorName;

    }
} 

/*
 * Represents one door in a door group, made up of a reader, a time zone and an index. One
 * constructor makes an unsaved door that knows only its group. The other loads a saved row from
 * DoorGroupDoors by ID, builds the Reader and TimeZone objects from the row's IDs with the same
 * DoorUtil, and marks the door as not new. Callers can change IsNew and DoorGroupDoorID
 * afterwards.
 */
using System;

using VelocityDoorGroups.Utilities;
using VelocityDoorGroups.Readers;
using VelocityDoorGroups.TimeZones;
using VelocityAdapter;
using VelocityAdapter.Exceptions;
using System.Data.SqlClient;

namespace VelocityDoorGroups.Doors
{
    internal class DoorGroupDoor : IDoorGroupDoor
    {
        //Declarations
        private int _DoorGroupDoorID = -1;
        private int _DoorGroupID = -1;
        private bool _IsNew = true;
        private IReader _Reader;
        private ITimeZone _TimeZone;
        /// <summary>
        /// Neither constructor sets the index, so it is 0 until a caller assigns it.
        /// </summary>
        private int _Index;

        //
        //  Constructor to create new Door Group Door
        //
        public DoorGroupDoor(int iDoorGroupId)
        {
            // A new door keeps ID -1 and a null reader and time zone until callers set them.
            _DoorGroupID = iDoorGroupId;
            _IsNew = true;
        }

        //
        //  Constructor to create existing Door Group Door
        //
        public DoorGroupDoor(DoorUtil dFunctions, int iDoorGroupDoorId, int iDoorGroupId)
        {
            //Open connection, database: velocity, for reading
            ISQLConnect isqConn = dFunctions.GetConnection();

            SqlDataReader sqlDReader = null;
            try
            {
                //Open command
                SqlCommand sqlCmd = isqConn.Connection.CreateCommand();
                sqlCmd.CommandText = "Select * From [DoorGroupDoors] Where [DoorGroupDoorsID] = " + iDoorGroupDoorId.ToString();

                sqlDReader = sqlCmd.ExecuteReader();

                if (sqlDReader.HasRows)
                {
                    // The group ID, reader and time zone all come from the row; if there are
                    // several rows, the last one wins.
                    while (sqlDReader.Read())
                    {
                        //Set properties to values
                        _DoorGroupID = int.Parse(sqlDReader["DoorGroupID"].ToString());
                        // Reader and TimeZone are constructed while this method still holds its
                        // connection and its open data reader.
                        _Reader = new Reader(int.Parse(sqlDReader["ReaderID"].ToString()), dFunctions);
                        this.TimeZone = new VelocityDoorGroups.TimeZones.TimeZone(int.Parse(sqlDReader["GenericTimeZoneID"].ToString()), dFunctions);
                    }

                    _DoorGroupDoorID = iDoorGroupDoorId;
                    // Only reached when the row exists, so a door loaded from the database always
                    // reports its loaded ID and IsNew as false.
                    _IsNew = false;
                }
                else
                {
                    throw new VelocityException("Door Group Door ID [" + iDoorGroupDoorId.ToString() + "] does not exist.");
                }
            }
            finally
            {
                // The reader and the connection are released on every path.
                if (sqlDReader != null)
                    sqlDReader.Close();
                dFunctions.ReleaseConnection(isqConn);
            }
        }


        //
        //  Properties
        //
        public int DoorGroupDoorID
        {
            get { return _DoorGroupDoorID; }
            set { _DoorGroupDoorID = value; }
        }

        public int DoorGroupID
        {
            get { return _DoorGroupID; }
        }

        public IReader Reader
        {
            get { return _Reader; }
            set { _Reader = value; }
        }

        public ITimeZone TimeZone
        {
            get { return _TimeZone; }
            set { _TimeZone = value; }
        }

        public int Index
        {
            get { return _Index; }
            set { _Index = value; }
        }

        public bool IsNew
        {
            get { return _IsNew; }
            set { _IsNew = value; }
        }

    }
}

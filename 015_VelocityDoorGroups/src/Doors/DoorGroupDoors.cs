/*
 * Enumerates the doors of one door group in one of two modes, chosen by _ListPopulated. In
 * database mode it reads the group's DoorGroupDoorsID values in ascending order at construction,
 * then loads a full DoorGroupDoor with its reader and time zone each time Current is read. In list
 * mode it walks DoorGroupDoor objects supplied by the caller, with no database access. Reset,
 * MoveNext and Current all branch on the same flag, and the mode never changes after construction.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;

using VelocityDoorGroups.Utilities;

using VelocityAdapter;
using VelocityAdapter.Exceptions;

namespace VelocityDoorGroups.Doors
{
    /// <summary>
    /// The collection is also its own enumerator, so GetEnumerator resets it and returns this.
    /// </summary>
    internal class DoorGroupDoors : System.Collections.IEnumerable, System.Collections.Generic.IEnumerator<IDoorGroupDoor>
    {
        //Declarations
        private List<int> _DoorGroupDoorIDs;
        /// <summary>
        /// Used only in database mode; it is null in list mode.
        /// </summary>
        private IEnumerator<int> _DoorGroupDoorEnumerator;
        /// <summary>
        /// Used only in list mode. A List enumerator throws on MoveNext if the list is changed
        /// after the enumerator was taken.
        /// </summary>
        private IEnumerator<DoorGroupDoor> _Doors;
        private int _DoorGroupID;
        private DoorUtil _DoorFunctions;
        private bool _ListPopulated = false;

        //Constructors
        public DoorGroupDoors(DoorUtil dFunctions, int iDoorGroupId)
        {
            _DoorFunctions = dFunctions;
            _DoorGroupDoorIDs = new List<int>();
            ISQLConnect isqConn = null;

            try
            {
                isqConn = _DoorFunctions.GetConnection();
                SqlCommand sqlCmd = isqConn.Connection.CreateCommand();
                // The group ID is an int, so only digits and a possible minus sign enter the query
                // text.
                sqlCmd.CommandText = "Select [DoorGroupDoorsID] From [DoorGroupDoors] Where DoorGroupID = " + iDoorGroupId.ToString() + " Order By [DoorGroupDoorsID] Asc";

                SqlDataReader sqlDReader = sqlCmd.ExecuteReader();
                while (sqlDReader.Read())
                {
                    this._DoorGroupDoorIDs.Add(int.Parse(sqlDReader["DoorGroupDoorsID"].ToString()));
                }
                sqlDReader.Close();

            }
            catch (SqlException SQLEx)
            {
                UtilityFunctions.LogError("A SqlException has occurred in DoorGroupDoors.DoorGroupDoors: {0}", SQLEx.Message);

                // Severity 20 and above is treated as a lost connection; anything lower is treated
                // as a failed initialization.
                if (SQLEx.Class >= 20)
                    throw new VelocityException("Connection to Velocity database lost.");

                throw new VelocityException("Failed to initialize door group door collection.");
            }
            catch (Exception Ex)
            {
                throw Ex;
            }
            finally
            {
                _DoorFunctions.ReleaseConnection(isqConn);
            }

            //Instantiate enumerator for door group door object IDs
            _DoorGroupDoorEnumerator = this._DoorGroupDoorIDs.GetEnumerator();

            //Save door group from which to search for doors
            _DoorGroupID = iDoorGroupId;
        }

        /// <summary>
        /// _DoorFunctions and the ID list stay null here. Every member checks _ListPopulated first,
        /// so this mode never reaches them.
        /// </summary>
        public DoorGroupDoors(int iDoorGroupId, List<DoorGroupDoor> doors)
        {
            this._DoorGroupID = iDoorGroupId;
            this._Doors = doors.GetEnumerator();
            this._ListPopulated = true;
        }

        //GetEnumerator for each collection's interface
        void IDisposable.Dispose()
        {
            //Does not do anything
        }

        public System.Collections.IEnumerator GetEnumerator()
        {
            Reset();
            return this;  // Returns itself since enumerator is an interface
        }

        public void Reset()
        {
            if (!this._ListPopulated)
                this._DoorGroupDoorEnumerator.Reset();
            else
                this._Doors.Reset();
        }

        public bool MoveNext()
        {
            return _ListPopulated ? this._Doors.MoveNext() : this._DoorGroupDoorEnumerator.MoveNext();
        }

        object System.Collections.IEnumerator.Current
        {
            get { return this.Current; }
        }

        public IDoorGroupDoor Current
        {
            // List mode returns the same stored objects on every pass, while database mode builds
            // a new object on each read.
            get { return this._ListPopulated ? this._Doors.Current : new DoorGroupDoor(this._DoorFunctions, this._DoorGroupDoorEnumerator.Current, this._DoorGroupID); }
        }

    }
}

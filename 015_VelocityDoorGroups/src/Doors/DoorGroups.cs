/*
 * Enumerates door groups from one of three sources: every door group the current operator may see,
 * the door groups linked to one master door group, or a caller-supplied list of DoorGroup objects.
 * The two database constructors collect only IDs, sorted ascending, and a full DoorGroup is loaded
 * from its ID each time Current is read. The list constructor sets _ListPopulated, and Reset,
 * MoveNext and Current all branch on that flag. Any SqlException is logged and turned into a
 * VelocityException, and the connection is handed back in finally.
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
    /// Self-enumerating like DoorGroupDoors: GetEnumerator resets it and returns this.
    /// </summary>
    internal class DoorGroups : System.Collections.IEnumerable, System.Collections.Generic.IEnumerator<IDoorGroup>
    {
        //Declarations
        private List<int> _DoorGroupIDs;
        private IEnumerator<int> _DoorGroupEnumerator;
        /// <summary>
        /// Set only in list mode, where the ID list, its enumerator and _DoorFunctions stay null.
        /// </summary>
        private IEnumerator<DoorGroup> _DoorGroups;
        private DoorUtil _DoorFunctions;
        private bool _ListPopulated = false;

        //Constructors
        /// <summary>
        /// Default constructor: Builds door group collection library containing all door group objects in Velocity database
        /// </summary>
        /// <param name="dFunctions">Initialized Door Utility Object</param>
        public DoorGroups(DoorUtil dFunctions)
        {
            _DoorFunctions = dFunctions;
            _DoorGroupIDs = new List<int>();
            ISQLConnect isqConn = null;

            try
            {
                isqConn = _DoorFunctions.GetConnection();
                SqlCommand sqlCmd = isqConn.Connection.CreateCommand();
                System.Text.StringBuilder commandBuilder = new System.Text.StringBuilder();
                commandBuilder.AppendLine("SELECT [DoorGroupID] FROM [DoorGroups]");
                // The WHERE clause below tests Boundaries columns. So a door group with no
                // matching Boundaries row has NULL there and is left out, and a door group with
                // several qualifying rows is returned once per row.
                commandBuilder.AppendLine("LEFT JOIN [Boundaries] on [Boundaries].[ObjectID] = [DoorGroups].[DoorGroupID]");
                // Keeps only boundary groups that OperatorsToGroups links to the VelocityClient's
                // OperatorID, which is formatted straight into the text.
                commandBuilder.AppendFormat("WHERE [GroupID] in (Select GroupID From OperatorsToGroups Where OperatorID = {0})", _DoorFunctions.VelocityClient.OperatorID).AppendLine();
                // The object type is written as the number returned by D_DoorGroup.GetHashCode(),
                // together with fixed ObjectClass and Allowed values.
                commandBuilder.AppendFormat("AND [ObjectType] = {0} AND ObjectClass = 1 AND Allowed = 1", VelocityAdapter.ObjectTypes.D_DoorGroup.GetHashCode()).AppendLine();
                // The V8Only = 0 condition is added only for client versions v721 and v722; for
                // any other version that column is not tested.
                if (_DoorFunctions.VelocityClient.Version == VelocityVersion.v721 ||
                    _DoorFunctions.VelocityClient.Version == VelocityVersion.v722)
                {
                    commandBuilder.AppendLine("AND [V8Only] = 0");
                }
                // This ordering fixes the order in which the enumeration yields door groups.
                commandBuilder.AppendLine("Order By [DoorGroupID] ASC");
                sqlCmd.CommandText = commandBuilder.ToString();

                SqlDataReader sqlDReader = sqlCmd.ExecuteReader();

                while (sqlDReader.Read())
                {
                    // A value that does not parse raises a FormatException, which the general
                    // catch rewraps as a VelocityException.
                    this._DoorGroupIDs.Add(int.Parse(sqlDReader["DoorGroupID"].ToString()));
                }
                sqlDReader.Close();
            }
            catch (SqlException SQLEx)
            {
                UtilityFunctions.LogError("A SqlException has occurred in DoorGroups.DoorGroups: {0}", SQLEx.Message);
                
                // Severity 20 and above, SQL Server's fatal range, is reported as a lost
                // connection.
                if (SQLEx.Class >= 20)
                    throw new VelocityException("Connection to Velocity database lost.");
                
                throw new VelocityException("Failed to initialize door group collection.");
            }
            catch (Exception Ex)
            {
                throw new VelocityException(Ex.Message);
            }
            finally
            {
                _DoorFunctions.ReleaseConnection(isqConn);
            }

            //Instantiate enumerator for door group IDs
            this._DoorGroupEnumerator = this._DoorGroupIDs.GetEnumerator();
        }

        /// <summary>
        /// Master door group constructor: Builds door group collection library containing all door group objects 
        /// presently assigned to master door group
        /// </summary>
        /// <param name="dFunctions">Initialized Door Utility Object</param>
        /// <param name="iMasterDoorGroupId">Master Door Group ID</param>
        public DoorGroups(DoorUtil dFunctions, int iMasterDoorGroupId)
        {
            _DoorFunctions = dFunctions;
            _DoorGroupIDs = new List<int>();
            ISQLConnect isqConn = null;

            try
            {
                isqConn = _DoorFunctions.GetConnection();
                SqlCommand sqlCmd = isqConn.Connection.CreateCommand();
                // Unlike the default constructor, this query applies no operator or boundary
                // filter and returns every door group linked to the master ID.
                sqlCmd.CommandText = "Select [DoorGroupID] From [MasterDoorGroupsToDoorGroups] Where [MasterDoorGroupID] = " + iMasterDoorGroupId.ToString() + " Order By [DoorGroupID] Asc";
                SqlDataReader sqlDReader = sqlCmd.ExecuteReader();

                while (sqlDReader.Read())
                {
                    this._DoorGroupIDs.Add(int.Parse(sqlDReader["DoorGroupID"].ToString()));
                }
                sqlDReader.Close();
            }
            catch (SqlException SQLEx)
            {
                UtilityFunctions.LogError("A SqlException has occurred in DoorGroups.DoorGroups: {0}", SQLEx.Message);

                if (SQLEx.Class >= 20)
                    throw new VelocityException("Connection to Velocity database lost.");

                throw new VelocityException("Failed to initialize door group collection.");
            }
            catch (Exception Ex)
            {
                throw new VelocityException(Ex.Message);
            }
            finally
            {
                _DoorFunctions.ReleaseConnection(isqConn);
            }

            this._DoorGroupEnumerator = this._DoorGroupIDs.GetEnumerator();
        }

        /// <summary>
        /// No DoorUtil is kept, so in this mode Current only returns the supplied objects and never
        /// queries.
        /// </summary>
        public DoorGroups(List<DoorGroup> doorGroups)
        {
            this._DoorGroups = doorGroups.GetEnumerator();
            this._ListPopulated = true;
        }

        //GetEnumerator for each collection's interface

        void IDisposable.Dispose()
        {

        }
        public System.Collections.IEnumerator GetEnumerator()
        {
            // Rewinding here lets a second foreach start from the first door group, but it also
            // moves any loop still running on the same instance.
            Reset();
            return this;  // Returns itself since enumerator is an interface
        }

        public void Reset()
        {
            if (!this._ListPopulated)
                this._DoorGroupEnumerator.Reset();
            else
                this._DoorGroups.Reset();
        }

        public bool MoveNext()
        {
            return this._ListPopulated ? this._DoorGroups.MoveNext() : this._DoorGroupEnumerator.MoveNext();
        }

        object System.Collections.IEnumerator.Current
        {
            get { return this.Current; }
        }

        public IDoorGroup Current
        {
            // In database mode each read constructs and loads a new DoorGroup, so two reads at one
            // position give two separate objects.
            get { return this._ListPopulated ? this._DoorGroups.Current : new DoorGroup(this._DoorFunctions, this._DoorGroupEnumerator.Current); }
        }

    }
}

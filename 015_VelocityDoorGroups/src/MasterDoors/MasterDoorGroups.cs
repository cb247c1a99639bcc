namespace VelocityDoorGroups.MasterDoors
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Data.SqlClient;
    using System.Text;
    using VelocityAdapter;
    using VelocityAdapter.Exceptions;
    using VelocityDoorGroups.Utilities;

    /// <summary>
    /// The MasterDoorGroups stores master door IDs in an array and provides an enumerator to access each
    /// master door at a time via a MasterDoorGroup object.
    /// </summary>
    internal class MasterDoorGroups : IEnumerable, IEnumerator<IMasterDoorGroup>
    {
        private List<int> _MasterDoorGroupIDs; // Array of master door IDs from the database
        private IEnumerator<int> _MasterDoorGroupEnumerator;
        private DoorUtil _DoorFunctions;

        /// <summary>
        /// Class constructor initializes the list of Master Door IDs and the database connection. 
        /// </summary>
        public MasterDoorGroups(DoorUtil dFunctions)
        {
            _DoorFunctions = dFunctions;
            _MasterDoorGroupIDs = new List<int>();

            ISQLConnect connVelocity = null;

            try
            {
                // Establish a connection with Velocity server
                connVelocity = _DoorFunctions.GetConnection();

                // Get current list of master door group IDs from the Velocity database
                SqlCommand cmd = connVelocity.Connection.CreateCommand();

                StringBuilder cmdText = new StringBuilder();
                cmdText.AppendLine("SELECT [ObjectID] FROM [Boundaries]");
                cmdText.AppendLine("WHERE [GroupID] in (Select GroupID From OperatorsToGroups Where OperatorID = @OperatorID)");
                // Only allowed entries are read, in ascending ID order, so enumeration follows
                // that order. If nothing matches, the list stays empty and MoveNext returns false
                // at once.
                cmdText.Append("AND [ObjectType] = @ObjectType AND ObjectClass = 2 AND Allowed = 1 Order By [ObjectID] ASC");

                cmd.CommandText = cmdText.ToString();
                cmd.Parameters.AddWithValue("@OperatorID", _DoorFunctions.VelocityClient.OperatorID);
                // GetHashCode on an enum returns its underlying integer value, which is what the
                // ObjectType column holds.
                cmd.Parameters.AddWithValue("@ObjectType", ObjectTypes.MasterDoorGroup.GetHashCode());

                SqlDataReader reader = cmd.ExecuteReader();
                while (reader.Read())
                {
                    // A value that fails to parse is handled by the general catch below.
                    _MasterDoorGroupIDs.Add(int.Parse(reader["ObjectID"].ToString()));
                }
                reader.Close();
            }
            catch (SqlException e)
            {
                UtilityFunctions.LogError("A SqlException has occurred in MasterDoorGroups.MasterDoorGroups: {0}", new object[] { e.Message });
                // A SqlException with severity 20 or above is fatal and usually ends the
                // connection, so it is reported as a lost connection rather than a setup failure.
                if (e.Class >= 20)
                {
                    throw new VelocityException("Connection to Velocity database lost.");
                }
                else 
                {
                    throw new VelocityException("Failed to initialize master door group collection.");
                }
            }
            catch (Exception e) 
            {
                // Only the message is carried over, not the original exception type.
                throw new Exception(e.Message);
            }
            finally 
            {
                // Runs on success and failure alike, and receives null if GetConnection itself
                // threw.
                _DoorFunctions.ReleaseConnection(connVelocity);
            }
            
            // The cast boxes the struct enumerator of List<int> once, so every MoveNext, Reset and
            // Current call acts on the same copy and the cursor persists between calls.
            _MasterDoorGroupEnumerator = (IEnumerator<int>)_MasterDoorGroupIDs.GetEnumerator();
        }

        /// <summary>
        /// Does nothing; the connection is released when the collection is built.
        /// </summary>
        void IDisposable.Dispose() { }

        /// <summary>
        /// Returns the enumerator which is this.
        /// </summary>
        /// <returns></returns>
        public IEnumerator GetEnumerator()
        {
            // The collection is its own enumerator, so all callers share one cursor. The cursor
            // is reset here so that each foreach starts from the first entry.
            Reset();
            return this;
        }

        /// <summary>
        /// Resets the underlying MasterDoorGroupIDs enumerator.
        /// </summary>
        public void Reset()
        {
            _MasterDoorGroupEnumerator.Reset();
        }

        /// <summary>
        /// Moves the cursor of the underlying MasterDoorGroupIDs enumerator
        /// to the next available entry.
        /// </summary>
        /// <returns></returns>
        public bool MoveNext()
        {
            return _MasterDoorGroupEnumerator.MoveNext();
        }

        object IEnumerator.Current
        {
            get
            {
                return this.Current;
            }
        }

        /// <summary>
        /// Returns a MasterDoorGroup object for the master door group
        /// held by the current cursor of the underlying MasterDoorGroupIDs enumerator.
        /// </summary>
        public IMasterDoorGroup Current
        {
            get
            {
                // Builds a new MasterDoorGroup on every read, so repeated reads of Current return
                // distinct objects for the same ID.
                return new MasterDoorGroup(_MasterDoorGroupEnumerator.Current, _DoorFunctions);
            }
        }
    }
}

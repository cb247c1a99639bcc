/*
 * Reads every controller ID once, at construction, in ascending order. It then hands out a freshly
 * loaded DGController for each ID as the enumeration advances. Because the object is its own
 * enumerator, all foreach loops over one instance share a single position.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;

using VelocityDoorGroups.Utilities;

using VelocityAdapter;
using VelocityAdapter.Exceptions;

namespace VelocityDoorGroups.ControllerPanels
{
    /// <summary>
    /// All controllers, enumerated by ID. GetEnumerator resets the position and returns this.
    /// </summary>
    internal class DGControllers : System.Collections.IEnumerable, System.Collections.Generic.IEnumerator<IDGController>
    {
        //Declarations
        private List<int> _ControllerIDs;
        /// <summary>
        /// Held as IEnumerator&lt;int&gt;, which boxes the list's struct enumerator once. MoveNext
        /// and Reset then act on that one boxed copy, so the position persists between calls.
        /// </summary>
        private IEnumerator<int> _ControllerEnumerator;
        private DoorUtil _DoorFunctions;

        /// <summary>
        /// No constructor parameters: returns all controllers regardless
        /// relation to door groups
        /// </summary>
        /// <param name="dFunctions">Initialized Door Utility Object</param>
        public DGControllers(DoorUtil dFunctions)
        {
            _DoorFunctions = dFunctions;
            _ControllerIDs = new List<int>();
            // Declared null outside the try so the finally block can release it on every path; if
            // GetConnection itself threw, null is what gets passed.
            ISQLConnect isqConn = null;

            try
            {
                isqConn = dFunctions.GetConnection();
                SqlCommand sqlCmd = isqConn.Connection.CreateCommand();
                sqlCmd.CommandText = "Select [Controller_ID] From Controllers Order By [Controller_ID] Asc";

                SqlDataReader sqlDReader = sqlCmd.ExecuteReader();

                while (sqlDReader.Read())
                {
                    _ControllerIDs.Add(int.Parse(sqlDReader["Controller_ID"].ToString()));
                }
                sqlDReader.Close();
            }
            catch (SqlException SQLEx)
            {
                UtilityFunctions.LogError("An SqlException has occurred in DGControllers.DGControllers: {0}", SQLEx.Message);

                // Severity 20 and above is SQL Server's fatal range and is reported as a lost
                // connection; lower severities become a generic failure.
                if (SQLEx.Class >= 20)
                    throw new VelocityException("Connection to Velocity database lost.");

                throw new VelocityException("Failed to retrieve door group controllers.");
            }
            catch (Exception Ex)
            {
                // Other failures, such as int.Parse rejecting an ID, are rewrapped with only their
                // message.
                throw new VelocityException(Ex.Message);
            }
            finally
            {
                dFunctions.ReleaseConnection(isqConn);
            }

            this._ControllerEnumerator = this._ControllerIDs.GetEnumerator();
        }

        //GetEnumerator for each collection's interface

        void IDisposable.Dispose()
        {

        }
        public System.Collections.IEnumerator GetEnumerator()
        {
            Reset();
            return this;
        }

        public void Reset()
        {
            this._ControllerEnumerator.Reset();
        }

        public bool MoveNext()
        {
            return this._ControllerEnumerator.MoveNext();
        }

        object System.Collections.IEnumerator.Current
        {
            get { return this.Current; }
        }

        public IDGController Current
        {
            // Each read of Current runs a new query through the DGController constructor, so two
            // reads at one position build two separate objects.
            get { return new DGController(this._DoorFunctions, this._ControllerEnumerator.Current); }
        }
    }
}

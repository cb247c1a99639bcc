/*
 * Loads every time zone ID through one stored procedure call and then acts as its own enumerator
 * over those IDs. Details are fetched lazily: each read of Current builds a new TimeZone, which
 * runs its own query. A SQL error is logged and turned into a VelocityException. Errors of
 * severity 20 or higher, which SQL Server treats as fatal to the connection, get a "connection
 * lost" message. GetEnumerator resets the shared position and returns this object, so every
 * foreach over one instance moves the same cursor.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using VelocityAdapter.Exceptions;
using VelocityAdapter;

namespace VelocityDoorGroups.TimeZones
{
    /// <summary>
    /// Time Zone Collection class definition.
    /// </summary>
    class TimeZoneCollection : IEnumerable, IEnumerator<ITimeZone>, IDisposable
    {
        /// <summary>
        /// Internal list of time zone IDs.
        /// </summary>
        private List<int> _TimeZoneIDs;
        /// <summary>
        /// This is the cursor behind Reset, MoveNext and Current. It is created only after
        /// _TimeZoneIDs is fully filled, because changing a List while an enumerator is open
        /// invalidates that enumerator.
        /// </summary>
        private IEnumerator<int> _TimeZoneEnumerator;
        /// <summary>
        /// This is kept so that each TimeZone built in Current can borrow its own pooled
        /// connection.
        /// </summary>
        private Utilities.DoorUtil _DoorFunctions;

        public TimeZoneCollection(Utilities.DoorUtil dFunctions)
        {
            _DoorFunctions = dFunctions;
            _TimeZoneIDs = new List<int>();

            ISQLConnect myConnect = null;

            try
            {
                myConnect = dFunctions.GetConnection();

                System.Data.SqlClient.SqlCommand command = myConnect.Connection.CreateCommand();
                command.CommandText = "sp_FetchAllGenericTimeZoneNames";
                command.CommandType = System.Data.CommandType.StoredProcedure;
                System.Data.SqlClient.SqlDataReader myReader = command.ExecuteReader();

                while (myReader.Read())
                {
                    // A row whose GenericTimeZoneID is not an integer makes int.Parse throw. The
                    // general catch then rethrows it as a VelocityException.
                    _TimeZoneIDs.Add(int.Parse(myReader[@"GenericTimeZoneID"].ToString()));
                }

                myReader.Close();
            }
            catch (System.Data.SqlClient.SqlException sqlx)
            {
                UtilityFunctions.LogError("An SqlException has occurred in TimeZoneCollection.TimeZoneCollection: {0}", sqlx.Message);

                if (sqlx.Class >= 20)
                {
                    throw new VelocityException("Connection to Velocity database lost.");
                }
                else
                {
                    throw new VelocityException("Failed to retrieve time zone collection.");
                }
            }
            catch (Exception ex)
            {
                throw new VelocityException("Failed to retrieve time zone collection: " + ex.Message);
            }
            finally
            {
                // If GetConnection threw, myConnect is still null here; ReleaseConnection ignores
                // null.
                _DoorFunctions.ReleaseConnection(myConnect);
            }

            _TimeZoneEnumerator = _TimeZoneIDs.GetEnumerator();
        }

        void IDisposable.Dispose()
        {
        }

        public int GetTimeZoneCount()
        {
            return _TimeZoneIDs.Count;
        }

        #region ComponentsEnumerator Members

        /// <summary>
        /// GetEnumerator method
        /// </summary>
        /// <returns>IEnumerator object</returns>
        public IEnumerator GetEnumerator()
        {
            // Rewinding before returning this means a new foreach always starts at the first ID,
            // even if an earlier loop stopped partway.
            Reset();
            return this;
        }

        public void Reset()
        {
            _TimeZoneEnumerator.Reset();
        }

        public bool MoveNext()
        {
            return _TimeZoneEnumerator.MoveNext();
        }

        object IEnumerator.Current
        {
            get
            {
                return Current;
            }
        }

        #endregion

        #region ITimeZoneEnumerator Members

        /// <summary>
        /// Nothing is cached. Reading Current twice for the same position builds two TimeZone
        /// objects and runs two queries. Calling it before MoveNext or after the end depends on the
        /// List enumerator's Current.
        /// </summary>
        public ITimeZone Current
        {
            get
            {
                object o = new TimeZone(_TimeZoneEnumerator.Current, _DoorFunctions);

                return (ITimeZone)o;
            }
        }

        #endregion
    }
}

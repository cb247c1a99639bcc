using System;
using System.Data.SqlClient;
using System.Collections;
using System.Collections.Generic;

using VelocityDoorGroups.Utilities;
using VelocityAdapter.Exceptions;

namespace VelocityDoorGroups.Readers
{
    /// <summary>
    /// A collection of reader group readers.
    /// </summary>
    class ReaderCollection : IEnumerable, IEnumerator<IReader>
    {
        /// <summary>
        /// A reader group reader collection constructor.
        /// </summary>
        /// <param name="iControllerId">The controller ID.</param>
        /// <param name="dFunctions">The door utility functions.</param>
        /// 
        public ReaderCollection(int iControllerId, DoorUtil dFunctions)
        {
            _DoorFunctions = dFunctions;
            
            // Create an array to hold the reader IDs
            _ReaderIDs = new List<int>();
            // Now retrieve the reader IDs
            VelocityAdapter.ISQLConnect qcon = null;
            try
            {

                qcon = this._DoorFunctions.GetConnection();

                /// Create a new command
                SqlCommand oSqlCommand = qcon.Connection.CreateCommand();

                System.Text.StringBuilder consoleString = new System.Text.StringBuilder();
                consoleString.AppendLine("SELECT Readers.ReaderID From Readers");
                consoleString.AppendLine("LEFT JOIN Doors ON  SubString(BelongTo, 2, len(BelongTo) - 1) = Doors.DoorID");
                consoleString.AppendFormat("WHERE (Readers.ControllerID = {0} AND BelongToDoor <> 0 ) ORDER BY Readers.ReaderIndex", iControllerId);

                oSqlCommand.CommandText = consoleString.ToString();

                oSqlCommand.CommandType = System.Data.CommandType.Text;

                SqlDataReader rd = oSqlCommand.ExecuteReader();

                while (rd.Read())
                {
                    _ReaderIDs.Add(int.Parse(rd["ReaderID"].ToString()));
                }
                rd.Close();
                
            }
            catch (SqlException e)
            {
                UtilityFunctions.LogError("An SqlException has occurred in ReaderCollection.ReaderCollection: {0}", e.Message);        
                // Severity 20 and above means a fatal error that usually drops the connection, so
                // it is reported separately.
                if (e.Class >= 20)
                {
                    throw new VelocityException("Connection to Velocity database lost.");                    
                }
                else
                {
                    throw new VelocityException("Failed to retrieve reader collection.");
                }
            }
            catch(Exception e)
            {
                throw new VelocityException("Failed to retrieve Reader collection: " + e.Message); 
            }
            finally
            {
                this._DoorFunctions.ReleaseConnection(qcon);
            }

            // Create an enumerator for the reader collection
            _ReaderEnumerator = _ReaderIDs.GetEnumerator();
        }


        void IDisposable.Dispose()
        {
            
        }

        /// <summary>
        /// Gets the reader collection IEnumerator object.
        /// </summary>
        /// <returns>The IEnumerator object</returns>
        public IEnumerator GetEnumerator()
        {
            // Returning itself means all enumerations share one cursor, so it is reset first.
            Reset();
            return ( this);
        }

        /// <summary>
        /// Gets the number of readers in the collection
        /// </summary>
        /// <returns></returns>
        public int GetReaderCount()
        {   
            return (_ReaderIDs.Count);
        }
        /// <summary>
        /// Resets the Enumerator
        /// </summary>
        public void Reset()
        {
            _ReaderEnumerator.Reset();
        }
        /// <summary>
        /// Moves to the next reader ID in the collection.
        /// </summary>
        /// <returns>False if the enumerator is invalid.</returns>
        public bool MoveNext()
        {
            return _ReaderEnumerator.MoveNext();
        }

        object IEnumerator.Current
        {
            get { return Current; }
        }

        /// <summary>
        /// Gets the current reader in the collection
        /// </summary>
        public IReader Current
        {
            // Throws VelocityException if the reader was deleted after the IDs were loaded.
            get { return new Reader(_ReaderEnumerator.Current, _DoorFunctions); }
        }
        /// <summary>
        /// The collection of reader IDs.
        /// </summary>
        private List<int> _ReaderIDs;

        /// <summary>
        /// The enumerarator for the collection of reader IDs
        /// </summary>
        private IEnumerator<int> _ReaderEnumerator;

        private DoorUtil _DoorFunctions;

    }
} 

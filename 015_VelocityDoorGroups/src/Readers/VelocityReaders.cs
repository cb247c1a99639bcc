namespace VelocityDoorGroups.Readers
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Data.SqlClient;
    using VelocityAdapter;
    using VelocityAdapter.Exceptions;
    using VelocityDoorGroups.Utilities;

    /// <summary>
    /// Class VelocityReaders.
    /// Implements the <see cref="System.Collections.IEnumerable" />
    /// Implements the <see cref="System.Collections.Generic.IEnumerator{VelocityDoorGroups.Readers.IReader}" />
    /// Implements the <see cref="System.IDisposable" />
    /// Implements the <see cref="System.Collections.IEnumerator" />
    /// </summary>
    /// <seealso cref="System.Collections.IEnumerable" />
    /// <seealso cref="System.Collections.Generic.IEnumerator{IReader}" />
    /// <seealso cref="System.IDisposable" />
    /// <seealso cref="System.Collections.IEnumerator" />
    internal class VelocityReaders : IEnumerable, IEnumerator<IReader>, IDisposable, IEnumerator
    {
        #region Fields

        private List<int> _ReaderIDs;

        private IEnumerator<int> _ReaderEnumerator;

        private DoorUtil _DoorFunctions;

        #endregion Fields

        #region Public Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="VelocityReaders"/> class.
        /// </summary>
        /// <param name="dFunctions">The d functions.</param>
        /// <exception cref="VelocityException">Failed to retrieve readers.</exception>
        public VelocityReaders(DoorUtil dFunctions)
        {
            // IDs are loaded eagerly here, so GetReaderCount is known before enumeration and the
            // connection is never held while callers iterate.
            _DoorFunctions = dFunctions;
            _ReaderIDs = new List<int>();

            ISQLConnect Connection = null;

            try
            {
                Connection = _DoorFunctions.GetConnection();
                SqlCommand Sql = Connection.Connection.CreateCommand();

                // Only readers attached to a door are listed. No order is requested, so the
                // sequence follows whatever order the server returns.
                Sql.CommandText = "Select [ReaderID] From Readers Where BelongToDoor <> 0";
                Sql.CommandType = System.Data.CommandType.Text;

                SqlDataReader Reader = Sql.ExecuteReader();
                while (Reader.Read())
                {
                    // A value that is not an integer makes int.Parse throw and is reported through
                    // the general catch.
                    _ReaderIDs.Add(int.Parse(Reader["ReaderID"].ToString()));
                }

                Reader.Close();
            }
            catch (SqlException e)
            {
                UtilityFunctions.LogError("A SqlException has occurred in VelocityReaders.VelocityReaders: {0}", e.Message);

                // Severity 20 and above is a fatal SQL error that usually drops the connection,
                // hence the separate lost-connection message.
                if (e.Class >= 20)
                {
                    throw new VelocityException("Connection to Velocity database lost.");
                }
                else
                {
                    throw new VelocityException("Failed to retrieve readers.");
                }
            }
            catch(Exception e)
            {
                throw new VelocityException("Failed to retrieve readers: " + e.Message);
            }
            finally
            {
                // This runs on every path, including when GetConnection threw and Connection is
                // still null.
                _DoorFunctions.ReleaseConnection(Connection);
            }

            _ReaderEnumerator = _ReaderIDs.GetEnumerator();
        }

        #endregion Public Constructors

        #region Public Methods

        /// <summary>
        /// Disposes this instance.
        /// </summary>
        void IDisposable.Dispose() { }

        /// <summary>
        /// Returns an enumerator that iterates through a collection.
        /// </summary>
        /// <returns>An <see cref="T:System.Collections.IEnumerator" /> object that can be used to iterate through the collection.</returns>
        public IEnumerator GetEnumerator()
        {
            // The instance enumerates itself, so nested loops share one position; each loop
            // starts again from the first entry.
            Reset();
            return this;
        }

        /// <summary>
        /// Returns a count of the number of readers to be enumerated.
        /// </summary>
        /// <returns>System.Int32.</returns>
        public int GetReaderCount()
        {
            // This counts every loaded ID and does not change as enumeration advances.
            return _ReaderIDs.Count;
        }

        /// <summary>
        /// Sets the enumerator to its initial position, which is before the first element in the collection.
        /// </summary>
        public void Reset()
        {
            _ReaderEnumerator.Reset();
        }

        /// <summary>
        /// Advances the enumerator to the next element of the collection.
        /// </summary>
        /// <returns>
        /// true if the enumerator was successfully advanced to the next element; false if the enumerator has passed the end of the collection
        /// </returns>
        public bool MoveNext()
        {
            return _ReaderEnumerator.MoveNext();
        }

        #endregion Public Methods

        #region Public Properties

        /// <summary>
        /// Gets the current element in the collection.
        /// </summary>
        /// <value>The current element in the collection.</value>
        object IEnumerator.Current
        {
            get
            {
                return Current;
            }
        }

        /// <summary>
        /// Gets the element in the collection at the current position of the enumerator.
        /// </summary>
        /// <value>The element in the collection at the current position of the enumerator.</value>
        public IReader Current
        {
            get
            {
                // A new Reader is built on every read of Current, so each read yields a distinct
                // object.
                return new Reader(_ReaderEnumerator.Current, _DoorFunctions);
            }
        }

        #endregion Public Properties
    }
}

namespace VelocityDoorGroups.Readers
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
    /// Class ReaderGroups.
    /// Implements the <see cref="System.Collections.IEnumerable" />
    /// Implements the <see cref="System.Collections.Generic.IEnumerator{VelocityDoorGroups.Readers.IReaderGroup}" />
    /// Implements the <see cref="System.IDisposable" />
    /// Implements the <see cref="System.Collections.IEnumerator" />
    /// </summary>
    /// <seealso cref="System.Collections.IEnumerable" />
    /// <seealso cref="System.Collections.Generic.IEnumerator{IReaderGroup}" />
    /// <seealso cref="System.IDisposable" />
    /// <seealso cref="System.Collections.IEnumerator" />
    internal class ReaderGroups : IEnumerable, IEnumerator<IReaderGroup>, IDisposable, IEnumerator
    {
        #region Fields

        private List<int> _ReaderGroupIDs;

        private IEnumerator<int> _ReaderGroupEnumerator;

        private DoorUtil _DoorFunctions;

        #endregion Fields

        #region Public Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ReaderGroups"/> class.
        /// </summary>
        /// <param name="dFunctions">The d functions.</param>
        /// <exception cref="VelocityException">Reader Groups not supported in Velocity 3.1</exception>
        public ReaderGroups(DoorUtil dFunctions)
        {
            // Reader groups are refused outright on this server version, before any connection is
            // taken, so callers get a VelocityException instead of an empty list.
            if (dFunctions.VelocityClient.Version == VelocityVersion.GES3100)
            {
                throw new VelocityException("Reader Groups not supported in Velocity 3.1");
            }

            _DoorFunctions = dFunctions;
            _ReaderGroupIDs = new List<int>();

            ISQLConnect Connection = null;

            // All IDs are read here, up front, so the connection is released before any
            // enumeration begins; later changes in the database are not seen by this instance.
            try
            {
                Connection = _DoorFunctions.GetConnection();
                SqlCommand Sql = Connection.Connection.CreateCommand();

                StringBuilder SB = new StringBuilder();
                // Only door groups whose boundary rows allow them for one of the operator's groups
                // are listed, in ascending ID order. An operator in several groups can match the
                // same door group more than once, and nothing here removes duplicates.
                SB.AppendLine("SELECT [DoorGroupID] FROM [DoorGroups]")
                  .AppendLine("LEFT JOIN [Boundaries] on [Boundaries].[ObjectID] = [DoorGroups].[DoorGroupID]")
                  .AppendLine("WHERE [GroupID] in (Select GroupID From OperatorsToGroups Where OperatorID = @OperatorID)")
                  .AppendFormat("AND [ObjectType] = {0} AND ObjectClass = 1 AND Allowed = 1 AND [V8Only] = 1", (int)ObjectTypes.DoorGroup).AppendLine()
                  .AppendLine("Order By [DoorGroupID] ASC");

                Sql.CommandText = SB.ToString();
                Sql.CommandType = System.Data.CommandType.Text;
                Sql.Parameters.AddWithValue("@OperatorID", _DoorFunctions.VelocityClient.OperatorID);

                SqlDataReader Reader = Sql.ExecuteReader();
                while (Reader.Read())
                {
                    // A value that is not an integer makes int.Parse throw, which ends up in the
                    // general catch below.
                    _ReaderGroupIDs.Add(int.Parse(Reader["DoorGroupID"].ToString()));
                }

                Reader.Close();
            }
            catch (SqlException e)
            {
                UtilityFunctions.LogError("A SqlException has occurred in ReaderGroups.ReaderGroups: {0}", e.Message);

                // Severity 20 and above marks a fatal SQL error that usually closes the
                // connection, so it is reported as a lost connection rather than a failed query.
                if (e.Class >= 20)
                {
                    throw new VelocityException("Connection to Velocity database lost.");
                }
                else
                {
                    throw new VelocityException("Failed to retrieve reader groups.");
                }
            }
            catch(Exception e)
            {
                throw new VelocityException("Failed to retrieve reader groups: " + e.Message);
            }
            finally
            {
                // This runs even when GetConnection itself threw, in which case Connection is
                // still null.
                _DoorFunctions.ReleaseConnection(Connection);
            }

            // The enumerator is created only after the list is complete, so an empty result simply
            // makes the first MoveNext return false.
            _ReaderGroupEnumerator = _ReaderGroupIDs.GetEnumerator();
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
            // The instance is its own enumerator; each foreach starts again from the first entry.
            Reset();
            return this;
        }

        /// <summary>
        /// Sets the enumerator to its initial position, which is before the first element in the collection.
        /// </summary>
        public void Reset()
        {
            _ReaderGroupEnumerator.Reset();
        }

        /// <summary>
        /// Advances the enumerator to the next element of the collection.
        /// </summary>
        /// <returns>
        /// true if the enumerator was successfully advanced to the next element; false if the enumerator has passed the end of the collection
        /// </returns>
        public bool MoveNext()
        {
            return _ReaderGroupEnumerator.MoveNext();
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
        public IReaderGroup Current
        {
            get
            {
                // A new ReaderGroup is built on every read of Current, so two reads at the same
                // position give two distinct objects.
                return new ReaderGroup(_ReaderGroupEnumerator.Current, _DoorFunctions);
            }
        }

        #endregion Public Properties
    }
}

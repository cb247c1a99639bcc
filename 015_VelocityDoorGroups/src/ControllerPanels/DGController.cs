/*
 * Loads one controller's name and address from the Controllers table by ID. It exposes them,
 * together with a ReaderCollection for that controller, through the read-only IDGController
 * interface. All the work happens in the constructor: one query runs, the connection is handed
 * back, and only then is the reader collection built from the same DoorUtil. An unknown ID ends in
 * a VelocityException, and after construction the object only returns stored values.
 */
using System.Collections.Generic;

using VelocityDoorGroups.Utilities;
using VelocityDoorGroups.Readers;
using VelocityDoorGroups.AccessZones;
using VelocityDoorGroups.TimeZones;

using VelocityAdapter;
using VelocityAdapter.Exceptions;
using System.Data.SqlClient;

namespace VelocityDoorGroups.ControllerPanels
{
    public interface IDGController
    {
        int ControllerID { get; }
        string Name { get; }
        string Address { get; }
        IEnumerator<IReader> Readers { get; }
    }

    internal class DGController : IDGController
    {
        //Declarations
        private int _ControllerID;
        private string _Name;
        private string _Address;
        private ReaderCollection _Readers;

        //
        //  Constructors
        //
        public DGController(DoorUtil dFunctions, int iControllerID)
        {
            //Open connection, database: velocity, for reading
            ISQLConnect isqConn = dFunctions.GetConnection();
            SqlCommand sqlCmd = isqConn.Connection.CreateCommand();
            // The ID is an int, so the concatenated text can only hold digits and an optional
            // minus sign.
            sqlCmd.CommandText = "Select * From [Controllers] Where [Controller_ID] = " + iControllerID.ToString();
            SqlDataReader sqlDReader = null;
            try
            {
                sqlDReader = sqlCmd.ExecuteReader();

                if (sqlDReader.HasRows)
                {
                    // If more than one row comes back, the name and address from the last row are
                    // the ones kept.
                    while (sqlDReader.Read())
                    {
                        //Set properties to values
                        this._Name = sqlDReader["Controller_Name"].ToString();
                        this._Address = sqlDReader["Address"].ToString();
                    }

                    sqlDReader.Close();
                    // The connection is returned before the ReaderCollection is created, so that
                    // nested load does not run while this one is still held.
                    dFunctions.ReleaseConnection(isqConn);

                    this._ControllerID = iControllerID;
                    this._Readers = new ReaderCollection(iControllerID, dFunctions);
                }
                else
                {
                    sqlDReader.Close();
                    dFunctions.ReleaseConnection(isqConn);
                    throw new VelocityException("Controller [" + iControllerID.ToString() + "] does not exist.");
                }
            }
            catch
            {
                // Release only if the branches above have not already done so.
                if (sqlDReader == null || !sqlDReader.IsClosed)
                {
                    if (sqlDReader != null)
                        sqlDReader.Close();
                    dFunctions.ReleaseConnection(isqConn);
                }
                // A bare throw rethrows the original exception with its stack trace, including the
                // VelocityException raised for a missing controller.
                throw;
            }
        }

        //
        //  Properties
        //
        public int ControllerID
        {
            get { return this._ControllerID; }
        }

        public string Name
        {
            get { return this._Name; }
        }

        public string Address
        {
            get { return this._Address; }
        }

        public IEnumerator<IReader> Readers
        {
            get { return this._Readers; }
        }

    }
}

/*
 * Loads, indexes and creates reader business objects for one SIO. Both constructors find the
 * owning SIO, either through the parent tree node or from the object passed in, and copy its SCP
 * and SIO IDs before reading, because the database read filters by the stored SIO ID. AddChild
 * combines the next free Mercury index with the next database ID to build a new Reader. The
 * Mercury index comes from the base class, which is handed the sorted index list that
 * GetMercuryIndexes returns.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Common;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// This collection will keep track of available readers on the selected
    /// SIO. The NodeCurrent of the BO will be the SIO's
    /// collectionNode.
    /// </summary>
    public class ReaderCollection : AccessBOCollection
    {
        /// <summary>
        /// Holds -1 until a constructor copies the value from the owning SIO.
        /// </summary>
        private int m_SCP_ID = -1;
        private int m_SIO_ID = -1;

        public ReaderCollection(LinkNode nodeCurrent, int maxIndex) :
            base(nodeCurrent, maxIndex)
        {
            LinkNode linkNode = nodeCurrent.Parent;

            // The parent node's SIO object is built on demand, so it is created here the first
            // time it is missing.
            if(linkNode.AccessObjectLink == null)
            {
                linkNode.AccessObjectLink =
                    LinkNodeManager.CreateAccessObject(linkNode);
            }
            // The parent node must hold an SIO; any other object makes this cast throw
            // InvalidCastException.
            SIO sio = (SIO)linkNode.AccessObjectLink;

            m_SCP_ID = sio.SCP_ID;
            m_SIO_ID = sio.SIO_ID;

            // Read runs only after both IDs are set, because ReadCollectionObjects passes m_SIO_ID
            // as its filter and would otherwise send -1.
            Read();
        }

        public ReaderCollection(object parent) :
            base(((SIO)parent).SIO_ID, parent, "Readers")
        {
            SIO sio = (SIO)parent;

            m_SIO_ID = sio.SIO_ID;
            m_SCP_ID = sio.SCP_ID;
            // The IDs are assigned before this call for the same reason as in the other
            // constructor.
            ReadCreateIfAbsent();
        }

        public int SCP_ID
        {
            get { return m_SCP_ID; }
            set { m_SCP_ID = value; }
        }

        public int SIO_ID
        {
            get { return m_SIO_ID; }
            set { m_SIO_ID = value; }
        }

        public override int MenuMask
        {
            get { return 10; }
        }

        public new Reader this[int index]
        {
            get { return (Reader)List[index]; }
            set { List[index] = value; }
        }

        public override object AddChild()
        {
            Reader reader = null;

            try
            {
                // If either lookup returns -1, no reader is added and the method returns null.
                int nextIndex = FindNextMercuryIndex();
                if(nextIndex != -1)
                {
                    int nextID = FindNextDatabaseID("Reader", "Reader_ID");
                    if(nextID != -1)
                    {
                        reader = new Reader(nextID, nextIndex, this);
                        Add(reader);
                    }
                }
            }
            catch(IDDataException ex)
            {
                // When the handler returns true the original exception is rethrown; otherwise it
                // is swallowed and null is returned.
                if(AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch(Exception ex)
            {
                // Any other failure is traced and then wrapped in AccessAddChildException before
                // it goes to the same handler.
                ex.WriteToTrace();
                AccessAddChildException exAACE = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild,
                                                                              ex);
                if(AppContext.One.ExHandler.Handle(exAACE))
                {
                    throw exAACE;
                }
            }

            return reader;
        }

        /// <summary>
        /// Gets a list of reader Mercury indexes.
        /// </summary>
        /// <returns>List of short with reader Mercury indexes.</returns>
        protected override List<short> GetMercuryIndexes()
        {
            List<short> readerIndexes = new List<short>();
            using(var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // ToList runs the query inside the using block, so the results exist before the
                // context is disposed. The results cover only this SIO's readers and are sorted
                // ascending, so readers at indexes 3, 0 and 1 give [0, 1, 3].
                readerIndexes =
                   (from r in context.Readers where r.SIO_ID == SIO_ID orderby r.Mercury_Reader_Index select r.Mercury_Reader_Index).ToList();
            }
            return readerIndexes;
        }

        /// <summary>
        /// Populates the collection object.
        /// </summary>
        /// <param name="connection"> SQL connection. </param>
        protected override void ReadCollectionObjects(SqlConnection connection)
        {
            SqlCommand command = new SqlCommand("ID_ReaderRead", connection);
            command.CommandType = System.Data.CommandType.StoredProcedure;

            // first parameter is reader ID. -1 returns all
            SqlParameter param = new SqlParameter("@Reader_ID", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetInt(param, -1);
            command.Parameters.Add(param);

            // second parameter is the SIO ID
            param = new SqlParameter("@SIO_ID", System.Data.SqlDbType.SmallInt);
            // This limits the stored procedure's results to readers on this SIO.
            SqlParamHelper.SetInt(param, m_SIO_ID);
            command.Parameters.Add(param);

            using(SqlDataReader dataReader = command.ExecuteReader())
            {
                while(dataReader.Read())
                {
                    // Each row becomes a Reader that has this collection as its parent. For the
                    // two OSDP flags, false is passed to GetBool as the fallback value.
                    Add(new Reader(
                        SqlParamHelper.GetInt(dataReader["Reader_ID"]),
                        SqlParamHelper.GetInt(dataReader["SIO_ID"]),
                        SqlParamHelper.GetInt(dataReader["SCP_ID"]),
                        SqlParamHelper.GetInt(dataReader["Mercury_Reader_Index"]),
                        SqlParamHelper.GetInt(dataReader["KeypadMode_ID"]),
                        SqlParamHelper.GetInt(dataReader["LEDDriveMode_ID"]),
                        SqlParamHelper.GetInt(dataReader["CardDataFormatFlags"]),
                        SqlParamHelper.GetInt(dataReader["OSDP_BaudRate"]),
                        SqlParamHelper.GetInt(dataReader["OSDP_Address"]),
                        SqlParamHelper.GetBool(dataReader["OSDP_SecureMode"], false),
                        SqlParamHelper.GetBool(dataReader["OSDP_Tracing"], false),
                        this));
                }
            }
        }
    }
}

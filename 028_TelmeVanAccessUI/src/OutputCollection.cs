using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using System.Linq;

using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.List;
using TelmeVan.Data;
using TelmeVan.Data.Exceptions;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

using IOC = TelmeVan.Resources.Greenwich.AccessClientRes.ImageObjectCollection;
using ID = TelmeVan.Resources.Greenwich.AccessClientRes.IDDatabase;

namespace TelmeVan.AccessUI
{
	/// <summary>
	/// Strongly typed <see cref="AccessBOCollection"/>
	/// that contains <see cref="Output"/> objects.
	/// </summary>
	public class OutputCollection : AccessBOCollection
	{
		/// <summary>
		/// Backing field for <see cref="SCP_ID"/>.
		/// </summary>
		int m_SCP_ID = -1;

		/// <summary>
		/// Backing field for <see cref="SIO_ID"/>.
		/// </summary>
		int m_SIO_ID = -1;
		/// <summary>
		/// Initializes a new instance of the <see cref="OutputCollection"/> class from an
		/// <see cref="LinkNode"/> where the PkID in the <see cref="LinkNode"/> identifies
		/// the rows to load. This constructor is used when first loading a view of the
		/// collections in containers or lists.
		/// </summary>
		/// <param name="nodeCurrent">Used to get data for initialization.</param>
		/// <param name="maxIndex"><see cref="AccessBOCollection.MaxIndex"/>.</param>
		public OutputCollection(LinkNode nodeCurrent, int maxIndex)
			: base(nodeCurrent, maxIndex)
		{
			// The parent node must hold an SIO; the cast on the later line throws otherwise.
			LinkNode parentNode = nodeCurrent.Parent;

			if (parentNode.AccessObjectLink == null)
			{
				// Builds the parent's access object on demand so its ids are available before
				// reading.
				parentNode.AccessObjectLink = LinkNodeManager.CreateAccessObject (parentNode);
			}

			SIO sio = (SIO) parentNode.AccessObjectLink;
			m_SCP_ID = sio.SCP_ID;
			m_SIO_ID = sio.SIO_ID;
			// Read runs after the SIO id is set because the read query filters on it.
			Read ();
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="OutputCollection"/> class from the parent object
		/// in order to
		/// construct <see cref="AccessBOCollection.DatabaseId"/> from the
		/// <see cref="SCP.SCP_ID"/> in the parent. This constructor is used
		/// internally by <see cref="AccessBO"/> classes in order to maintain
		/// underlying <see cref="AccessBO"/> state.
		/// </summary>
		/// <param name="parent">Parent access object.</param>
		public OutputCollection (object parent) : base(((SIO) parent).SIO_ID, parent, "Outputs")
		{
			SIO sio = (SIO) parent;
			m_SIO_ID = sio.SIO_ID;
			m_SCP_ID = sio.SCP_ID;
			// Unlike the input collection, the read and the create-if-missing step are left to the
			// base class.
			ReadCreateIfAbsent();
		}

		/// <summary>Controller id of the parent <see cref="SIO"/>.</summary>
		public int SCP_ID
		{
			get {return m_SCP_ID;}
			set {m_SCP_ID = value;}
		}

		/// <summary>Id of the parent <see cref="SIO"/>.</summary>
		public int SIO_ID
		{
			get {return m_SIO_ID;}
			set {m_SIO_ID = value;}
		}
		/// <summary>
		/// <see cref="AccessBOCollection.MenuMask"/>.
		/// </summary>
		public override int MenuMask
		{
			get
			{
				// Fixed mask: the add and delete-all bits are never set here.
				int retVal = 0x0A;
				return retVal;
			}
		}

		/// <summary>
		/// Refer to <see cref="T:List&lt;T&gt;" >List</see>.
		/// </summary>
		public Output this[int index]
		{
			get {return (Output) List[index];}				
			set {List[index] = value;}
		}


		/// <summary>
		/// Creates new <see cref="Output"/> object. This new object
		/// is added as a child of this <see cref="AccessBOCollection"/>.
		/// After construction the <see cref="AccessBO.Read"/>
		/// method is called to create the new row in the database.
		/// </summary>
		/// <returns><see cref="Output"/> child newly created.</returns>
		public override object AddChild()
		{
			Output newOutput = null;

			try
			{
				int nextScpIndex = -1 , nextDatabaseId = -1;
				// A result of -1 means no free output index, so no database id is taken and null
				// is returned.
				nextScpIndex = FindNextMercuryIndex();
				if(nextScpIndex != -1)
				{
					nextDatabaseId = AccessBOCollection.FindNextDatabaseID("OutputPoint",
																			"Output_ID");
					if (nextDatabaseId != -1)
					{
						newOutput = new Output(nextDatabaseId,
												nextScpIndex,
												this);
						Add(newOutput);
					}
				}
			}
			catch (IDDataException ex)
			{
				// Data errors go to the shared handler, which decides whether the original
				// exception is rethrown.
				if (AppContext.One.ExHandler.Handle(ex)) throw;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				AccessAddChildException addChildEx = new AccessAddChildException(
					Constant.ExceptionFailAccessBoCollectionAddChild, ex);
				// Other failures are traced and wrapped, and rethrown only when the handler asks.
				if (AppContext.One.ExHandler.Handle(addChildEx)) throw addChildEx;
			}

			return newOutput;
		}

		/// <summary>
		/// Gets a list of indexes from the server that are currently in use by children in the collection.
		/// </summary>
		/// <returns></returns>
		protected override List<short> GetMercuryIndexes()
		{
			List<short> indexesFromServer = new List<short>();

			using (Premisys.PremisysDataContext dbContext = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{			

				// Used indexes come back sorted ascending for this SIO; an empty list means none
				// are taken.
				indexesFromServer = (from op in dbContext.OutputPoints
									where op.SIO_ID == SIO_ID
									orderby op.Mercury_Output_Index ascending
									select op.Mercury_Output_Index).ToList();
			}

			return indexesFromServer;
		}
		
		/// <summary>Calls database to retrieve children for given <see cref="ID.SqlConn"/>.
		/// Then populates <see cref="AccessBOCollection"/> with the possible children.
		/// </summary>
		/// <param name="connection">Database to call for children information.</param>
		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			SqlCommand cmd = new SqlCommand("ID_OutputRead", connection);
			cmd.CommandType = CommandType.StoredProcedure;

			SqlParameter outputID = new SqlParameter("@Output_ID", SqlDbType.SmallInt);
			// An output id of -1 with the SIO id loads every output of that SIO.
			SqlParamHelper.SetInt(outputID, -1);
			cmd.Parameters.Add(outputID);

			SqlParameter sioID = new SqlParameter("@SIO_ID", SqlDbType.SmallInt);
			SqlParamHelper.SetInt(sioID, m_SIO_ID);
			cmd.Parameters.Add(sioID);

			using (SqlDataReader Reader = cmd.ExecuteReader())
			{
				while (Reader.Read())
				{
					Add(new Output( SqlParamHelper.GetInt(Reader["Output_ID"]),
 						SqlParamHelper.GetInt(Reader["SIO_ID"]),
 						SqlParamHelper.GetInt(Reader["SCP_ID"]),
 						SqlParamHelper.GetInt(Reader["Mercury_OutPut_Index"]),
 						SqlParamHelper.GetInt(Reader["RelayMode_ID"]),
						this));
					}
				}
			}
	}
}

using System;
using System.Collections.Generic;

using System.Data;
using System.Data.SqlClient;
using System.Linq;

using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.List;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Data.Exceptions;
using TelmeVan.Extensions;
	
namespace TelmeVan.AccessUI
{
	/// <summary>
	/// Strongly typed <see cref="AccessBOCollection"/>
	/// that contains <see cref="Input"/> objects.
	/// </summary>
	public class InputCollection : AccessBOCollection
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
		/// Initializes a new instance of the <see cref="InputCollection"/> class from an
		/// <see cref="LinkNode"/> where the PkID in the <see cref="LinkNode"/> identifies
		/// the rows to load. This constructor is used when first loading a view of the
		/// collections in containers or lists.
		/// </summary>
		/// <param name="nodeCurrent">Used to get data for initialization.</param>
		/// <param name="maxIndex"><see cref="AccessBOCollection.MaxIndex"/>.</param>
		public InputCollection(LinkNode nodeCurrent, int maxIndex) : base (nodeCurrent, maxIndex)
		{
			// The parent node must hold an SIO; the cast on the later line throws if it holds
			// anything else.
			LinkNode parentNode = nodeCurrent.Parent;

			if (parentNode.AccessObjectLink == null)
			{
				// Builds the parent's access object on demand so its controller and SIO ids can be
				// copied before reading.
				parentNode.AccessObjectLink = LinkNodeManager.CreateAccessObject (parentNode);
			}
				
			SIO sio = (SIO) parentNode.AccessObjectLink;
			m_SCP_ID = sio.SCP_ID;
			m_SIO_ID = sio.SIO_ID;
			// Read runs after both ids are set because the read query filters on the SIO id.
			Read ();
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="InputCollection"/> class from the parent object
		/// in order to
		/// construct <see cref="AccessBOCollection.DatabaseId"/> from the
		/// <see cref="SCP.SCP_ID"/> in the parent. This constructor is used
		/// internally by <see cref="AccessBO"/> classes in order to maintain
		/// underlying <see cref="AccessBO"/> state.
		/// </summary>
		/// <param name="parent">Parent access object.</param>
		public InputCollection (object parent)
			: base (((SIO) parent).SIO_ID, parent, "Inputs")
		{
			SIO sio = (SIO) parent;
			m_SIO_ID = sio.SIO_ID;
			m_SCP_ID = sio.SCP_ID;
			// Seeding the timestamp with the default start value lets the check after Read tell
			// whether any stored row updated it.
			Modified_TimeStamp = Constant.DefaultStartTimeDateTime;
			Read ();

			if (Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
			{
				// The timestamp still holding the default means Read found nothing stored, so the
				// collection row is created here.
				Create();
			}
		}

		/// <summary>
		/// Used to manage children of type <see cref="Input"/>.
		/// </summary>
		public int SCP_ID
		{
			get {return m_SCP_ID;}
			set {m_SCP_ID = value;}
		}

		/// <summary>
		/// Used to manage children of type <see cref="Input"/>.
		/// </summary>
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
				// Fixed mask: unlike the map and monitor point collections, the add and delete-all
				// bits are never set here.
				int retVal = 0x0A;
				return retVal;
			}
		}

		/// <summary>
		/// Refer to <see cref="T:List&lt;T&gt;" >List</see>.
		/// </summary>
		public Input this[int index]
		{
			get {return (Input) List[index];}				
			set {List[index] = value;}
		}

		/// <summary>
		/// Creates new <see cref="Input"/> object. This new object
		/// is added as a child of this <see cref="AccessBOCollection"/>.
		/// After construction the <see cref="AccessBO.Read"/>
		/// method is called to create the new row in the database.
		/// </summary>
		/// <returns><see cref="Input"/> child newly created.</returns>
		public override object AddChild()
		{
			Input newInput = null;

			try
			{
				int nextScpIndex = -1, nextDatabaseId = -1;
				// A result of -1 means no free hardware index; no database id is reserved and null
				// is returned.
				nextScpIndex = FindNextMercuryIndex();
				if (nextScpIndex != -1)
				{
					nextDatabaseId = AccessBOCollection.FindNextDatabaseID("InputPoint",
																			"Input_ID");
					if (nextDatabaseId != -1)
					{
						newInput = new Input(nextDatabaseId,
												nextScpIndex,
												this);
						// Only an input built with both a free index and a database id reaches the
						// collection.
						Add(newInput);
					}
				}
			}
			catch (IDDataException ex)
			{
				// Data errors go to the shared handler, which decides whether the original
				// exception is rethrown; otherwise null is returned.
				if (AppContext.One.ExHandler.Handle(ex)) throw;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				AccessAddChildException addChildEx = new AccessAddChildException(
					Constant.ExceptionFailAccessBoCollectionAddChild, ex);
				// Any other failure is wrapped so callers see a single add-child exception type,
				// rethrown only when the handler asks.
				if (AppContext.One.ExHandler.Handle(addChildEx)) throw addChildEx;
			}

			return newInput;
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

				// Indexes come back sorted ascending and scoped to this SIO, which the next-index
				// search is given; an empty list means none are used yet.
				indexesFromServer = (from ip in dbContext.InputPoints
									where ip.SIO_ID == SIO_ID
									orderby ip.Mercury_Input_Index ascending
									select ip.Mercury_Input_Index).ToList();
			}

			return indexesFromServer;
		}

		/// <summary>Calls database to retrieve children for given <see cref="ID.SqlConn"/>.
		/// Then populates <see cref="AccessBOCollection"/> with the possible children.
		/// </summary>
		/// <param name="connection">Database to call for children information.</param>
		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			SqlCommand cmd = new SqlCommand("ID_InputRead", connection);
			cmd.CommandType = CommandType.StoredProcedure;

			SqlParameter inputID = new SqlParameter("@Input_ID", SqlDbType.SmallInt);
			// Passing -1 for the input id together with the SIO id asks the stored procedure for
			// the whole set under that SIO.
			SqlParamHelper.SetInt(inputID, -1);
			cmd.Parameters.Add(inputID);

			SqlParameter sioID = new SqlParameter("@SIO_ID", SqlDbType.SmallInt);
			SqlParamHelper.SetInt(sioID, m_SIO_ID);
			cmd.Parameters.Add(sioID);

			using (SqlDataReader Reader = cmd.ExecuteReader())
			{
				while (Reader.Read())
				{
					// Each row must supply every column read here; a missing column makes the
					// reader indexer throw.
					Add(new Input( SqlParamHelper.GetInt(Reader["Input_ID"]),
 						SqlParamHelper.GetInt(Reader["SIO_ID"]),
 						SqlParamHelper.GetInt(Reader["SCP_ID"]),
 						SqlParamHelper.GetInt(Reader["Mercury_Input_Index"]),
 						SqlParamHelper.GetInt(Reader["ICVT_ID"]),
 						SqlParamHelper.GetInt(Reader["Debounce"]),
 						SqlParamHelper.GetInt(Reader["Hold_Time"]),
						this));
					}
				}
			}
	}
}

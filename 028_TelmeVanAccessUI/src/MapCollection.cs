using System;
using System.Data.SqlClient;
using System.Data;
using System.Web;

using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.AccessUI.DragDrop;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.List;
using TelmeVan.Access.XMLWriter;

using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Data.Exceptions;


using Files = TelmeVan.Resources.Greenwich.AccessClientRes.Files;


namespace TelmeVan.AccessUI
{
	/// <summary>
	/// Strongly typed <see cref="AccessBOCollection"/>
	/// that contains <see cref="Map"/> objects.
	/// </summary>
	public class MapCollection : AccessBOCollection
	{
		/// <summary>
		/// Backing field for <see cref="SITE_ID"/>.
		/// </summary>
		int m_SITE_ID = -1;

		/// <summary>
		/// Initializes a new instance of the <see cref="MapCollection"/> class from an
		/// <see cref="LinkNode"/> where the PkID in the <see cref="LinkNode"/> identifies
		/// the rows to load. This constructor is used when first loading a view of the
		/// collections in containers or lists.
		/// </summary>
		/// <param name="nodeCurrent">Used to get data for initialization.</param>
		/// <param name="maxIndex"><see cref="AccessBOCollection.MaxIndex"/>.</param>
		public MapCollection(LinkNode nodeCurrent,int maxIndex) : base (nodeCurrent, maxIndex)
		{
			// No site id is set before reading, and the read query below passes only a map id, so
			// all maps are loaded.
			Read ();
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="MapCollection"/> class from the parent object in order
		/// to construct <see cref="AccessBOCollection.DatabaseId"/> from the
		/// <see cref="SITE.SITE_ID"/> in the parent. This constructor is used
		/// internally by <see cref="AccessBO"/> classes in order to maintain
		/// underlying <see cref="AccessBO"/> state.
		/// </summary>
		/// <param name="databaseId">Site's Id.</param>
		/// <param name="parent">This is a <see cref="SITE"/> parent object.</param>
		public MapCollection(int databaseId, object parent)
			: base(databaseId, parent, "Maps")
		{
			// Read the collection, or construct it if it does not exist.
			ReadCreateIfAbsent ();
		}

		/// <summary>
		/// <see cref="AccessBOCollection.MenuMask"/>.
		/// </summary>
		public override int MenuMask
		{
			get
			{
				int retVal = 0x02;
				// Add is offered only while the count is below MaxIndex; for example, 4 maps with
				// MaxIndex 5 enables it, 5 does not.
				if(Count < MaxIndex)
					retVal |= 0x01; // add
				if(Count > 0)
					retVal |= 0x04; // delete all
				return retVal;
			}
		}

		/// <summary>
		/// Indicates specific <see cref="MapCollection"/>.
		/// </summary>
		public int SITE_ID
		{
			get {return m_SITE_ID;}
		}

		/// <summary>
		/// Provides access to members of the collection.
		/// </summary>
		/// <param name="index">index into the collection.</param>
		public Map this[int index]
		{
			get {return (Map) List[index];}				
			set {List[index] = value;}
		}

		/// <summary>
		/// Creates new <see cref="Map"/> object. This new object
		/// is added as a child of this <see cref="AccessBOCollection"/>.
		/// After construction the <see cref="AccessBO.Read"/>
		/// method is called to create the new row in the database.
		/// </summary>
		/// <returns><see cref="Map"/> child newly created.</returns>
		public override object AddChild()
		{
			Map map = null;

			try
			{
				int id = -1;
				// Maps take only a database id; unlike inputs and outputs there is no hardware
				// index to allocate.
				id = AccessBOCollection.FindNextDatabaseID("Map", "Map_ID");
				if(id != -1)
				{
					map = new Map(id,this);
					Add(map);
				}
			}
			catch (IDDataException ex)
			{
				if (AppContext.One.ExHandler.Handle(ex)) throw;
			}
			catch (Exception ex)
			{
				AccessAddChildException addChildEx = new AccessAddChildException(
					Constant.ExceptionFailAccessBoCollectionAddChild, ex);
				if (AppContext.One.ExHandler.Handle(addChildEx)) throw addChildEx;
			}

			return map;
		}

		/// <summary>Calls database to retrieve children for given <see cref="ID.SqlConn"/>.
		/// Then populates <see cref="AccessBOCollection"/> with the possible children.
		/// </summary>
		/// <param name="connection">Database to call for children information.</param>
		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			SqlCommand cmd = new SqlCommand("ID_MapRead", connection);
			cmd.CommandType = CommandType.StoredProcedure;

			SqlParameter mapID = new SqlParameter("@Map_ID", SqlDbType.SmallInt);
			// A map id of -1 with no other filter returns every map row.
			SqlParamHelper.SetInt(mapID, -1);
			cmd.Parameters.Add(mapID);

			using (SqlDataReader Reader = cmd.ExecuteReader())
			{
				while (Reader.Read())
				{
					Add(new Map( SqlParamHelper.GetInt(Reader["Map_ID"]),
 						Reader["FileName"].ToString(),Convert.ToBoolean(Reader["DBStore"]), 
						this));
				}
			}
		}
	}
}

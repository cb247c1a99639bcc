using System;
using System.Data.SqlClient;
using System.Data;
using System.Linq;
using System.Web;
using System.Xml.Linq;

using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Objects;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.AccessUI.DragDrop;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.List;
using TelmeVan.AccessUI.Objects;
using TelmeVan.Access.XMLWriter;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Data.Exceptions;

using Files = TelmeVan.Resources.Greenwich.AccessClientRes.Files;


namespace TelmeVan.AccessUI
{
	/// <summary>
	/// Strongly typed <see cref="AccessBOCollection"/>
	/// that contains <see cref="MapIcon"/> objects.
	/// </summary>
	public class MapIconCollection : AccessBOCollection
	{
		/// <summary>Backing field for <see cref="MapId"/>.</summary>
		int _mapId = -1;

		/// <summary>
		/// Initializes a new instance of the <see cref="MapIconCollection"/> class from an
		/// <see cref="LinkNode"/> where the PkID in the <see cref="LinkNode"/> identifies
		/// the rows to load. This constructor is used when first loading a view of the
		/// collections in containers or lists.
		/// </summary>
		/// <param name="nodeCurrent">Used to get data for initialization.</param>
		/// <param name="maxIndex"><see cref="AccessBOCollection.MaxIndex"/>.</param>
		public MapIconCollection(LinkNode nodeCurrent,int maxIndex) : base (nodeCurrent, maxIndex)
		{
			// The node id is taken as the map id that filters the icon query in Read.
			_mapId = nodeCurrent.Id;
			Read ();
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="MapIconCollection"/> class from the parent object in order
		/// to construct <see cref="AccessBOCollection.DatabaseId"/> from the
		/// <see cref="Map.Map_ID"/> in the parent. This constructor is used
		/// internally by <see cref="AccessBO"/> classes in order to maintain
		/// underlying <see cref="AccessBO"/> state.
		/// </summary>
		/// <param name="databaseId">MapIcon's Id.</param>
		/// <param name="parent">This is a <see cref="Map"/> parent object.</param>
		public MapIconCollection(int databaseId, object parent)
			: base(databaseId, parent, "MapIcons")
		{
			// Set map id and link node
			_mapId = databaseId;
			// The parent must be a Map; its link becomes the parent of the list node built below.
			LinkNode parentLink = ((Map) parent).Link;

			// Overriding default "null" link that the base constructor uses.
			_linkNode = new LinkNode
			{
				Id = (short) databaseId
				, Name = string.Empty
				, Description = string.Empty
				, IconId = -1
				, NamespaceId = (short) DataEntities.nullValue
				, IsCollection = true
				, IsTreeNode = false
				, IsExpanded = false
				, IsSystemGenerated = false
				, Type = TreeType.ListView
				, UiId = GetType().FullName
				, CreatedDateTime = DateTime.Now
				, ModifiedDateTime = DateTime.Now
				, AccessCollectionLink = this
				, Parent = parentLink
			};

			// Read or create.
			ReadCreateIfAbsent ();

			// The link node is refreshed only after ReadCreateIfAbsent, so it reflects the loaded
			// or newly created state.
			_linkNode.UpdateLinkNodeFromObject ();
			// Namespace and icon are overwritten after the refresh so these values, not the
			// placeholders set above, remain.
			_linkNode.NamespaceId = NameSpaceID;
			_linkNode.IconId = DefaultIcon;
		}

		/// <summary>
		/// <see cref="AccessBOCollection.MenuMask"/>.
		/// </summary>
		public override int MenuMask
		{
			get
			{
				int retVal = 0x02;
				if(Count < MaxIndex)
					retVal |= 0x01; // add
				if(Count > 0)
					retVal |= 0x04; // delete all
				return retVal;
			}
		}

		/// <summary>
		/// Indicates specific <see cref="MapIconCollection"/>.
		/// </summary>
		public int MapId
		{
			get {return _mapId;}
		}

		/// <summary>
		/// Refer to <see cref="T:List&lt;T&gt;" >List</see>.
		/// </summary>
		public MapIcon this[int index]
		{
			get {return (MapIcon) List[index];}				
			set {List[index] = value;}
		}

		/// <summary>
		/// Adds the child.
		/// </summary>
		/// <param name="type">The type.</param>
		/// <returns></returns>
		public object AddChild(MapIconTypeEnum type)
		{
			MapIcon icon = null;

			// The factory is called through a static method, so this instance plays no part in
			// creating the icon.
			MapIconManufactory mapIconFactory = new MapIconManufactory ();

			try
			{
				int newId = AccessBOCollection.FindNextDatabaseID ("Map_Icon", "Map_Icon_ID");
				if(newId != -1)
				{
					icon = MapIconManufactory.CreateMapIcon (type, newId, this);
					Add(icon);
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

			return icon;
		}

		/// <summary>
		/// Adds the child with the default type.
		/// </summary>
		/// <returns></returns>
		public override object AddChild()
		{
			// A plain add always produces the default icon type.
			return AddChild (MapIconTypeEnum.Default);
		}

		/// <summary>Calls database to retrieve children for given <see cref="ID.SqlConn"/>.
		/// Then populates <see cref="AccessBOCollection"/> with the possible children.
		/// </summary>
		/// <param name="connection">Database to call for children information.</param>
		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			using (var dbContext = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				MapIconManufactory mapIconFactory = new MapIconManufactory();

				// Only icons whose map id equals this collection's map id are loaded; icons with a
				// null map id never match.
				IQueryable<Premisys.Map_Icon> mapIcons = dbContext.Map_Icons
														.Where(icon => icon.Map_ID == _mapId);

				foreach (var mapIcon in mapIcons)
				{
					// Null columns become -1 for the type, the null sentinel for ids and the
					// undefined-point value for geometry, so the factory always receives a value.
					Add(MapIconManufactory.CreateMapIcon((MapIconTypeEnum)mapIcon.IconType.GetValueOrDefault(-1),
																(int)mapIcon.Map_Icon_ID,
																mapIcon.Map_ID.GetValueOrDefault((short)DataEntities.nullValue),
																(short)DataEntities.nullValue,
																mapIcon.Node_ID.GetValueOrDefault((short)DataEntities.nullValue),
																mapIcon.NameSpace_ID.GetValueOrDefault((short)DataEntities.nullValue),
																mapIcon.SubType_ID.GetValueOrDefault((short)DataEntities.nullValue),
																mapIcon.SCP_ID.GetValueOrDefault((short)DataEntities.nullValue),
																mapIcon.X.GetValueOrDefault(TelmeVan.Access.Common.Constant.UndefinedPointValue),
																mapIcon.Y.GetValueOrDefault(TelmeVan.Access.Common.Constant.UndefinedPointValue),
																mapIcon.Width.GetValueOrDefault(TelmeVan.Access.Common.Constant.UndefinedPointValue),
																mapIcon.Height.GetValueOrDefault(TelmeVan.Access.Common.Constant.UndefinedPointValue),
																mapIcon.LabelPosition.GetValueOrDefault(TelmeVan.Access.Common.Constant.UndefinedPointValue),
																(float)mapIcon.RotateAngle,
																this));
				}
			}
		}
	}
}

/*
 * Builds and edits the explorer trees of access-control objects. Stored procedures return node
 * rows, and each row becomes a LinkNode keyed by its namespace id and node id. Nodes are linked to
 * their parents, and only the root collections that belong to the requested tree type are kept.
 * Each subtree is then sorted by creation time and id, and known containers are reordered into a
 * fixed layout. Other members load a single level of children on demand, save name and
 * expanded-state edits and group permissions, and keep name, description and timestamp in step
 * with a linked business object. Every query takes its user scope from the current thread
 * principal.
 */
namespace TelmeVan.Access.Common
{
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Data;
	using System.Data.SqlClient;
	using System.Diagnostics;
	using System.Linq;
	using System.Security.Principal;
	using System.Threading;

	using TelmeVan;
	using TelmeVan.Common.Security;
	using TelmeVan.Data.SqlClient;
	using TelmeVan.Premisys;
	using NameSpace = TelmeVan.Access.Common.LinkNodeNameSpace;
	using AppContext = TelmeVan.AppContext;
	using TelmeVan.Security;

	/// <summary>
	/// One tree entry. It is identified by the pair (NamespaceId, Id), because the same Id can
	/// occur in different namespaces. Its UiId is derived from NamespaceId, and it can be tied to
	/// either a business object or a business collection.
	/// </summary>
	public class LinkNode
	{
		/// <summary>
		/// The bits of a node's MenuMask: which menu entries the hardware explorer shows for it,
		/// Constant's menu flags (a reader or relay's 8 is Download). A collection starts with
		/// Add | Edit (3), an object with Edit | Delete (6), a system-generated object with Edit (2).
		/// The entries Constant has no flag for take bits above the menu flags of HostMenus.
		/// </summary>
		[Flags]
		public enum MenuItem
		{
			Add = Constant.MenuAdd,
			Edit = Constant.MenuEdit,
			Delete = Constant.MenuDelete,
			Refresh = Constant.MenuRefresh,
			Download = Constant.MenuDownload,
			Firmware = Constant.MenuFirmware,
			DoorElevatorRemove = Constant.MenuDeleteDoorElevator,
			Statistics = Constant.MenuStatistics,
			Diagnostics = Constant.MenuDiagnostics,
			/// <summary>
			/// The extra bits double each step: 0x100000, 0x200000, 0x400000, 0x800000 and
			/// 0x1000000, so Report is bit 24.
			/// </summary>
			Monitor = 0x100000,
			Control = 0x200000,
			Global = 0x400000,
			Trigger = 0x800000,
			Report = 0x1000000
		}

		public string Name { get; set; }

		public string Description { get; set; }

		/// <summary>
		/// Together with Id this forms the dictionary key in CreateTree and the filter key in
		/// DeleteSecurity.
		/// </summary>
		public short NamespaceId { get; set; }

		/// <summary>
		/// Only CreateTree fills this in for nodes it builds from a row; GetObjects and
		/// GetObjectsHWExt leave it at 0.
		/// </summary>
		public short ParentNamespaceId { get; set; }

		/// <summary>
		/// This is a short, and it is sent as SmallInt to every stored procedure that takes a node
		/// id.
		/// </summary>
		public short Id { get; set; }

		/// <summary>
		/// Comes from GetUiIdForNamespaceId. UpdateExpandedStatus and UpdateName use it together
		/// with Id to find the Node row, CreateTree uses it to pick root collections, and
		/// SortLinkNodeChildren uses it to pick the child order.
		/// </summary>
		[Localizable( false )]
		public string UiId { get; set; }

		public int IconId { get; set; }

		public bool IsExpanded { get; set; }

		public bool IsSystemGenerated { get; set; }

		public bool IsCollection { get; set; }

		public bool IsTreeNode { get; set; }

		public TreeType Type { get; set; }

		public DateTime CreatedDateTime { get; set; }

		public DateTime ModifiedDateTime { get; set; }

		/// <summary>
		/// Null for roots. During CreateTree it can point at a placeholder node that holds only Id
		/// and NamespaceId until that parent's own row is read.
		/// </summary>
		public LinkNode Parent { get; set; }

		/// <summary>
		/// SortLinkNodeRecursively replaces this list with a new sorted list, so do not keep a
		/// reference to the old list across a sort.
		/// </summary>
		public List<LinkNode> Children { get; set; }

		/// <summary>
		/// When both links are set, AccessCollectionLink takes precedence in both synchronisation
		/// methods.
		/// </summary>
		public AccessBO AccessObjectLink { get; set; }

		public AccessBOCollection AccessCollectionLink { get; set; }
		/// <summary>
		/// Stays null unless the node was loaded by GetObjectsHWExt. That method sets it to false
		/// when the result set has no IsGlobal column.
		/// </summary>
		public bool? IsGlobalProp { get; set; }

		/// <summary>
		/// Wraps GetAllScps with a TimeSpan of 0 h 0 m 10 s. GetScpType reads the SCP list through
		/// Get() for every SCP node that gets sorted, rather than calling GetAllScps directly.
		/// </summary>
		private static readonly CacheFunctionReturnValueWithTimeout<List<SCP>> CacheGetAllScps = new CacheFunctionReturnValueWithTimeout<List<SCP>>(new TimeSpan(0, 0, 10), GetAllScps);

		public LinkNode()
		{
			// Starting with an empty list lets SetLinkNodeParent add children without a null
			// check, and lets the sort methods test Count.
			this.Children = new List<LinkNode>();
		}

		public bool UserHasPermission( AccessPermissionType permissionType )
		{
			// Starts at true and ANDs in a single check, so the result equals whatever
			// GroupSecurity.UserHasObjectPermission returns for this Id and UiId.
			var userHasPermission = true;

			userHasPermission &= GroupSecurity.UserHasObjectPermission( this.Id, this.UiId, permissionType );

			return userHasPermission;
		}

		public bool IsLicensedToBeShownInTree()
		{
			var isShowingInTreeLicensed = true;

			// Only these four namespaces are gated by licences. Every other namespace returns
			// true.
			switch( this.NamespaceId )
			{
			case NameSpace.NDE_Lock_Collection:
			case NameSpace.Gateway:
			case NameSpace.NDE_Holiday_Collection:
			case NameSpace.NDE_TimeZone_Collection:
				// The node is hidden only when resident-door licences exist and no NDE lock
				// licences do. For example, resident 5 and NDE 0 gives false || false, so the node
				// is hidden. Resident 0 shows the node whatever the NDE count is.
				isShowingInTreeLicensed = AppContext.One.TotalResidentDoorLicenses <= 0 || AppContext.One.TotalNdeLockLicenses != 0;
				break;
			}
			return isShowingInTreeLicensed;
		}

		public void UpdateExpandedStatus( bool isExpanded )
		{
			// The in-memory flag changes even when no matching Node row exists.
			this.IsExpanded = isExpanded;

			using( var context = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
			{
				// Node rows are matched on both Node_ID and UI_ID, because the node id alone can
				// repeat across object kinds.
				Node node =
					context.Nodes.Where( nodes => nodes.Node_ID == this.Id && nodes.UI_ID == this.UiId ).
						FirstOrDefault();
				// If no row is found, nothing is saved and no error is raised.
				if( node != null )
				{
					node.Expanded = isExpanded;

					context.SubmitChanges();
				}
			}
		}

		public void UpdateName( string name )
		{
			this.Name = name;

			// A single local-clock timestamp is used for both the database row and, through
			// UpdateObjectFromLinkNode, the linked object, so the two stay equal.
			this.ModifiedDateTime = DateTime.Now;

			using( var context = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
			{
				Node node =
					context.Nodes.Where( nodes => nodes.Node_ID == this.Id && nodes.UI_ID == this.UiId ).
						FirstOrDefault();
				if( node != null )
				{
					node.Name = name;
					node.Modified_TimeStamp = this.ModifiedDateTime;

					context.SubmitChanges();
				}
			}

			// Copies Name, the unchanged Description and the new ModifiedDateTime onto whichever
			// business object is linked. The database write above has already committed by this
			// point.
			this.UpdateObjectFromLinkNode();
		}

		[Localizable( false )]
		public void UpdateLinkNodeFromObject()
		{
			// Reads from the collection link first and falls back to the object link, the same
			// precedence UpdateObjectFromLinkNode uses.
			IAccessBOBase accessBoBase = null;

			if( this.AccessCollectionLink != null )
			{
				accessBoBase = this.AccessCollectionLink;
			}
			else if( this.AccessObjectLink != null )
			{
				accessBoBase = this.AccessObjectLink;
			}
			else
			{
				// Calling this before either link is assigned throws a plain Exception.
				throw new Exception( "No object is associated with this link object yet." );
			}

			this.Name = accessBoBase.Name;
			this.Description = accessBoBase.Description;
			this.ModifiedDateTime = accessBoBase.Modified_TimeStamp;
		}

		/// <summary>
		/// The reverse of UpdateLinkNodeFromObject. It returns right after updating the collection,
		/// so the object link is untouched when both links are set, and it does nothing when
		/// neither is set.
		/// </summary>
		public void UpdateObjectFromLinkNode()
		{
			if( this.AccessCollectionLink != null )
			{
				this.AccessCollectionLink.Name = this.Name;
				this.AccessCollectionLink.Description = this.Description;
				this.AccessCollectionLink.Modified_TimeStamp = this.ModifiedDateTime;
				return;
			}

			if( this.AccessObjectLink != null )
			{
				this.AccessObjectLink.Name = this.Name;
				this.AccessObjectLink.Description = this.Description;
				this.AccessObjectLink.Modified_TimeStamp = this.ModifiedDateTime;
			}
		}

		[Localizable( false )]
		public override string ToString()
		{
			// For example, Id 12 with UiId "TelmeVan.AccessUI.Door" gives
			// "12:TelmeVan.AccessUI.Door".
			return string.Format( "{0}:{1}", this.Id, this.UiId );
		}

		public static List<LinkNode> CreateTree( TreeType treeType, bool asSecurityAdministrator )
		{
			// Uses the default hardware-filter tree procedure. Passing true makes the query
			// unscoped by user even when the current principal is not a security administrator.
			return CreateTree( treeType, "ID_GroupHardwareFilterGetTree", asSecurityAdministrator );
		}

		public static List<LinkNode> CreateTree( TreeType treeType )
		{
			// User scope here depends only on the current principal's role.
			return CreateTree( treeType, "ID_GroupHardwareFilterGetTree", false );
		}

		[Localizable( false )]
		public static List<LinkNode> CreateTree( TreeType treeType, [Localizable( false )] string storedProcedure, bool asSecurityAdministrator )
		{
			var linkNodes = new List<LinkNode>();

			// Every node is registered here, including parents created as placeholders before
			// their own row arrives, so later rows can find them by (NamespaceId, Id).
			var allLinkNodes = new Dictionary<Tuple<short, short>, LinkNode>();

			using( var conn = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ) )
			{
				conn.Open();

				var cmd = new SqlCommand( storedProcedure, conn );
				cmd.CommandType = CommandType.StoredProcedure;

				var param = new SqlParameter( "@treeType", SqlDbType.SmallInt );
				param.Value = (short)treeType;
				cmd.Parameters.Add( param );

				param = new SqlParameter( "@userId", SqlDbType.UniqueIdentifier );
				// Administrators, or callers passing asSecurityAdministrator, send DBNull as
				// @userId. Everyone else sends the UserId of their IDIdentity; the cast throws
				// InvalidCastException if the identity is of another type.
				if( asSecurityAdministrator || Thread.CurrentPrincipal.IsInRole( RoleName.SecurityAdministrator ) )
				{
					param.Value = DBNull.Value;
				}
				else
				{
					param.Value = ((IDIdentity)Thread.CurrentPrincipal.Identity).UserId;
				}
				cmd.Parameters.Add( param );

				using( var reader = cmd.ExecuteReader() )
				{
					while( reader.Read() )
					{
						var nodeId = SqlParamHelper.GetShort( reader["Node_ID"] );
						var nameSpaceId = SqlParamHelper.GetShort( reader["NameSpace_ID"] );
						var parentNamespaceId = SqlParamHelper.GetShort( reader["Parent_NameSpace_ID"] );

						// Monitor points whose parent namespace lies in the inclusive range
						// Cabinet..IndicatorIcon are dropped completely. They are neither
						// registered nor linked, so they never appear in the tree.
						bool skipMonitorPoint = nameSpaceId == (short)NameSpace.MonitorPoint
							&& parentNamespaceId >= (short)NameSpace.Cabinet
							&& parentNamespaceId <= (short)NameSpace.IndicatorIcon;

						if( !skipMonitorPoint )
						{
							LinkNode linkNode;
							// The key may already exist as a placeholder that SetLinkNodeParent
							// created when a child row came first. That instance is filled in
							// rather than replaced, so the children already attached to it stay
							// attached.
							allLinkNodes.TryGetValue( Tuple.Create( nameSpaceId, nodeId ), out linkNode );
							if( linkNode == null )
							{
								linkNode = new LinkNode
								{
									Id = nodeId,
									NamespaceId = nameSpaceId,
									ParentNamespaceId = parentNamespaceId,
									Name = SqlParamHelper.GetString( reader["Name"] ),
									UiId = GetUiIdForNamespaceId( nameSpaceId ),
									Type = (TreeType)SqlParamHelper.GetInt( reader["TreeType"] ),
									IconId = SqlParamHelper.GetInt( reader["Icon_ID"] ),
									IsExpanded = SqlParamHelper.GetBool( reader["Expanded"], false ),
									IsSystemGenerated = SqlParamHelper.GetBool( reader["IsSystemGenerated"], false ),
									IsTreeNode = SqlParamHelper.GetBool( reader["IsTreeNode"], false ),
									IsCollection = SqlParamHelper.GetBool( reader["IsCollection"], false ),
									CreatedDateTime = SqlParamHelper.GetDateTime( reader["CreatedTimeStamp"] ),
									ModifiedDateTime = SqlParamHelper.GetDateTime( reader["Modified_TimeStamp"] ),
								};

								// The parent is linked before the node is registered, because the
								// parent lookup and any placeholder creation both go through the
								// same dictionary.
								SetLinkNodeParent( reader, allLinkNodes, linkNode );

								allLinkNodes.Add( Tuple.Create( linkNode.NamespaceId, linkNode.Id ), linkNode );
							}
							else
							{
								// Fills a placeholder, or overwrites a node read earlier, with
								// this row's values. Description is not read from this procedure
								// in either branch.
								linkNode.Name = SqlParamHelper.GetString( reader["Name"] );
								linkNode.UiId = GetUiIdForNamespaceId( linkNode.NamespaceId );
								linkNode.Type = (TreeType)SqlParamHelper.GetShort( reader["TreeType"] );
								linkNode.IconId = SqlParamHelper.GetInt( reader["Icon_ID"] );
								linkNode.IsExpanded = SqlParamHelper.GetBool( reader["Expanded"], false );
								linkNode.IsSystemGenerated = SqlParamHelper.GetBool( reader["IsSystemGenerated"], false );
								linkNode.IsCollection = SqlParamHelper.GetBool( reader["IsCollection"], false );
								linkNode.IsTreeNode = SqlParamHelper.GetBool( reader["IsTreeNode"], false );
								linkNode.CreatedDateTime = SqlParamHelper.GetDateTime( reader["CreatedTimeStamp"] );
								linkNode.ModifiedDateTime = SqlParamHelper.GetDateTime( reader["Modified_TimeStamp"] );

								// Every row for a key links the node again. A node listed under
								// two parents therefore ends up in both Children lists, with
								// Parent set to the last one.
								SetLinkNodeParent( reader, allLinkNodes, linkNode );
							}
						}
					}
				}
			}

			// Roots are chosen by UiId, not by Parent being null. Only the collection types named
			// for each tree type become roots.
			Predicate<string> predicate = null;

			switch( treeType )
			{
				case TreeType.Hardware:
					predicate = type => type == "TelmeVan.AccessUI.SiteCollection";
					break;
				case TreeType.Global:
					predicate = type => type == "TelmeVan.AccessUI.Collections.Global.GlobalContainerCollection" ||
										type == "TelmeVan.AccessUI.Collections.Global.GlobalTriggerCollection" ||
										type == "TelmeVan.AccessUI.GlobalCabinetCollection" ||
										type == "TelmeVan.AccessUI.GlobalElevatorCollection" ||
										type == "TelmeVan.AccessUI.Collections.Global.GlobalFacilitySecurityCollection";
					break;
				case TreeType.AccessSetting:
					predicate = type => type == "TelmeVan.AccessUI.AssetCollection";
					break;
				case TreeType.DeviceDrivers:
					predicate = type => type == "TelmeVan.AccessUI.DeviceDriverCollection";
					break;
				case TreeType.NdeHardware:
					predicate = type => type == "TelmeVan.AccessUI.NdeSiteCollection" ||
										type == "TelmeVan.AccessUI.NdeHolidayCollection" ||
										type == "TelmeVan.AccessUI.NdeTimeZoneCollection";
					break;
				default:
					// For any other tree type, only nodes whose UiId came back empty from
					// GetUiIdForNamespaceId are kept. Placeholders that never got their own row
					// have a null UiId and match nothing.
					predicate = type => type == string.Empty;
					break;
			}

			var filteredLinkNodes = from allNodes in allLinkNodes.Values
									where predicate( allNodes.UiId )
									select allNodes;

			linkNodes = filteredLinkNodes.ToList();

			// Sorting a root sorts its whole subtree, because SortLinkNodeRecursively descends
			// through Children.
			foreach( var bo in linkNodes )
			{
				SortLinkNodeRecursively( bo );
			}

			if( treeType == TreeType.Global )
			{
				// Rebuilds the roots in the order container, elevator, cabinet, trigger, facility,
				// but only when the cabinet collection exists. Without it the filtered order is
				// kept. Missing collections are skipped, and the filter admits no other root
				// types, so nothing is lost in the rebuild.
				var sortedLinkNodes = new List<LinkNode>( linkNodes.Count() );

				var globalCabinetCollection = linkNodes.FirstOrDefault( a => a.UiId == "TelmeVan.AccessUI.GlobalCabinetCollection" );
				if( globalCabinetCollection != null )
				{
					var globalContainerCollection = linkNodes.FirstOrDefault( a => a.UiId == "TelmeVan.AccessUI.Collections.Global.GlobalContainerCollection" );
					if( globalContainerCollection != null )
					{
						sortedLinkNodes.Add( globalContainerCollection );
					}

					var globalDoorCollection = linkNodes.FirstOrDefault( a => a.UiId == "TelmeVan.AccessUI.GlobalElevatorCollection" );
					if( globalDoorCollection != null ) // GlobalElevatorCollection may not be available
					{
						sortedLinkNodes.Add( globalDoorCollection );
					}

					sortedLinkNodes.Add( globalCabinetCollection );

					var globalTriggerCollection = linkNodes.FirstOrDefault( a => a.UiId == "TelmeVan.AccessUI.Collections.Global.GlobalTriggerCollection" );
					if( globalTriggerCollection != null )
					{
						sortedLinkNodes.Add( globalTriggerCollection );
					}

					var globalFacilitySecurityCollection = linkNodes.FirstOrDefault( a => a.UiId == "TelmeVan.AccessUI.Collections.Global.GlobalFacilitySecurityCollection" );
					if( globalFacilitySecurityCollection != null )
					{
						sortedLinkNodes.Add( globalFacilitySecurityCollection );
					}

					linkNodes = sortedLinkNodes;
				}

				// if GlobalElevatorCollection is at index 2 => swap it with index 1
				var globalElevatorCollection = linkNodes.FirstOrDefault( a => a.UiId == "TelmeVan.AccessUI.GlobalElevatorCollection" );
				// After the rebuild the elevator collection can only sit at index 0 or 1, so this
				// swap acts only on lists that were not rebuilt. For example, [Container, Trigger,
				// Elevator] becomes [Container, Elevator, Trigger].
				if( globalElevatorCollection != null && linkNodes.Count > 2 && linkNodes[2].UiId == "TelmeVan.AccessUI.GlobalElevatorCollection" )
				{
					var a = linkNodes[ 1 ];
					linkNodes[ 1 ] = linkNodes[ 2 ];
					linkNodes[ 2 ] = a;
				}
			}
			else if( treeType == TreeType.NdeHardware )
			{
				// Fixed NDE root order: site, then holiday, then time zone. Any that are absent
				// are left out.
				var sortedLinkNodes = new List<LinkNode>( linkNodes.Count() );

				var siteCollection = linkNodes.FirstOrDefault( s => s.UiId == "TelmeVan.AccessUI.NdeSiteCollection" );
				if( siteCollection != null )
				{
					sortedLinkNodes.Add( siteCollection );
				}

				var holidayCollection = linkNodes.FirstOrDefault( s => s.UiId == "TelmeVan.AccessUI.NdeHolidayCollection" );
				if( holidayCollection != null )
				{
					sortedLinkNodes.Add( holidayCollection );
				}

				var timeZoneCollection = linkNodes.FirstOrDefault( s => s.UiId == "TelmeVan.AccessUI.NdeTimeZoneCollection" );
				if( timeZoneCollection != null )
				{
					sortedLinkNodes.Add( timeZoneCollection );
				}

				linkNodes = sortedLinkNodes;
			}

			return linkNodes;
		}

		public static List<LinkNode> GetObjects( LinkNode parent )
		{
			var children = new List<LinkNode>();

			using( var conn = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ) )
			{
				conn.Open();

				// The procedure receives the parent's UiId and Id, so the parent must already have
				// both set, as nodes from CreateTree do.
				var cmd = new SqlCommand( "ID_GroupHardwareFilterGetChildObjects", conn );
				cmd.CommandType = CommandType.StoredProcedure;

				var param = new SqlParameter( "@parentUiId", SqlDbType.NVarChar, 255 );
				param.Value = parent.UiId;
				cmd.Parameters.Add( param );

				param = new SqlParameter( "@parentNodeId", SqlDbType.SmallInt );
				param.Value = parent.Id;
				cmd.Parameters.Add( param );

				param = new SqlParameter( "@userId", SqlDbType.UniqueIdentifier );
				// Unlike CreateTree there is no override here: only the SecurityAdministrator role
				// sends DBNull.
				if( Thread.CurrentPrincipal.IsInRole( RoleName.SecurityAdministrator ) )
				{
					param.Value = DBNull.Value;
				}
				else
				{
					param.Value = ((IDIdentity)Thread.CurrentPrincipal.Identity).UserId;
				}
				cmd.Parameters.Add( param );

				using( var reader = cmd.ExecuteReader() )
				{
					while( reader.Read() )
					{
						var nodeId = SqlParamHelper.GetShort( reader["Node_ID"] );
						var nameSpaceId = SqlParamHelper.GetShort( reader["NameSpace_ID"] );

						// Unlike CreateTree, this reads Description from the row.
						var child = new LinkNode
						{
							Id = nodeId,
							NamespaceId = nameSpaceId,
							Name = SqlParamHelper.GetString( reader["Name"] ),
							Description = SqlParamHelper.GetString( reader["Description"] ),
							UiId = GetUiIdForNamespaceId( nameSpaceId ),
							Type = parent.Type,
							IconId = SqlParamHelper.GetInt( reader["Icon_ID"] ),
							IsExpanded = SqlParamHelper.GetBool( reader["Expanded"], false ),
							IsSystemGenerated = SqlParamHelper.GetBool( reader["IsSystemGenerated"], false ),
							IsCollection = SqlParamHelper.GetBool( reader["IsCollection"], false ),
							IsTreeNode = SqlParamHelper.GetBool( reader["IsTreeNode"], false ),
							CreatedDateTime = SqlParamHelper.GetDateTime( reader["CreatedTimeStamp"] ),
							ModifiedDateTime = SqlParamHelper.GetDateTime( reader["Modified_TimeStamp"] ),
							Parent = parent,
						};

						children.Add( child );
					}
				}
			}

			return children;
		}

		public static List<LinkNode> GetObjectsHWExt( LinkNode parent )
		{
			var children = new List<LinkNode>();

			using( var conn = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ) )
			{
				conn.Open();

				var cmd = new SqlCommand( "ID_GroupHardwareFilterGetChildObjectsExt", conn );
				cmd.CommandType = CommandType.StoredProcedure;

				var param = new SqlParameter( "@parentUiId", SqlDbType.NVarChar, 255 );
				param.Value = parent.UiId;
				cmd.Parameters.Add( param );

				param = new SqlParameter( "@parentNodeId", SqlDbType.SmallInt );
				param.Value = parent.Id;
				cmd.Parameters.Add( param );

				param = new SqlParameter( "@userId", SqlDbType.UniqueIdentifier );
				if( Thread.CurrentPrincipal.IsInRole( RoleName.SecurityAdministrator ) )
				{
					param.Value = DBNull.Value;
				}
				else
				{
					param.Value = ((IDIdentity)Thread.CurrentPrincipal.Identity).UserId;
				}
				cmd.Parameters.Add( param );

				using( var reader = cmd.ExecuteReader() )
				{
					// Filters the reader's schema table, which has one row per result column, on
					// ColumnName = 'IsGlobal'. A count above zero means the column exists.
					var isGlobalColumnPresent = new DataView( reader.GetSchemaTable(), "ColumnName='IsGlobal'", "", DataViewRowState.CurrentRows ).Count > 0;

					// GetOrdinal throws IndexOutOfRangeException if any of these columns is
					// missing, so the procedure must return every one of them.
					var nodeIdOrdinal = reader.GetOrdinal("Node_ID");
					var namespaceIdOrdinal = reader.GetOrdinal("NameSpace_ID");
					var nameOrdinal = reader.GetOrdinal("Name");
					var iconIdOrdinal = reader.GetOrdinal("Icon_ID");
					var expandedOrdinal = reader.GetOrdinal("Expanded");
					var isSystemGeneratedOrdinal = reader.GetOrdinal("IsSystemGenerated");
					var isCollectionOrdinal = reader.GetOrdinal("IsCollection");
					var isTreeNodeOrdinal = reader.GetOrdinal("IsTreeNode");
					var createdTimeStampOrdinal = reader.GetOrdinal("CreatedTimeStamp");
					var modifiedTimeStampOrdinal = reader.GetOrdinal("Modified_TimeStamp");
					var descriptionOrdinal = reader.GetOrdinal("Description");
					// -1 is only a placeholder. It is never used to index the reader, because the
					// && on the IsGlobal assignment short-circuits when the column is absent.
					var isGlobalOrdinal = isGlobalColumnPresent ? reader.GetOrdinal("IsGlobal") : -1;

					while( reader.Read() )
					{
						var nodeId = SqlParamHelper.GetShort(reader[nodeIdOrdinal]);
						var nameSpaceId = SqlParamHelper.GetShort(reader[namespaceIdOrdinal]);

						var child = new LinkNode
						{
							Id = nodeId,
							NamespaceId = nameSpaceId,
							Name = SqlParamHelper.GetString(reader[nameOrdinal]),
							UiId = GetUiIdForNamespaceId(nameSpaceId),
							Type = parent.Type,
							IconId = SqlParamHelper.GetInt(reader[iconIdOrdinal]),
							IsExpanded = SqlParamHelper.GetBool(reader[expandedOrdinal], false),
							IsSystemGenerated = SqlParamHelper.GetBool(reader[isSystemGeneratedOrdinal], false),
							IsCollection = SqlParamHelper.GetBool(reader[isCollectionOrdinal], false),
							IsTreeNode = SqlParamHelper.GetBool(reader[isTreeNodeOrdinal], false),
							CreatedDateTime = SqlParamHelper.GetDateTime(reader[createdTimeStampOrdinal]),
							ModifiedDateTime = SqlParamHelper.GetDateTime(reader[modifiedTimeStampOrdinal]),
							Description = SqlParamHelper.GetString(reader[descriptionOrdinal]),
							Parent = parent,
						};
						// With the column present, a DBNull or false value gives false. Without
						// the column, the result is false and no read is attempted.
						child.IsGlobalProp = isGlobalColumnPresent && SqlParamHelper.GetBool(reader[isGlobalOrdinal], false);
						children.Add(child);
					}
				}
			}

			return children;
		}

		public void UpdateSecurity( GroupHardwareSecurity groupSecurity, GroupHardwareSecurityModifyType modifyType )
		{
			using( var conn = new SqlConnection( AppContext.One.Settings.SystemDBConnStr ) )
			{
				var cmd = new SqlCommand( "ID_UserGroupUpdatePermission", conn );
				cmd.CommandType = CommandType.StoredProcedure;

				var param = new SqlParameter( "@treeType", SqlDbType.SmallInt );
				// Convert.ToInt16 throws OverflowException if an enum value falls outside the
				// short range; the same holds for modifyType.
				SqlParamHelper.SetShort( param, Convert.ToInt16( this.Type ) );
				cmd.Parameters.Add( param );

				param = new SqlParameter( "@uiId", SqlDbType.NVarChar, 255 );
				SqlParamHelper.SetString( param, this.UiId );
				cmd.Parameters.Add( param );

				param = new SqlParameter( "@databaseId", SqlDbType.SmallInt );
				SqlParamHelper.SetShort( param, this.Id );
				cmd.Parameters.Add( param );

				param = new SqlParameter( "@groupId", SqlDbType.SmallInt );
				SqlParamHelper.SetShort( param, (short)groupSecurity.GroupId );
				cmd.Parameters.Add( param );

				param = new SqlParameter( "@view", SqlDbType.Bit );
				SqlParamHelper.SetBool( param, groupSecurity.HasViewPermission );
				cmd.Parameters.Add( param );

				param = new SqlParameter( "@viewActions", SqlDbType.Bit );
				SqlParamHelper.SetBool( param, groupSecurity.HasViewActionsPermission );
				cmd.Parameters.Add( param );

				param = new SqlParameter( "@addEdit", SqlDbType.Bit );
				SqlParamHelper.SetBool( param, groupSecurity.HasAddPermission );
				cmd.Parameters.Add( param );

				param = new SqlParameter( "@delete", SqlDbType.Bit );
				SqlParamHelper.SetBool( param, groupSecurity.HasDeletePermission );
				cmd.Parameters.Add( param );

				param = new SqlParameter( "@inherited", SqlDbType.Bit );
				SqlParamHelper.SetBool( param, groupSecurity.IsInherited );
				cmd.Parameters.Add( param );

				param = new SqlParameter( "@saveType", SqlDbType.SmallInt );
				SqlParamHelper.SetShort( param, Convert.ToInt16( modifyType ) );
				cmd.Parameters.Add( param );

				// The connection is opened only after every parameter is built, so it is held just
				// for the single ExecuteNonQuery.
				conn.Open();
				cmd.ExecuteNonQuery();
			}
		}

		public void DeleteSecurity()
		{
			using( var context = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
			{
				// The inner join to Groups means that filter rows whose Group_ID matches no group
				// are not selected and remain in the table.
				var filtersToDelete = from groups in context.Groups
										   join groupHardwareFilters in context.GroupFilterHardwares on groups.group_id equals groupHardwareFilters.Group_ID
										   where groupHardwareFilters.NameSpace_ID == this.NamespaceId && groupHardwareFilters.Database_ID == this.Id
										   select groupHardwareFilters;
				context.GroupFilterHardwares.DeleteAllOnSubmit( filtersToDelete.AsEnumerable() );

				context.SubmitChanges();
			}
		}

		public static bool IsGlobal( LinkNode linkNode )
		{
			bool isGlobalGroup = false;

			using( var context = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
			{
				isGlobalGroup = context.ID_GlobalGroupIsGlobal( linkNode.Id, linkNode.NamespaceId ).First().IsGlobalGroup.GetValueOrDefault();
			}

			return isGlobalGroup;
		}

		public static bool DoChildObjectsHavePermissionDenied( LinkNode linkNode )
		{
			bool childObjectsHavePermissionDenied = false;

			if (! Thread.CurrentPrincipal.IsInRole( RoleName.SecurityAdministrator ) )
			{
				using( var context = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
				{
					var identity = ( (IDIdentity)Thread.CurrentPrincipal.Identity ).UserId;
					childObjectsHavePermissionDenied = context.ID_GroupHardwareFilterChildObjectPermission((short)linkNode.Type, linkNode.UiId, linkNode.Id, identity).First().GroupHardwareFilterChildObjectPermission.GetValueOrDefault();
				}
			}
			return childObjectsHavePermissionDenied;
		}

		private static void SortLinkNodeRecursively( LinkNode linkNode )
		{
			if( linkNode.Children.Count == 0 )
			{
				return;
			}

			// First sort the list by CreatedDateTime, and then subsort by Id (object number)
			linkNode.Children = linkNode.Children.OrderBy( x => x.CreatedDateTime ).ThenBy( x => x.Id ).ToList();

			SortLinkNodeChildren( linkNode );

			foreach( var node in linkNode.Children )
			{
				SortLinkNodeRecursively( node );
			}
		}

		private static void SortLinkNodeChildren( LinkNode linkNode )
		{
			if( linkNode.Children.Count <= 0 )
			{
				return;
			}

			if( linkNode.UiId == "TelmeVan.AccessUI.SCP" )
			{
				var sortedChildren = new List<LinkNode>();

				var sioCollectionNode = linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.SIOCollection" );
				var msPointCollectionNode = linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.MonitorPointCollection" );
				var mpgCollectionNode = linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.MPGCollection" );
				var cpCollectionNode = linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.ControlPointCollection" );
				var doorCollectionNode = linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.DoorCollection" );
				var elevatorCollectionNode = linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.ElevatorCollection" );
				var actionCollectionNode = linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.SCPActionCollection" );
				var procedureCollectionNode = linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.SCPProcedureCollection" );
				var triggerCollectionNode = linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.SCPTriggerCollection" );
				var readerCollectionNode = linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.RalvariaReaderCollection" );

				if( sioCollectionNode != null )
				{
					sortedChildren.Add( sioCollectionNode );
				}

				if( msPointCollectionNode != null )
				{
					sortedChildren.Add( msPointCollectionNode );
				}

				if( mpgCollectionNode != null )
				{
					sortedChildren.Add( mpgCollectionNode );
				}
				if( cpCollectionNode != null )
				{
					sortedChildren.Add( cpCollectionNode );
				}

				if( doorCollectionNode != null )
				{
					sortedChildren.Add( doorCollectionNode );
				}

				if( elevatorCollectionNode != null )
				{
					sortedChildren.Add( elevatorCollectionNode );
				}

				// The reader collection is kept only when GetScpType reports TEL for this SCP's
				// Id. On any other type, including the SCP_2 default, it is removed from the tree.
				if( readerCollectionNode != null && GetScpType( linkNode.Id ) == ScpType.TEL )
				{
					sortedChildren.Add( readerCollectionNode );
				}

				if( actionCollectionNode != null )
				{
					sortedChildren.Add( actionCollectionNode );
				}

				if( procedureCollectionNode != null )
				{
					sortedChildren.Add( procedureCollectionNode );
				}

				if( triggerCollectionNode != null )
				{
					sortedChildren.Add( triggerCollectionNode );
				}

				// Clear and AddRange work on the same list object, so anything holding this
				// Children list sees the new order.
				linkNode.Children.Clear();
				linkNode.Children.AddRange( sortedChildren );

				return;
			}

			if( linkNode.UiId == "TelmeVan.AccessUI.SIO" )
			{
				var sortedChildren = new List<LinkNode>();

				var inputCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.InputCollection" );

				var outputCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.OutputCollection" );

				var readerCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.ReaderCollection" );

				if( inputCollection != null )
				{
					sortedChildren.Add( inputCollection );
				}

				if( outputCollection != null )
				{
					sortedChildren.Add( outputCollection );
				}

				if( readerCollection != null )
				{
					sortedChildren.Add( readerCollection );
				}

				var sioLanneDex = linkNode.Children.FirstOrDefault(
					child => child.UiId == "TelmeVan.AccessUI.SIOLanneDexCollection" );

				if( sioLanneDex != null )
				{
					sortedChildren.Add( sioLanneDex );
				}

				linkNode.Children.Clear();
				linkNode.Children.AddRange( sortedChildren );

				return;
			}

			if( linkNode.UiId == "TelmeVan.AccessUI.Collections.Global.GlobalContainerCollection" )
			{
				var sortedChildren = new List<LinkNode>();

				// These lookups use SingleOrDefault, so two children with the same UiId here throw
				// InvalidOperationException instead of keeping the first.
				var globalAccessCollection =
					linkNode.Children.SingleOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.Collections.Global.AccessGroupGlobalCollection" );

				var monitorPointCollection =
					linkNode.Children.SingleOrDefault(
						child =>
						child.UiId == "TelmeVan.AccessUI.Collections.Global.MonitorPointGlobalCollection" );

				var alarmPointCollection =
					linkNode.Children.SingleOrDefault(
						child =>
						child.UiId == "TelmeVan.AccessUI.Collections.Global.AlarmPointGroupCollection" );

				var controlPointCollection =
					linkNode.Children.SingleOrDefault(
						child =>
						child.UiId == "TelmeVan.AccessUI.Collections.Global.ControlPointGlobalCollection" );

				var doorCollection =
					linkNode.Children.SingleOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.Collections.Global.DoorGroupCollection" );

				var elevatorCollection =
					linkNode.Children.SingleOrDefault(
						child =>
						child.UiId == "TelmeVan.AccessUI.Collections.Global.ElevatorGroupCollection" );

				if( globalAccessCollection != null )
				{
					sortedChildren.Add( globalAccessCollection );
				}

				if( monitorPointCollection != null )
				{
					sortedChildren.Add( monitorPointCollection );
				}

				if( alarmPointCollection != null )
				{
					sortedChildren.Add( alarmPointCollection );
				}

				if( controlPointCollection != null )
				{
					sortedChildren.Add( controlPointCollection );
				}

				if( doorCollection != null )
				{
					sortedChildren.Add( doorCollection );
				}

				if( elevatorCollection != null )
				{
					sortedChildren.Add( elevatorCollection );
				}

				linkNode.Children.Clear();
				linkNode.Children.AddRange( sortedChildren );

				return;
			}

			if( linkNode.UiId == "TelmeVan.AccessUI.Collections.Global.GlobalTriggerCollection" )
			{
				var sortedChildren = new List<LinkNode>();

				var triggerCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.Collections.Global.TriggerCollection" );

				var triggerProcedureCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.Collections.Global.TriggerProcedureCollection" );

				var triggerActionGroupCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.Collections.Global.TriggerActionGroupCollection" );

				var triggerActionCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.Collections.Global.TriggerActionCollection" );

				if( triggerCollection != null )
				{
					sortedChildren.Add( triggerCollection );
				}

				if( triggerProcedureCollection != null )
				{
					sortedChildren.Add( triggerProcedureCollection );
				}

				if( triggerActionGroupCollection != null )
				{
					sortedChildren.Add( triggerActionGroupCollection );
				}

				if( triggerActionCollection != null )
				{
					sortedChildren.Add( triggerActionCollection );
				}

				linkNode.Children.Clear();
				linkNode.Children.AddRange( sortedChildren );

				return;
			}

			if( linkNode.UiId == "TelmeVan.AccessUI.GlobalElevatorCollection" )
			{
				var sortedChildren = new List<LinkNode>();

				var elevatorFloorCollection = linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.ElevatorFloorCollection" );
				var elevatorFloorsGroupCollection = linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.Collections.Global.ElevatorFloorsGroupCollection" );

				if( elevatorFloorCollection != null )
				{
					sortedChildren.Add( elevatorFloorCollection );
				}
				if( elevatorFloorsGroupCollection != null )
				{
					sortedChildren.Add( elevatorFloorsGroupCollection );
				}

				linkNode.Children.Clear();
				linkNode.Children.AddRange( sortedChildren );

				return;
			}

			if( linkNode.UiId == "TelmeVan.AccessUI.AssetCollection" )
			{
				var sortedChildren = new List<LinkNode>();

				var accessAreaCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.AccessAreaCollection" );
				var alarmAckSavedResponseCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.AlarmAckSavedResponseCollection" );
				var alarmAckInstructionCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.AlarmAckInstructionCollection" );
				var alarmAckPriorityCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.AlarmAckPriorityCollection" );
				var alarmAckTriggerCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.AlarmAckTriggerCollection" );
				var photoRecallCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.PhotoRecallCollection" );
				var timeZoneCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.TimeZoneCollection" );
				var holidayCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.HolidayCollection" );
				var cardFormatCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.CardFormatCollection" );
				var mapCollection =
					linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.MapCollection" );
				var indicatorIconCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.IndicatorIconCollection" );
				var iconCollection =
					linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.IconCollection" );
				var cardDatabaseCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.CardDatabaseCollection" );
				var dstCollection =
					linkNode.Children.FirstOrDefault( child => child.UiId == "TelmeVan.AccessUI.DSTCollection" );
				var userLevelCollection =
					linkNode.Children.FirstOrDefault(
						child => child.UiId == "TelmeVan.AccessUI.UserLevelCollection" );

				if( accessAreaCollection != null )
				{
					sortedChildren.Add( accessAreaCollection );
				}

				if( alarmAckSavedResponseCollection != null )
				{
					sortedChildren.Add( alarmAckSavedResponseCollection );
				}
				if( alarmAckInstructionCollection != null )
				{
					sortedChildren.Add( alarmAckInstructionCollection );
				}
				if( alarmAckPriorityCollection != null )
				{
					sortedChildren.Add( alarmAckPriorityCollection );
				}
				if( alarmAckTriggerCollection != null )
				{
					sortedChildren.Add( alarmAckTriggerCollection );
				}

				if( photoRecallCollection != null )
				{
					sortedChildren.Add( photoRecallCollection );
				}

				if( timeZoneCollection != null )
				{
					sortedChildren.Add( timeZoneCollection );
				}

				if( holidayCollection != null )
				{
					sortedChildren.Add( holidayCollection );
				}

				if( cardFormatCollection != null )
				{
					sortedChildren.Add( cardFormatCollection );
				}

				if( mapCollection != null )
				{
					sortedChildren.Add( mapCollection );
				}

				if( indicatorIconCollection != null )
				{
					sortedChildren.Add( indicatorIconCollection );
				}

				if( iconCollection != null )
				{
					sortedChildren.Add( iconCollection );
				}

				if( cardDatabaseCollection != null )
				{
					sortedChildren.Add( cardDatabaseCollection );
				}
				if( dstCollection != null )
				{
					sortedChildren.Add( dstCollection );
				}
				if( userLevelCollection != null )
				{
					sortedChildren.Add( userLevelCollection );
				}

				linkNode.Children.Clear();
				linkNode.Children.AddRange( sortedChildren );

				return;
			}

			if( linkNode.UiId == "TelmeVan.AccessUI.Collections.Global.GlobalFacilitySecurityCollection" )
			{
				var sortedChildren = new List<LinkNode>();

				// Only the building collection is kept; every other child of the facility
				// container is removed from the tree.
				var building =
					linkNode.Children.SingleOrDefault(
						child =>
						child.UiId == "TelmeVan.AccessUI.Collections.Global.BuildingCollection" );

				if( building != null )
				{
					sortedChildren.Add( building );
				}

				linkNode.Children.Clear();
				linkNode.Children.AddRange( sortedChildren );

				return;
			}
		}

		private static List<SCP> GetAllScps()
		{
			using( var context = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
			{
				return context.SCPs.ToList();
			}
		}

		private static ScpType GetScpType( short linkNodeId )
		{
			var scpType = ScpType.SCP_2;
			var scp = CacheGetAllScps.Get().FirstOrDefault( s => s.SCP_ID == linkNodeId );
			if( scp != null )
			{
				if( scp.SCPType_ID.HasValue )
				{
					scpType = (ScpType)scp.SCPType_ID.Value;
				}
			}

			return scpType;
		}

		[Localizable( false )]
		private static string GetUiIdForNamespaceId( short namespaceId )
		{
			var uiId = string.Empty;

			switch( namespaceId )
			{
				case NameSpace.AccessArea:
					uiId = "TelmeVan.AccessUI.AccessArea";
					break;
				case NameSpace.AccessAreaCollection:
					uiId = "TelmeVan.AccessUI.AccessAreaCollection";
					break;
				case NameSpace.Acr:
					uiId = "TelmeVan.AccessUI.ACR";
					break;
				case NameSpace.AcrCollection:
					uiId = "TelmeVan.AccessUI.ACRCollection";
					break;
				case NameSpace.AlarmAckInstruction:
					uiId = "TelmeVan.AccessUI.AlarmAckInstruction";
					break;
				case NameSpace.AlarmAckInstructionCollection:
					uiId = "TelmeVan.AccessUI.AlarmAckInstructionCollection";
					break;
				case NameSpace.AlarmAckPriority:
					uiId = "TelmeVan.AccessUI.AlarmAckPriority";
					break;
				case NameSpace.AlarmAckPriorityCollection:
					uiId = "TelmeVan.AccessUI.AlarmAckPriorityCollection";
					break;
				case NameSpace.AlarmAckSavedResponse:
					uiId = "TelmeVan.AccessUI.AlarmAckSavedResponse";
					break;
				case NameSpace.AlarmAckSavedResponseCollection:
					uiId = "TelmeVan.AccessUI.AlarmAckSavedResponseCollection";
					break;
				case NameSpace.AlarmAckTrigger:
					uiId = "TelmeVan.AccessUI.AlarmAckTrigger";
					break;
				case NameSpace.AlarmAckTriggerCollection:
					uiId = "TelmeVan.AccessUI.AlarmAckTriggerCollection";
					break;
				case NameSpace.AssetCollection:
					uiId = "TelmeVan.AccessUI.AssetCollection";
					break;
				case NameSpace.Camera:
					uiId = "TelmeVan.AccessUI.Camera";
					break;
				case NameSpace.CameraCollection:
					uiId = "TelmeVan.AccessUI.CameraCollection";
					break;
				case NameSpace.CardCollection:
					uiId = "TelmeVan.AccessUI.CardCollection";
					break;
				case NameSpace.CardDatabase:
					uiId = "TelmeVan.AccessUI.CardDatabase";
					break;
				case NameSpace.CardDatabaseCollection:
					uiId = "TelmeVan.AccessUI.CardDatabaseCollection";
					break;
				case NameSpace.CardFormat:
					uiId = "TelmeVan.AccessUI.CardFormat";
					break;
				case NameSpace.CardFormatCollection:
					uiId = "TelmeVan.AccessUI.CardFormatCollection";
					break;
				case NameSpace.Channel:
					uiId = "TelmeVan.AccessUI.Channel";
					break;
				case NameSpace.ChannelCollection:
					uiId = "TelmeVan.AccessUI.ChannelCollection";
					break;
				case NameSpace.GlobalAccessCollection:
					uiId = "TelmeVan.AccessUI.Collections.Global.AccessGroupGlobalCollection";
					break;
				case NameSpace.GlobalControlPointCollection:
					uiId = "TelmeVan.AccessUI.Collections.Global.ControlPointGlobalCollection";
					break;
				case NameSpace.GlobalDoorCollection:
					uiId = "TelmeVan.AccessUI.Collections.Global.DoorGroupCollection";
					break;
				case NameSpace.GlobalElevatorCollection:
					uiId = "TelmeVan.AccessUI.Collections.Global.ElevatorGroupCollection";
					break;
				case NameSpace.GlobalContainerCollection:
					uiId = "TelmeVan.AccessUI.Collections.Global.GlobalContainerCollection";
					break;
				case NameSpace.GlobalTriggerCollection:
					uiId = "TelmeVan.AccessUI.Collections.Global.GlobalTriggerCollection";
					break;
				case NameSpace.GlobalMpCollection:
					uiId = "TelmeVan.AccessUI.Collections.Global.MonitorPointGlobalCollection";
					break;
				case NameSpace.GlobalMpgCollection:
					uiId = "TelmeVan.AccessUI.Collections.Global.MonitorPointGlobalGroupCollection";
					break;
				case NameSpace.GlobalTriggerActionCollection:
					uiId = "TelmeVan.AccessUI.Collections.Global.TriggerActionCollection";
					break;
				case NameSpace.GlobalTriggerActionGroupCollection:
					uiId = "TelmeVan.AccessUI.Collections.Global.TriggerActionGroupCollection";
					break;
				case NameSpace.GlobalTriggerCollectionTrigger:
					uiId = "TelmeVan.AccessUI.Collections.Global.TriggerCollection";
					break;
				case NameSpace.GlobalTriggerProcedureCollection:
					uiId = "TelmeVan.AccessUI.Collections.Global.TriggerProcedureCollection";
					break;
				case NameSpace.AlarmPointGroup:
					uiId = "TelmeVan.AccessUI.Collections.Global.AlarmPointGroupCollection";
					break;
				// Note the cross-mapping: the Elevator namespace yields the global elevator
				// collection UiId that CreateTree's Global filter looks for, while elevator
				// setting objects come from ElevatorSetting.
				case NameSpace.Elevator:
					uiId = "TelmeVan.AccessUI.GlobalElevatorCollection";
					break;
				case NameSpace.ElevatorFloorGroup:
					uiId = "TelmeVan.AccessUI.Collections.Global.ElevatorFloorsGroupCollection";
					break;
				case NameSpace.ControlPoint:
					uiId = "TelmeVan.AccessUI.ControlPoint";
					break;
				case NameSpace.ControlPointCollection:
					uiId = "TelmeVan.AccessUI.ControlPointCollection";
					break;
				case NameSpace.Door:
					uiId = "TelmeVan.AccessUI.Door";
					break;
				case NameSpace.DoorCollection:
					uiId = "TelmeVan.AccessUI.DoorCollection";
					break;
				case NameSpace.Dst:
					uiId = "TelmeVan.AccessUI.DST";
					break;
				case NameSpace.DstCollection:
					uiId = "TelmeVan.AccessUI.DSTCollection";
					break;
				case NameSpace.ElevatorSetting:
					uiId = "TelmeVan.AccessUI.Elevator";
					break;
				case NameSpace.ElevatorSettingCollection:
					uiId = "TelmeVan.AccessUI.ElevatorCollection";
					break;
				case NameSpace.Holiday:
					uiId = "TelmeVan.AccessUI.Holiday";
					break;
				case NameSpace.HolidayCollection:
					uiId = "TelmeVan.AccessUI.HolidayCollection";
					break;
				case NameSpace.Icon:
					uiId = "TelmeVan.AccessUI.Icon";
					break;
				case NameSpace.IconCollection:
					uiId = "TelmeVan.AccessUI.IconCollection";
					break;
				case NameSpace.Input:
					uiId = "TelmeVan.AccessUI.Input";
					break;
				case NameSpace.InputCollection:
					uiId = "TelmeVan.AccessUI.InputCollection";
					break;
				case NameSpace.Map:
					uiId = "TelmeVan.AccessUI.Map";
					break;
				case NameSpace.MapCollection:
					uiId = "TelmeVan.AccessUI.MapCollection";
					break;
				case NameSpace.MapIcon:
					uiId = "TelmeVan.AccessUI.MapIcon";
					break;
				case NameSpace.MapIconCollection:
					uiId = "TelmeVan.AccessUI.MapIconCollection";
					break;
				case NameSpace.MonitorPoint:
					uiId = "TelmeVan.AccessUI.MonitorPoint";
					break;
				case NameSpace.MonitorPointCollection:
					uiId = "TelmeVan.AccessUI.MonitorPointCollection";
					break;
				case NameSpace.Mpg:
					uiId = "TelmeVan.AccessUI.MPG";
					break;
				case NameSpace.MpgCollection:
					uiId = "TelmeVan.AccessUI.MPGCollection";
					break;
				case NameSpace.Nvr:
					uiId = "TelmeVan.AccessUI.NVR";
					break;
				case NameSpace.NvrCollection:
					uiId = "TelmeVan.AccessUI.NVRCollection";
					break;
				case NameSpace.GlobalAccess:
					uiId = "TelmeVan.AccessUI.Objects.Global.AccessGroupGlobal";
					break;
				case NameSpace.GlobalControlPoint:
					uiId = "TelmeVan.AccessUI.Objects.Global.ControlPointGlobal";
					break;
				case NameSpace.GlobalDoor:
					uiId = "TelmeVan.AccessUI.Objects.Global.DoorGroup";
					break;
				case NameSpace.GlobalElevator:
					uiId = "TelmeVan.AccessUI.Objects.Global.ElevatorGroup";
					break;
				case NameSpace.GlobalTrigger:
					uiId = "TelmeVan.AccessUI.Objects.Global.Trigger";
					break;
				case NameSpace.GlobalTriggerAction:
					uiId = "TelmeVan.AccessUI.Objects.Global.TriggerAction";
					break;
				case NameSpace.GlobalTriggerActionGroup:
					uiId = "TelmeVan.AccessUI.Objects.Global.TriggerActionGroup";
					break;
				case NameSpace.GlobalTriggerProcedure:
					uiId = "TelmeVan.AccessUI.Objects.Global.TriggerProcedure";
					break;
				case NameSpace.GlobalMp:
					uiId = "TelmeVan.AccessUI.Objects.Global.MonitorPointGlobal";
					break;
				case NameSpace.GlobalMpg:
					uiId = "TelmeVan.AccessUI.Objects.Global.MonitorPointGlobalGroup";
					break;
				case NameSpace.GlobalAlarmPoint:
					uiId = "TelmeVan.AccessUI.Objects.Global.AlarmPointGroup";
					break;
				case NameSpace.Output:
					uiId = "TelmeVan.AccessUI.Output";
					break;
				case NameSpace.OutputCollection:
					uiId = "TelmeVan.AccessUI.OutputCollection";
					break;
				case NameSpace.PhotoRecallCollection:
					uiId = "TelmeVan.AccessUI.PhotoRecallCollection";
					break;
				case NameSpace.PhotoRecallConfiguration:
					uiId = "TelmeVan.AccessUI.PhotoRecallConfiguration";
					break;
				case NameSpace.Reader:
					uiId = "TelmeVan.AccessUI.Reader";
					break;
				case NameSpace.ReaderCollection:
					uiId = "TelmeVan.AccessUI.ReaderCollection";
					break;
				case NameSpace.Scp:
					uiId = "TelmeVan.AccessUI.SCP";
					break;
				case NameSpace.ScpAction:
					uiId = "TelmeVan.AccessUI.SCPAction";
					break;
				case NameSpace.ScpActionCollection:
					uiId = "TelmeVan.AccessUI.SCPActionCollection";
					break;
				case NameSpace.ScpActionGroup:
					uiId = "TelmeVan.AccessUI.SCPActionGroup";
					break;
				case NameSpace.ScpActionGroupAction:
					uiId = "TelmeVan.AccessUI.SCPActionGroupAction";
					break;
				case NameSpace.ScpActionGroupActionCollection:
					uiId = "TelmeVan.AccessUI.SCPActionGroupActionCollection";
					break;
				case NameSpace.ScpActionGroupCollection:
					uiId = "TelmeVan.AccessUI.SCPActionGroupCollection";
					break;
				case NameSpace.ScpCollection:
					uiId = "TelmeVan.AccessUI.SCPCollection";
					break;
				case NameSpace.ScpProcedure:
					uiId = "TelmeVan.AccessUI.SCPProcedure";
					break;
				case NameSpace.ScpProcedureCollection:
					uiId = "TelmeVan.AccessUI.SCPProcedureCollection";
					break;
				case NameSpace.ScpTrigger:
					uiId = "TelmeVan.AccessUI.SCPTrigger";
					break;
				case NameSpace.ScpTriggerCollection:
					uiId = "TelmeVan.AccessUI.SCPTriggerCollection";
					break;
				case NameSpace.Sio:
					uiId = "TelmeVan.AccessUI.SIO";
					break;
				case NameSpace.SioCollection:
					uiId = "TelmeVan.AccessUI.SIOCollection";
					break;
				case NameSpace.Site:
					uiId = "TelmeVan.AccessUI.Site";
					break;
				case NameSpace.SiteCollection:
					uiId = "TelmeVan.AccessUI.SiteCollection";
					break;
				case NameSpace.TimeInterval:
					uiId = "TelmeVan.AccessUI.TimeInterval";
					break;
				case NameSpace.TimeIntervalCollection:
					uiId = "TelmeVan.AccessUI.TimeIntervalCollection";
					break;
				case NameSpace.TimeZoneSetting:
					uiId = "TelmeVan.AccessUI.TimeZone";
					break;
				case NameSpace.TimeZoneSettingCollection:
					uiId = "TelmeVan.AccessUI.TimeZoneCollection";
					break;
				case NameSpace.UserLevel:
					uiId = "TelmeVan.AccessUI.UserLevel";
					break;
				case NameSpace.UserLevelCollection:
					uiId = "TelmeVan.AccessUI.UserLevelCollection";
					break;
				case NameSpace.Vgrid:
					uiId = "TelmeVan.AccessUI.VGrid";
					break;
				case NameSpace.VgridCollection:
					uiId = "TelmeVan.AccessUI.VGridCollection";
					break;
				case NameSpace.ElevatorFloor:
					uiId = "TelmeVan.AccessUI.ElevatorFloor";
					break;
				case NameSpace.GlobalCabinetCollection:
					uiId = "TelmeVan.AccessUI.GlobalCabinetCollection";
					break;
				case NameSpace.GlobalCabinet:
					uiId = "TelmeVan.AccessUI.Collections.Global.CabinetCollection";
					break;
				case NameSpace.Cabinet:
					uiId = "TelmeVan.AccessUI.Objects.Cabinet";
					break;
				case NameSpace.IndicatorIconCollection:
					uiId = "TelmeVan.AccessUI.IndicatorIconCollection";
					break;
				case NameSpace.IndicatorIcon:
					uiId = "TelmeVan.AccessUI.IndicatorIcon";
					break;
				case NameSpace.DeviceDriverCollection:
					uiId = "TelmeVan.AccessUI.DeviceDriverCollection";
					break;
				case NameSpace.ElevatorFloorCollection:
					uiId = "TelmeVan.AccessUI.ElevatorFloorCollection";
					break;
				case NameSpace.RalvariaReaderCollection:
					uiId = "TelmeVan.AccessUI.RalvariaReaderCollection";
					break;
				case NameSpace.NDE_Site_Collection:
					uiId = "TelmeVan.AccessUI.NdeSiteCollection";
					break;
				case NameSpace.NDE_Site:
					uiId = "TelmeVan.AccessUI.NdeSite";
					break;
				case NameSpace.NDE_Lock_Collection:
					uiId = "TelmeVan.AccessUI.NdeLockCollection";
					break;
				case NameSpace.NDE_Lock:
					uiId = "TelmeVan.AccessUI.NdeLock";
					break;
				case NameSpace.NDE_Holiday_Collection:
					uiId = "TelmeVan.AccessUI.NdeHolidayCollection";
					break;
				case NameSpace.NDE_Holiday:
					uiId = "TelmeVan.AccessUI.NdeHoliday";
					break;
				case NameSpace.NDE_TimeZone_Collection:
					uiId = "TelmeVan.AccessUI.NdeTimeZoneCollection";
					break;
				case NameSpace.NDE_TimeZone:
					uiId = "TelmeVan.AccessUI.NdeTimeZone ";
					break;
				case NameSpace.SIOLanneDex_Collection:
					uiId = "TelmeVan.AccessUI.SIOLanneDexCollection";
					break;
				case NameSpace.GlobalFacilityTree_Building_Collection:
					uiId = "TelmeVan.AccessUI.Collections.Global.BuildingCollection";
					break;
				case NameSpace.GlobalFacilityTree_Facility_Collection:
					uiId = "TelmeVan.AccessUI.Collections.Global.GlobalFacilitySecurityCollection";
					break;
				case NameSpace.GateWayCollection:
					uiId = "TelmeVan.AccessUI.GatewayCollection";
					break;
				case NameSpace.Gateway:
					uiId = "TelmeVan.AccessUI.Gateway";
					break;
				case NameSpace.BleLockCollection:
					uiId = "TelmeVan.AccessUI.BleLockCollection";
					break;
				case NameSpace.EngageLockCollectionNde:
					uiId = "TelmeVan.AccessUI.LinkedEngageLockNde";
					break;
				case NameSpace.EngageLockCollectionNde_Collection:
					uiId = "TelmeVan.AccessUI.UnlinkedEngageLockNde";
					break;
				case NameSpace.EngageLockCollectionSc:
					uiId = "TelmeVan.AccessUI.LinkedEngageLockSc";
					break;
				case NameSpace.ElevatorFloorGroup_Collection:
					uiId = "TelmeVan.AccessUI.Objects.Global.ElevatorFloorGroup";
					break;
				case NameSpace.RalvariaReader:
					uiId = "TelmeVan.AccessUI.RalvariaReader";
					break;
				case NameSpace.UnlinkedEngageLockSc:
					uiId = "TelmeVan.AccessUI.UnlinkedEngageLockSc";
					break;
				case NameSpace.ResidentDoorLockCollectionLe:
					uiId = "TelmeVan.AccessUI.LinkedEngageLockLe";
					break;
				case NameSpace.ResidentDoorLockCollectionLe_Collection:
					uiId = "TelmeVan.AccessUI.UnlinkedEngageLockLe";
					break;
				case NameSpace.ResidentDoorCollection:
					uiId = "TelmeVan.AccessUI.ResidentDoorCollection";
					break;
				case NameSpace.ResidentDoor:
					uiId = "TelmeVan.AccessUI.ResidentDoor";
					break;
				case NameSpace.GlobalFacilityTree_Building:
					uiId = "TelmeVan.AccessUI.Objects.Global.Building";
					break;
				case NameSpace.ResidentDoorGroup:
					uiId = "TelmeVan.AccessUI.Objects.Global.ResidentDoorGroup";
					break;
				case NameSpace.ResidentDoorGroupCollection:
					uiId = "TelmeVan.AccessUI.Collections.Global.ResidentDoorGroupCollection";
					break;
				case NameSpace.ResidentDoorLockCollectionRmru:
					uiId = "TelmeVan.AccessUI.EngageRmruLock";
					break;
				case NameSpace.ResidentDoorLockCollectionRmru_Collection:
					uiId = "TelmeVan.AccessUI.LinkedEngageLockRmru";
					break;
				case NameSpace.EngageLockCollectionRmru:
					uiId = "TelmeVan.AccessUI.UnlinkedEngageLockRmru";
					break;
				case NameSpace.EngageLockCollectionCte:
					uiId = "TelmeVan.AccessUI.LinkedEngageLockCte";
					break;
				case NameSpace.EngageLockCollectionCte_Collection:
					uiId = "TelmeVan.AccessUI.UnlinkedEngageLockCte";
					break;
				default:
					using( var premServer = new PremisysDataContext( AppContext.One.Settings.SystemDBConnStr ) )
					{
						// Takes UI_ID from the first NameSpaces row with this id. A missing row,
						// or a null or empty UI_ID, leaves uiId empty.
						var idFromDb = premServer.NameSpaces.Where(namespaces => namespaces.NameSpace_ID == namespaceId).Select(namespaces => namespaces.UI_ID).FirstOrDefault();
						if (!string.IsNullOrEmpty(idFromDb))
						{
							uiId = idFromDb;
						}
					}

					// Only ids below 1000 write a Trace line; 1000 and above stay silent. For id
					// 42 resolved to "X" the line reads: default handled case 42: { uiId = "X";
					// break; }, with the doubled braces in the format string producing single
					// ones.
					if( namespaceId < 1000 )
					{
						Trace.WriteLine( string.Format( "default handled case {0}: {{ uiId = \"{1}\"; break; }}", namespaceId, uiId ) );
					}

					break;
			}


			return uiId;
		}
		/// <summary>
		/// Links childLinkNode to the parent named by the current reader row. A DBNull
		/// Parent_Node_ID makes it a root. Otherwise the parent is found by (Parent_NameSpace_ID,
		/// Parent_Node_ID), or created as a placeholder holding only those two values and
		/// registered, and the child is appended to that parent's Children.
		/// </summary>
		private static void SetLinkNodeParent( SqlDataReader reader, Dictionary<Tuple<short, short>, LinkNode> allLinkNodes, LinkNode childLinkNode )
		{
			if( reader["Parent_Node_ID"] == DBNull.Value )
			{
				childLinkNode.Parent = null;
			}
			else
			{
				var parentId = SqlParamHelper.GetShort( reader["Parent_Node_ID"] );
				var nameSpaceId = SqlParamHelper.GetShort( reader["Parent_NameSpace_ID"] );

				LinkNode parent;

				allLinkNodes.TryGetValue( Tuple.Create( nameSpaceId, parentId ), out parent );
				// A placeholder is completed later, in CreateTree's existing-node branch, if its
				// own row appears. If that row never appears it stays with a null UiId and is
				// never chosen as a root.
				if( parent == null )
				{
					parent = new LinkNode
					 {
						 Id = parentId,
						 NamespaceId = nameSpaceId,
					 };
					allLinkNodes.Add( Tuple.Create( parent.NamespaceId, parent.Id ), parent );
				}

				childLinkNode.Parent = parent;
				childLinkNode.Parent.Children.Add( childLinkNode );
			}
		}
	}
}

using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Data;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;
using System.Windows.Forms;
using TelmeVan.AccessUI.Properties;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.AccessUI.Utilities;

namespace TelmeVan.AccessUI.Collections.Global
{
    using ElevatorFloor = TelmeVan.AccessUI.Objects.Global.ElevatorFloorGroup;
	/// <summary>
	/// Collection for ElevatorFloor objects
	/// </summary>
	public class ElevatorFloorsGroupCollection : GlobalGroupCollection
	{
		/// <summary>
		/// Gets or sets an item at the specified index.
		/// </summary>
		/// <value></value>
		/// <returns>The item at the specified index.</returns>
		/// <exception cref="T:System.ArgumentOutOfRangeException">
		/// 	<paramref name="index"/> is not a valid index in the
		/// 		<see cref="T:System.Collections.IList"/>.</exception>
		/// <exception cref="T:System.NotSupportedException">
		/// 	<see cref="T:System.Collections.IList"/> is read-only.</exception>
		public new ElevatorFloorGroup this[int index]
		{
			get
			{
				return (ElevatorFloorGroup)List[index];
			}

			set
			{
				List[index] = value;
			}
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="ElevatorFloorsGroupCollection" /> class instantiated from a database.
		/// </summary>
		/// <param name="nodeCurrent">Node with valid Id.</param>
		/// <param name="maxIndex">Maximum collection size.</param>
		public ElevatorFloorsGroupCollection(LinkNode nodeCurrent, int maxIndex)
			: base(nodeCurrent, maxIndex)
		{
			Read();
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="ElevatorFloorsGroupCollection" /> class.
		/// </summary>
		/// <param name="databaseId">id of the database to which the collection belong.</param>
		/// <param name="parent">parent node.</param>
		public ElevatorFloorsGroupCollection(short databaseId, object parent)
			: base(databaseId, parent, "GlobalGroups")
		{
			ReadCreateIfAbsent();
		}

		/// <summary>
		/// Creates a new elevator floor group with the next global database id
		/// and appends it to the collection.
		/// </summary>
		/// <returns>Object created.</returns>
		public override object AddChild()
		{
			ElevatorFloor obj = null;
			try
			{
				using (PremisysDataContext context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
				{
					// This returns the ID for the namespace; need to do this because the ID changes for different namespaces
					var nsId = (from namespaces in context.NameSpaces where namespaces.UI_ID == typeof(ElevatorFloorGroup).ToString()
								select namespaces.NameSpace_ID).FirstOrDefault();
					// Now get next global database ID for the objects
					int iNextId = context.ID_GetNextGlobalDatabaseID(nsId).First().NextDatabaseID;
					if (iNextId != -1)
					{
						// The ID is narrowed to short, so values above 32767 wrap.
						obj = new ElevatorFloor((short)iNextId, this);
						Add(obj);
					}
				}
			}
			catch (IDDataException dbEx)
			{
				if (AppContext.One.ExHandler.Handle(dbEx))
				{
					throw;
				}
			}
			catch (Exception e)
			{
				AccessAddChildException ex = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, e);
				if (AppContext.One.ExHandler.Handle(ex))
				{
					throw ex;
				}
			}

			return obj;
		}

		///<summary>
		/// For updating data connection string in derived class
		/// </summary>
		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			Link.Children.Clear();

			// The data context opened here is never used inside the block; GetObjects reads on its
			// own.
			using (new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				List<LinkNode> nodes = LinkNode.GetObjects(Link);

				// Unlike the cabinet read, every linked node is added with no namespace filter.
				Link.Children.AddRange(nodes);
				nodes.ForEach(childlinknode =>
					{
						childlinknode.Parent = Link;
					});
			}
		}
	}
}

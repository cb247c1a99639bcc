using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using TelmeVan;
using TelmeVan.Data;
using TelmeVan.Premisys;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Properties;
using TelmeVan.AccessUI.Objects;

namespace TelmeVan.AccessUI.Collections.Global
{
	/// <summary>
	/// Collection class for Global Hardware objects that require generated points.
	/// </summary>
	public abstract class GlobalHWCollection : AccessBOCollection
	{
        /// <summary>
        /// Initializes a new instance of the <see cref="GlobalHWCollection" /> class.
        /// </summary>
        /// <param name="linkNode">Associated node in the global zone.</param>
        /// <param name="maxIndex">Maximum size of the collection.</param>
		public GlobalHWCollection(LinkNode linkNode, int maxIndex) : base(linkNode, maxIndex) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="GlobalHWCollection" /> class.
        /// </summary>
        /// <param name="nodeId">Node's ID associated with the collection.</param>
        /// <param name="parent">The parent object of the collection.</param>
        /// <param name="maxIndexLookupKey">Key used by the base class to look up the maximum collection size.</param>
		public GlobalHWCollection(Int32 nodeId, object parent, string maxIndexLookupKey) : base(nodeId, parent, maxIndexLookupKey) { }

        /// <summary>
        /// For updating data connection string in derived class.
        /// </summary>
        /// <param name="connection">Connection around which a read of the collection should occur.</param>
		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				// Children are replaced with the hardware extended node list and are not
				// re-parented, unlike the other collections.
				Link.Children.Clear();

				List<LinkNode> nodes = LinkNode.GetObjectsHWExt(Link);

				Link.Children.AddRange(nodes);
			}
		}

        /// <summary>
        /// Clears the collection after reading it.
        /// </summary>
        protected override void ReadCollectionObjectsAfter()
		{
			// The collection is cleared after the read, so only Link.Children keeps the nodes that
			// were read.
			Clear();
		}
	}
}

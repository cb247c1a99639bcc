/*
 * Plugin ties a plugin device in the access tree to its PluginDevices row, which is keyed by node
 * id and namespace id and holds the device configuration as XML text. The constructors set the id,
 * and sometimes the namespace, before reading, because every query filters on both. Create, Read,
 * Update and Delete write that row and then pass on to the AccessBO base. Update and Refresh ask
 * the shared PluginManager to discover child devices and then rebuild the cached LinkNode tree
 * from the database through CreateLinkNodeRecursive. Each data method hands its errors to
 * AppContext.One.ExHandler, and it rethrows only when Handle returns true; otherwise the error is
 * dropped and the method returns normally.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Xml.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using System.Data.Linq;

using TelmeVan.Premisys;
using TelmeVan.AccessUI.Utility;
using TelmeVan.PluginManager;
using PluginHostViews;
using TelmeVan.PluginManager.Objects;

namespace TelmeVan.AccessUI.Objects
{
    using PluginDevice = TelmeVan.Premisys.PluginDevice;

    using PluginManager = TelmeVan.PluginManager.PluginManager;

    /// <summary>
    /// Represents a plugin device.
    /// </summary>
    public class Plugin : AccessBO
    {
        #region Protected Members
        /// <summary>
        /// The ID for this instance.
        /// </summary>
        private Int16 _id;
        /// <summary>
        /// The configuration of the plugin.
        /// </summary>
        private XDocument _configuration;
        #endregion Protected Members

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the Plugin class.
        /// </summary>
        public Plugin()
        {
        }

        /// <summary>
        /// Initializes a new instance of the Plugin class.
        /// </summary>
        /// <param name="linkNode">
        /// The linkNode used to initialize this instance.
        /// </param>
        public Plugin(LinkNode linkNode)
            : base(linkNode)
        {
            // The id comes from the link node, and Read then loads the configuration for that id
            // and the namespace the base has set.
            _id = linkNode.Id;
            Read();
        }

        /// <summary>
        /// NameSpaceID is not set here, so Read filters on whatever namespace the base holds for
        /// this id.
        /// </summary>
        public Plugin(Int16 databaseId)
            : base(databaseId, null)
        {
            _id = databaseId;
            Read();
        }

        public Plugin(Int16 databaseId,Int16 namespaceId)
            : base(databaseId, null)
        {
            // NameSpaceID must be assigned before Read, because Read's query matches on both node
            // id and namespace.
            _id = databaseId;
            NameSpaceID = namespaceId;
            Read();
        }

        public Plugin(Int16 databaseId, String uiId, Object parent)
            : base(databaseId, parent)
        {
            _id = databaseId;
            _uiId = uiId;
            // The parent must be an AccessBOCollection, or this cast throws. Its link UI id
            // becomes this object's parent UI id.
            _parentUiId = ((TelmeVan.Access.Common.AccessBOCollection)parent).Link.UiId;
            ReadCreateIfAbsent();
        }

        public Plugin(Int16 databaseId,String uiId, XDocument configuration, Object parent)
            : base(databaseId, parent)
        {
            _id = databaseId;
            _configuration = configuration;
            _uiId = uiId;
            _parentUiId = ((TelmeVan.Access.Common.AccessBOCollection)parent).Link.UiId;
            // Only base.Read runs here, not this class's Read, so the configuration passed in is
            // kept and no PluginDevices lookup is made.
            base.Read();
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Gets or sets the ID for this instance.
        /// </summary>
        public Int16 Id
        {
            get
            {
                // Read and Delete match PluginDevices rows on this value, while Update matches on
                // Node_ID.
                return _id;
            }

            set
            {
                _id = value;
            }
        }

        /// <summary>
        /// Gets or sets the configuration data for this instance.
        /// </summary>
        public XDocument Configuration
        {
            get
            {
                // Null means no configuration is stored. Update writes the column as NULL, and
                // IsStateMonitored reports false.
                return _configuration;
            }

            set
            {
                _configuration = value;
            }
        }

        /// <summary>
        /// Gets or sets the device this instance is associated with.
        /// </summary>
        public PremiSysDevice AddIn { get; set; }

        /// <summary>
        /// Gets the mask for this plugin device for use in the context menu.
        /// </summary>
        public override Int32 MenuMask
        {
            // The mask is built from bits: 2 always, 4 when the namespace allows deletion, and 128
            // when the plugin auto-discovers. If both apply, 2 | 4 | 128 = 134. If neither
            // applies, the mask stays 2.
            get
            {
                Int32 mask = 2;
                // The namespace is looked up by the link's UI id, so a Link must be attached
                // before this property is read.
                if (PluginManager.Instance.GetNamespace(base.Link.UiId).CanDelete)
                {
                    mask |= 4;
                }
                if(PluginManager.Instance.IsPluginAutoDiscover(this.Link.UiId))
                    mask |= 128;
                return mask;
            }
        }

        public override Int32 ControlMenuMask
        {
            get
            {
                // The loop stops at the first action whose TargetNamespaceIds contains this link's
                // namespace id. The result is 1 if one is found and 0 if there are no actions or
                // none match.
                Boolean canControlDevice = false;
                foreach(PluginAction action in PluginManager.Instance.Actions)
                {
                    // compatible action found
                    if (action.TargetNamespaceIds.ContainsKey(this.Link.NamespaceId))
                    {
                        canControlDevice = true;
                        break;
                    }
                }

                if(canControlDevice)
                    return 1;
                else
                    return 0;
            }
        }

        public override Boolean IsWinform
        {
            // Plugin devices are never shown as WinForms objects, whatever their configuration.
            get { return false; }
            
        }

        public Boolean IsStateMonitored
        {
            get
            {
                // The manager is asked only when a configuration exists, and it gets this object's
                // UI id with the configuration.
                Boolean result = false;
                if (Configuration != null)
                {
                    result = PluginManager.Instance.IsDeviceStateMonitored(this._uiId, this.Configuration);
                }
                return result;
            }
        }
        #endregion Public Properties

        #region Protected Methods
        /// <summary>
        /// Creates an instance of this class in the database.
        /// </summary>
        [Localizable(false)]
        public override void Create()
        {
            // The order is the base record, then the tree link under the parent collection's link,
            // then the PluginDevices row. The parent must be an AccessBOCollection, or the cast
            // throws and the error is wrapped as a CreateDataException.
            try
            {
                String childName = ((AccessBOCollection)this.Parent).ChildName;

                // For example, a childName of "Reader" and an _id of 5 give the name "Reader(ID:
                // 5)".
                Name = String.Format("{0}{1}{2}{3}", childName, "(ID: ",
                    _id, ")");
                Description = String.Format("{0}{1}",Constant.Description,childName);

                // create the main record
                base.Create();

                // create the tree structure record
                this.AssociateLinkNode(((AccessBOCollection)this.Parent).Link, TreeType.Device);

                // create the plugin device record
                using (PremisysDataContext context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The new row holds the node id and namespace id with no configuration. A
                    // configuration is written later by Update.
                    Premisys.PluginDevice dev = new Premisys.PluginDevice();
                    dev.Node_ID = _id;
                    dev.NameSpace_ID = NameSpaceID;

                    dev.Configuration = null;

                    context.PluginDevices.InsertOnSubmit(dev);
                    context.SubmitChanges();
                }


            }
            catch (IDDataException ex)
            {
                // An IDDataException is passed to the handler unchanged and rethrown as is if the
                // handler asks. Any other exception is first wrapped in a CreateDataException.
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                CreateDataException exception = new CreateDataException(
                    ex,Constant.ExceptionFailAccessBoCreate,this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(exception))
                {
                    throw exception;
                }
            }
        }

        /// <summary>
        /// Reads an instance of this class from the database.
        /// </summary>
        public override void Read()
        {
            try
            {
                using (PremisysDataContext context = new PremisysDataContext(
                    AppContext.One.Settings.SystemDBConnStr))
                {
                    // The query matches on Id and NameSpaceID, so both must be set before Read is
                    // called.
                    var query = from plugins in context.PluginDevices
                                where (plugins.Node_ID == Id) &&
                                    (plugins.NameSpace_ID == NameSpaceID)
                                select plugins;

                    //we may not have configuration if we are creating a new plugin for which configuration is take from plugin sdk on ReadCreateIfAbsent
                    if (query.Count() == 1)
                    {
                        // Only exactly one matching row loads the configuration. With zero rows,
                        // or more than one, the current _configuration is left as it is, for
                        // example a value set by a constructor.
                        string configurationString = query.First().Configuration;

                        if (configurationString == null)
                        {
                            _configuration = null;
                        }
                        else
                        {
                            // A stored string that is not well-formed XML makes Parse throw. The
                            // error is then wrapped as a ReadDataException and goes to the
                            // handler, and base.Read is skipped.
                            _configuration = XDocument.Parse(configurationString);
                        }
                    }

                    // The base record is read after the plugin row, inside the same data context
                    // scope.
                    base.Read();

                }
            }
            catch (ReadDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ReadDataException exception = new ReadDataException(
                    ex,Constant.ExceptionFailAccessBoRead,this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(exception))
                {
                    throw exception;
                }
            }
        }
        

        /// <summary>
        /// Updates an instance of this class in the database.
        /// </summary>
        public override void Update()
        {
            try
            {
                // result stays 0 unless a configuration is saved and the count of existing child
                // nodes is taken. Rediscovery below depends on it.
                int result = 0;
                using (PremisysDataContext context = new PremisysDataContext(
                    AppContext.One.Settings.SystemDBConnStr))
                {
                    var query = from plugins in context.PluginDevices
                                where (plugins.Node_ID == this.Node_ID) &&
                                    (plugins.NameSpace_ID == NameSpaceID)
                                select plugins;

                    // If no plugin row exists, nothing changes in the context, and SubmitChanges
                    // below sends no update for it.
                    if (query.Any())
                    {
                        Premisys.PluginDevice dev = query.First();

                        // we might get pluginDevice record not found if database version was lower than 4.10.50 - upgrade will create plugin device
                        if (this._configuration == null)
                        {
                            dev.Configuration = null;
                        }
                        else
                        {
                            // The configuration is saved as its XML text, which is the same form
                            // that Read parses back.
                            dev.Configuration = this._configuration.ToString();

                            // determine whether we need to update children
                            result =
                                (from node in context.Nodes
                                 join ns in context.NameSpaces
                                 on node.Parent_UI_ID equals ns.UI_ID
                                 where ns.NameSpace_ID == NameSpaceID &&
                                     node.Parent_Node_ID == Node_ID
                                 select node).Count();
                        }

                    }

                    // The plugin row is submitted before base.Update, so the configuration is
                    // stored even if the base update later fails.
                    context.SubmitChanges();
                }

                base.Update();

                // A count of 0 means there are no child nodes under this device in its namespace
                // yet. This also holds when the configuration is null or no row was found. The
                // manager then discovers descendants and writes them with MapGroupIdToSecurity.
                if (result == 0)
                {
                    PluginManager.Instance.DiscoverDeviceDescendents((Int16)NameSpaceID, this.Node_ID, this._configuration, MapGroupIdToSecurity);

                    //reload tree structure (otherwise adding children may fail due to foreign key constraint)

                    Link.Children.ForEach((LinkNode child) => { child.Parent = null; });
                    // Parent links are cleared first and the list is emptied, so
                    // CreateLinkNodeRecursive rebuilds the children from the database instead of
                    // appending to old entries.
                    Link.Children.Clear();

                    CreateLinkNodeRecursive(Link);

                }
            }
            catch (IDDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                UpdateDataException exception = new UpdateDataException(
                    ex,Constant.ExceptionFailAccessBoUpdate,this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(exception))
                {
                    throw exception;
                }
            }
        }

        /// <summary>
        /// Deletes an instance of this class from the database.
        /// </summary>
        public override void Delete()
        {
            try
            {
                // The plugin rows are deleted before the children and the base record.
                using (PremisysDataContext context = new PremisysDataContext(
                    AppContext.One.Settings.SystemDBConnStr))
                {
                    var query = from plugins in context.PluginDevices
                                where (plugins.Node_ID == Id) &&
                                    (plugins.NameSpace_ID == NameSpaceID)
                                select plugins;

                    context.PluginDevices.DeleteAllOnSubmit(query);
                    context.SubmitChanges();
                }

                if (_linkNode.IsTreeNode)
                {
                    // The loop runs over a copy, so that deleting a child can change
                    // _linkNode.Children without breaking the enumeration.
                    List<LinkNode> copiesOfChildren = new List<LinkNode>();
                    foreach (LinkNode child in _linkNode.Children)
                    {
                        copiesOfChildren.Add(child);
                    }
                    foreach (LinkNode child in copiesOfChildren)
                    {
                        // A child without a collection object gets one from LinkNodeManager so
                        // that its Delete can run. Each child is therefore deleted through its
                        // collection.
                        if (child.AccessCollectionLink == null)
                        {
                            child.AccessCollectionLink =
                                LinkNodeManager.CreateAccessCollection(child);
                        }
                        child.AccessCollectionLink.Delete();
                    }
                }

                // The base record is deleted last, after the plugin rows and all child
                // collections.
                base.Delete();
            }
            catch (DeleteDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                DeleteDataException exception = new DeleteDataException(
                    ex,Constant.ExceptionFailAccessBoDelete,this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(exception))
                {
                    throw exception;
                }
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Create the link node objects for everything beneath parent in the
        /// default ordering.
        /// </summary>
        /// <param name="parent">
        /// The LinkNode whose children are to be retrieved.
        /// </param>
        public static void CreateLinkNodeRecursive(LinkNode parent)
        {
            // This is a depth-first rebuild. Each level's children come from LinkNode.GetObjects,
            // are appended, and have their Parent set before the method descends. Recursion ends
            // where GetObjects returns no children.
            List<LinkNode> children = LinkNode.GetObjects(parent);

            parent.Children.AddRange(children);
            // Parent is set on every entry in Children, including any that were there before, so
            // callers clear the list first, as ReloadLink does.
            parent.Children.ForEach((LinkNode child) => { child.Parent = parent; });

            foreach (LinkNode node in parent.Children)
            {
                CreateLinkNodeRecursive(node);
            }
        }

        /// <summary>
        /// Recreates the LinkNode for the plugin device.
        /// </summary>
        /// <param name="parent">
        /// The plugin device whose LinkNode is to be reloaded.
        /// </param>
        public static void ReloadLink(Plugin parent)
        {
            // Children are detached and cleared before the rebuild, so the reload does not
            // duplicate the existing entries.
            parent.Link.Children.ForEach((LinkNode child) => { child.Parent = null; });
            parent.Link.Children.Clear();
            CreateLinkNodeRecursive(parent.Link);
        }
        #endregion Public Methods

        #region Accesss Objects Members

        public override PropertiesBase GetPropertiesDialog()
        {
            // no properties IF2153
            return null;
        }



        /// <summary>
        /// Gets a dialog for peforming actions on the instance.
        /// </summary>
        /// <returns>Always null; there is no actions dialog.</returns>
        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            // The IMainFormAccessMethods argument is not used.
            return null;
        }

        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            // HF1637: Devices no longer in Security. User always has permission because only devices added there.
            Boolean hasObjectPermission = true;
            // True is returned for every permissionType, so no per-device security check is made
            // here.
            return hasObjectPermission;
        }


        #endregion

        #region Internal Methods

        /// <summary>
        /// The child nodes in form of access bos (refreshed from the actual device or method to get details).
        /// </summary>
        /// <returns>List of AccessBOs</returns>
        internal List<AccessBO> Refresh()
        {
            // The configuration is reread and the link tree is rebuilt before discovery, so the
            // comparison works against the current database state.
            this.Read();
            Plugin.ReloadLink(this);
            List<PluginNode> discoveredDevices =
                PluginManager.Instance.DiscoverDeviceDescendents(NameSpaceID, Node_ID, this.Configuration);

            //there should be only one node returned, 
            //we pass it mimicing top node
            List<LinkNode> discoveredNodes = new List<LinkNode>();
            // Only the first cached child and the first discovered device are compared, taken as
            // the top node. If either list is empty, the result is an empty list.
            if (discoveredDevices != null && discoveredDevices.Count > 0 && this.Link.Children.Count > 0)
                discoveredNodes = Refresh(this.Link.Children[0], discoveredDevices[0]);

            // Each LinkNode returned by the recursive Refresh is mapped to its AccessObjectLink.
            return discoveredNodes.Select(n => n.AccessObjectLink).ToList();
        }

        /// <summary>
        /// Recursively discover nodes and fill them compairing to known (cached) nodes
        /// </summary>
        /// <param name="parent">Parent node</param>
        /// <param name="newParent">The plugin node matching the parent (one with the same configuration)</param>
        private List<LinkNode> Refresh(LinkNode parent, PluginNode newParent)
        {
            // A missing node on either side gives an empty result. A non-collection parent also
            // falls through to an empty list at the end.
            if (parent == null || newParent == null)
                return new List<LinkNode>();

            // make sure the node links have the access object link add from LinkNodeManager
            if (parent.IsCollection && (parent.AccessCollectionLink == null))
            {
                parent.AccessCollectionLink =
                    LinkNodeManager.CreateAccessCollection(parent);
            }

            //Purge existing nodes that are no part of the new group
            if (parent.IsCollection)
            {
                // foundNodes collects cached children that match a discovered device. Each
                // discovered device that matches is removed from newParent.Children, so only new
                // devices are left there.
                List<LinkNode> foundNodes = new List<LinkNode>();

                foreach (LinkNode node in parent.Children)
                {
                    if (node.AccessObjectLink == null)
                    {
                        node.AccessObjectLink =
                            LinkNodeManager.CreateAccessObject(node);
                    }

                    if (node.AccessObjectLink is Plugin)
                    {
                        // Configurations are compared through the manager's IsDevicesEqual, using
                        // this instance's namespace id. The discovered configuration is wrapped in
                        // a new XDocument first.
                        PluginNode nodeExisting = newParent.Children.FirstOrDefault(c => (node.AccessObjectLink as Plugin).Equal(new XDocument(c.Configuration), (node.AccessObjectLink as Plugin).Configuration));

                        if (nodeExisting != null)
                        {
                            foundNodes.Add(node);

                            newParent.Children.Remove(nodeExisting);
                        }
                    }

                }

                // remove entity if not authorized
                if (newParent.Children.Count > 0)
                {
                    // Stored nodes are listed for the namespace of the first remaining discovered
                    // device only.
                    List<Node> sourceNodes = Node.Enumerate(new List<Int16>() { newParent.Children[0].Namespace_ID });

                    foreach (Node source in sourceNodes)
                    {
                        String sourceNodePluginConfForNodeId = Node.GetPluginConfiguration(source.NameSpace_ID, source.Node_ID);

                        // A stored node matches a discovered device when their configuration
                        // strings are equal after trimming and upper-casing. For example, " <a/> "
                        // and "<A/>" match.
                        PluginNode match = newParent.Children.FirstOrDefault(c => c.Configuration.ToString().Trim().ToUpper() == sourceNodePluginConfForNodeId.Trim().ToUpper());

                        // A device stays in the list when it matches no stored node, or when the
                        // user holds View permission on the node it matches.
                        if (match != null && !GroupSecurity.UserHasObjectPermission(source.Node_ID, source.UI_ID, AccessPermissionType.View))
                        {
                            newParent.Children.Remove(match);
                        }
                    }

                    foreach (PluginNode candidate in newParent.Children)
                    {
                        // Each device left after the filtering is created under the parent's id,
                        // with its descendants and security mapping.
                        candidate.DbCreate(parent.Id, true, MapGroupIdToSecurity);
                    }

                }

                // The result is the parent's children, read at this point, that were not matched
                // to a discovered device. For example, with cached A and B and discovered X, Y and
                // Z, where A matches Y, B is returned and X and Z are created.
                return parent.Children.Where(c => !foundNodes.Contains(c)).ToList();
            }

            return new List<LinkNode>();
        }

        private Boolean Equal(XDocument conf1, XDocument conf2)
        {
            // NameSpaceID is cast to Int16 for the manager call.
            return PluginManager.Instance.IsDevicesEqual((Int16)this.NameSpaceID, conf1, conf2);
        }


        /// <summary>
        /// This static form works from a LinkNode without loading a Plugin. It deletes the plugin
        /// rows and the child collections, then the node through ID_NodeDelete and then its
        /// security entries.
        /// </summary>
        internal static void Delete(LinkNode linkNode)
        {
            try
            {
                using (PremisysDataContext context = new PremisysDataContext(
                    AppContext.One.Settings.SystemDBConnStr))
                {
                    var query = from plugins in context.PluginDevices
                                where (plugins.Node_ID == linkNode.Id) &&
                                    (plugins.NameSpace_ID == linkNode.NamespaceId)
                                select plugins;

                    context.PluginDevices.DeleteAllOnSubmit(query);
                    context.SubmitChanges();

                    if (linkNode.IsTreeNode)
                    {
                        // A copy is taken before any deletion, as in the instance Delete, so the
                        // child list can change during the loop.
                        List<LinkNode> copiesOfChildren = new List<LinkNode>();

                        foreach (LinkNode child in linkNode.Children)
                        {
                            copiesOfChildren.Add(child);
                        }
                        foreach (LinkNode child in copiesOfChildren)
                        {
                            if (child.AccessCollectionLink == null)
                            {
                                child.AccessCollectionLink =
                                    LinkNodeManager.CreateAccessCollection(child);
                            }
                            child.AccessCollectionLink.Delete();
                        }
                    }

                    // The node record is deleted with the current username after its children, and
                    // its security entries are removed after that.
                    context.ID_NodeDelete(linkNode.UiId, linkNode.Id, AppContext.One.Settings.Username);
                    linkNode.DeleteSecurity();
                }
            }
            catch (DeleteDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                DeleteDataException exception = new DeleteDataException(
                    ex, Constant.ExceptionFailAccessBoDelete, linkNode.UiId);
                if (AppContext.One.ExHandler.Handle(exception))
                {
                    throw exception;
                }
            }
        }
        #endregion
    }
}

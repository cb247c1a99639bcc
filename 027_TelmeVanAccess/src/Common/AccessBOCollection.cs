using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common
{
    /// <summary>
    /// Provides access to the class that represents the base for all collection Access objects.  The class
    /// is provided in order to standardize the way that all Access objects are constructed, read, created,
    /// updated, and deleted.
    /// </summary>
    [Serializable]
    public abstract class AccessBOCollection : System.Collections.CollectionBase, System.Runtime.Serialization.ISerializable, IAccessBOBase
    {
        // Collection identification fields
        private string _uiId = string.Empty;
        private string _parentUiId = string.Empty;
        private int _parentNodeId = -1;
        private short _nodeId = -1;
        private string _name = string.Empty;
        private string _description = string.Empty;
        private bool _expanded = true;
        private int _maxIndex = -1;

        private string _typeName = string.Empty;
        private string _childName = string.Empty;
        private int _iconId = -1;
        private DateTime _createdTimeStamp;
        private DateTime _modifiedTimeStamp;

        private object _parent;
        private int _subTypeId;
        private Dictionary<int, TelmeVan.Common.Security.GroupHardwareSecurity> _mapGroupIdToSecurity;
        private AccessBOBaseHelper _helper;
        private System.Windows.Forms.View _viewState;
        /// <summary>
        /// Lets a download report more detail about what happened than a single success or failure
        /// value.
        /// </summary>
        protected DownloadStatus.DownloadChangeResult _changeResult = new DownloadStatus.DownloadChangeResult(); // allows object to return more information about happened during a download        
        protected LinkNode _linkNode;
        private bool _securityIsDirty;

        // Whether the properties dialog shows the permissions tab.
        protected bool ShowPermissionsTab = true;

        /// <summary>
        /// Initializes an instance of the AccessBOCollecton.
        /// </summary>
        public AccessBOCollection(LinkNode linkNode, int maxIndex)
        {
            _linkNode = linkNode;
            _uiId = _linkNode.UiId;
            _nodeId = linkNode.Id;

            // Collection objects
            _createdTimeStamp = linkNode.CreatedDateTime;
            _modifiedTimeStamp = linkNode.ModifiedDateTime;
            _helper = new AccessBOBaseHelper(this);

            IsSystemGenerated = linkNode.IsSystemGenerated;
            NameSpaceID = linkNode.NamespaceId;
            if (linkNode.Parent != null)
            {
                _parentUiId = linkNode.Parent.UiId;
                _parentNodeId = linkNode.Parent.Id;
            }
            _maxIndex = maxIndex;
        }

        /// <summary>
        /// A collection not yet in the database whose maximum index is not looked up.
        /// </summary>
        public AccessBOCollection(int nodeId, object parent) : this(nodeId, parent, null)
        {
        }

        /// <summary>
        /// Builds a collection that is not yet in the database. Its UI id is the type's full name
        /// and its timestamps are the helper defaults. A null parent makes a root object with
        /// parent node id -1. A parent of an unrecognised type gets parent node id 0.
        /// </summary>
        public AccessBOCollection(int nodeId, object parent, string maxIndexLookupKey)
        {
            // Collection objects
            _uiId = this.GetType().FullName;

            // nodeId is narrowed to short without a check, so values outside -32768 to 32767 wrap
            // around. For example, 40000 becomes -25536.
            _nodeId = (short)nodeId;
            _createdTimeStamp = AccessBOBaseHelper.DefaultModified_TimeStamp;
            _modifiedTimeStamp = AccessBOBaseHelper.DefaultModified_TimeStamp;
            _helper = new AccessBOBaseHelper(this);

            NameSpaceID = -1;

            // For a root level object, parent is 'null'.
            // For a non-root object, parent is an AccessBo or AccessBoCollection
            // that is having this new object added to it.
            if (parent != null)
            {
                _parent = parent;
                // The parent's UI id is taken from its ToString, so parent types have to return
                // their UI id from ToString.
                _parentUiId = _parent.ToString();

                if (_parent is AccessBO)
                {
                    _parentNodeId = ((AccessBO)_parent).Node_ID;
                }
                else if (_parent is AccessBOCollection)
                {
                    _parentNodeId = ((AccessBOCollection)_parent).Node_ID;
                }
                else
                {
                    _parentNodeId = 0;
                }
            }

            // if no maximum index lookup key was provided, it is assumed that maximum
            // index is not relevant for the object you are creating.  For example manual
            // commands or mercury loadable data.  Trigger actions or time zones have maximum
            // computable values based on the panel type and for these maximum index should be left
            // null and the object will compute max index for itself.
            if (maxIndexLookupKey != null)
            {
                _maxIndex = AccessCommonLookup.ReadMaxCount(maxIndexLookupKey);
            }
        }

        public bool DownloadRequired { get; set; }

        /// <summary>
        /// Holds user friendly name of the access object.  Typically used for name fields in
        /// the User Interface and for the "Name" field of the object in the table.
        /// </summary>
        public virtual string Name
        {
            get
            {
                return _name;
            }
            set
            {
                _name = value;
            }
        }

        public virtual string ChildName
        {
            get
            {
                return _childName;
            }
            set
            {
                _childName = value;
            }
        }

        /// <summary>
        /// Compares the current timestamp of the access object with it's timestamp on the database, 
        /// returns value based on data changes made.
        /// </summary>
        /// <returns>value intiger:
        /// (3)		  Default - No changes detected
        /// (1)		  Data changed
        /// (2)		  Data deleted by another user
        /// </returns>
        public virtual int DataChanged
        {
            get
            {
                int returnResults = 3;
                DateTime updatedTimeStamp;

                try
                {
                    // Create the database connection.
                    using (System.Data.SqlClient.SqlConnection connection = new System.Data.SqlClient.SqlConnection(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
                    {
                        // Create the command object.
                        System.Data.SqlClient.SqlCommand command = new System.Data.SqlClient.SqlCommand("ID_NodeModified", connection);
                        command.CommandType = System.Data.CommandType.StoredProcedure;

                        // The UI_Id
                        System.Data.SqlClient.SqlParameter parameter = new System.Data.SqlClient.SqlParameter("@UI_ID",
                            System.Data.SqlDbType.NVarChar,
                            255);
                        Data.SqlClient.SqlParamHelper.SetString(parameter, this._uiId);
                        command.Parameters.Add(parameter);

                        // The Node_ID
                        parameter = new System.Data.SqlClient.SqlParameter("@Node_ID", System.Data.SqlDbType.SmallInt);
                        Data.SqlClient.SqlParamHelper.SetInt(parameter, this._nodeId);
                        command.Parameters.Add(parameter);

                        // The time stamp is retrievable via an output parameter after the read.
                        System.Data.SqlClient.SqlParameter parameterTimeStamp = new System.Data.SqlClient.SqlParameter("@Modified_TimeStamp", System.Data.SqlDbType.DateTime);
                        parameter = parameterTimeStamp;
                        parameter.IsNullable = true;
                        parameter.Direction = System.Data.ParameterDirection.Output;
                        parameter.Value = DBNull.Value;
                        command.Parameters.Add(parameter);

                        parameter = new System.Data.SqlClient.SqlParameter("User_Name", System.Data.SqlDbType.NVarChar, 50);
                        Data.SqlClient.SqlParamHelper.SetString(parameter, TelmeVan.AppContext.One.Settings.Username);
                        command.Parameters.Add(parameter);

                        connection.Open();
                        command.ExecuteNonQuery();

                        // A null output timestamp means the procedure found no row, and that is
                        // taken to mean the node was deleted by someone else.
                        if (DBNull.Value == parameterTimeStamp.Value) // This record may now be deleted by another user.
                        {
                            returnResults = 2; // Data deleted.
                        }
                        else
                        {
                            updatedTimeStamp = Convert.ToDateTime(parameterTimeStamp.Value);
                            // Only a database timestamp later than the one held in memory counts
                            // as a change. An equal or older timestamp returns 3.
                            if (updatedTimeStamp > this.Modified_TimeStamp)
                            {
                                returnResults = 1; // Data has changed.
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    ex.WriteToTrace();

                    // usually there is a wrapping method for the update
                    // call that sets a standard Update Data Exception message,
                    // but in this case it's better to indicate that the check
                    // data modified failed.
                    Data.UpdateDataException wrappingException = new Data.UpdateDataException(ex,
                        Constant.ExceptionFailAccessBoUpdate, this.GetType().Name);

                    if (TelmeVan.AppContext.One.ExHandler.Handle(wrappingException))
                    {
                        throw wrappingException;
                    }
                }
                return returnResults;
            }
        }

        /// <summary>
        /// User entered description of the AccessBo that is backed by a database field.  There may
        /// also be a string property that returns a prebuilt description from the object if applicable.
        /// </summary>
        public string Description
        {
            get
            {
                return _description;
            }
            set
            {
                _description = value;
            }
        }

        /// <summary>
        /// Flag for remembering whether or not nodes are expanded or not.
        /// </summary>
        public bool Expanded
        {
            get
            {
                return _expanded;
            }
            set
            {
                // Same as web version, update on change.
                if (_expanded != value)
                {
                    _expanded = value;
                    UpdateExpanded();
                }
            }
        }

        /// <summary>
        /// Denotes whether or not the Access object was Generated by system.
        /// </summary>
        public bool IsSystemGenerated { get; set; }

        /// <summary>
        /// Gets or sets the state of the ListView associated with this object type.  This
        /// boolean is persisted in the database in that View states are individual by user,
        /// so anytime that this property is retrieved it will be cast from the database.  When it
        /// is set, the View state of the list of this collection will be updated.
        /// </summary>
        public System.Windows.Forms.View ViewState
        {
            get
            {
                // The view state is retrieved from the database on every call in case it was updated by the user.
                // It's not a good idea to have controls with the same user with different views, this way is neater.
                _viewState = CreateReadUpdateViewState(true); // read from the database.
                return _viewState;
            }
            set
            {
                // See minimize duplication.
                if (_viewState != value)
                {
                    _viewState = value;
                    CreateReadUpdateViewState(false); // Update the database.	
                }
            }
        }

        /// <summary>
        /// Indicates the menu items available for this object.  It is a bit mask of the values contained within the
        /// MenuMask enumeration.
        /// </summary>
        public virtual int MenuMask { get { return 3; } }

        /// <summary>The menu entries of a collection's MenuMask, as LinkNode.MenuItem numbers them.</summary>
        public enum MenuValue
        {
            New = LinkNode.MenuItem.Add,
            Delete = LinkNode.MenuItem.Delete,
            Monitor = LinkNode.MenuItem.Monitor,
            Control = LinkNode.MenuItem.Control
        }

        /// <summary>
        /// Indicates the context menu items available when this object is selected in the monitor and control window.
        /// </summary>
        public virtual int ControlMenuMask { get { return 0; } }

        /// <summary>
        /// Date and time the collection was created.
        /// </summary>
        public System.DateTime CreatedTimeStamp
        {
            get
            {
                return _createdTimeStamp;
            }
            set
            {
                _createdTimeStamp = value;
            }
        }

        /// <summary>
        /// Date and time the collection was last modified.
        /// </summary>
        public System.DateTime Modified_TimeStamp
        {
            get
            {
                return _modifiedTimeStamp;
            }
            set
            {
                _modifiedTimeStamp = value;
            }
        }

        /// <summary>
        /// Each AccessBO has a maximum index - a value that represents the maximum number of children that
        /// this AccessBO may have.
        /// </summary>
        public int MaxIndex
        {
            get
            {
                return _maxIndex;
            }
            set
            {
                _maxIndex = value;
            }
        }

        /// <summary>
        /// The name space this Collection belongs to.
        /// </summary>
        public short NameSpaceID { get; set; }

        /// <summary>
        /// Identifier for the AccessBO, that is stored in the database.
        /// </summary>
        public short Node_ID
        {
            get { return _nodeId; }
            set { _nodeId = value; }
        }

        /// <summary>
        /// Gets icon identifier of the access object.
        /// </summary>
        public int DefaultIcon
        {
            get
            {
                return _iconId;
            }
        }

        public object Parent
        {
            get
            {
                return _parent;
            }
        }

        public virtual bool IsExposedForMonitorAndControl { get { return false; } }

        public Dictionary<int, TelmeVan.Common.Security.GroupHardwareSecurity> MapGroupIdToSecurity
        {
            // The map is reloaded lazily on the first access after SecurityIsDirty was set. Before
            // then it may still be null.
            get
            {
                if (_securityIsDirty)
                {
                    ReadSecurity();
                    _securityIsDirty = false;
                }

                return _mapGroupIdToSecurity;
            }
        }


        public LinkNode Link
        {
            get
            {
                return _linkNode;
            }
            set
            {
                _linkNode = value;
            }
        }

        public DownloadStatus.DownloadChangeResult ChangeResult { get { return _changeResult; } set { _changeResult = value; } }

        public int Count
        {
            get
            {
                // The count comes from the link node's children, which is where collections such
                // as the buildings keep their children; a collection built without a link node
                // counts its CollectionBase list.
                return _linkNode != null ? _linkNode.Children.Count : this.InnerList.Count;
            }
        }

        public bool SecurityIsDirty
        {
            get { return _securityIsDirty; }
            set
            {
                _securityIsDirty = value;

                // Setting the flag to true cascades to every child collection or object reachable
                // through the link tree. Setting it to false clears only this object.
                if (_securityIsDirty && Link.Children != null)
                {
                    foreach (LinkNode child in Link.Children)
                    {
                        if (child.IsCollection && child.AccessCollectionLink != null && child.AccessCollectionLink != null)
                        {
                            ((IAccessBOBase)child.AccessCollectionLink).SecurityIsDirty = _securityIsDirty;
                        }
                        else if (!child.IsCollection && child.AccessObjectLink != null && child.AccessObjectLink != null)
                        {
                            ((IAccessBOBase)child.AccessObjectLink).SecurityIsDirty = _securityIsDirty;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Insert an AccessBOCollection instance into the database
        /// </summary>
        /// <returns></returns>
        public virtual void Create()
        {
            try
            {
                // Create the database connection.
                using (System.Data.SqlClient.SqlConnection connection = new System.Data.SqlClient.SqlConnection(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
                {
                    // Create the command object.
                    System.Data.SqlClient.SqlCommand command = new System.Data.SqlClient.SqlCommand("ID_NodeCreate", connection);
                    command.CommandType = System.Data.CommandType.StoredProcedure;

                    // The Collection UI_Id
                    System.Data.SqlClient.SqlParameter parameter = new System.Data.SqlClient.SqlParameter("@UI_ID",
                        System.Data.SqlDbType.NVarChar,
                        255);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, this._uiId);
                    command.Parameters.Add(parameter);

                    // The Collection Node_ID
                    parameter = new System.Data.SqlClient.SqlParameter("@Node_ID", System.Data.SqlDbType.SmallInt);
                    Data.SqlClient.SqlParamHelper.SetInt(parameter, this._nodeId);
                    command.Parameters.Add(parameter);

                    // The Collection UI_ID parent for relationship definition
                    parameter = new System.Data.SqlClient.SqlParameter("@Parent_UI_ID",
                        System.Data.SqlDbType.NVarChar,
                        255);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, this._parentUiId);
                    command.Parameters.Add(parameter);

                    // The Collection Node_ID parent for relationship definition
                    parameter = new System.Data.SqlClient.SqlParameter("@Parent_Node_ID", System.Data.SqlDbType.SmallInt);
                    Data.SqlClient.SqlParamHelper.SetInt(parameter, this._parentNodeId);
                    command.Parameters.Add(parameter);

                    // The Collection Name
                    parameter = new System.Data.SqlClient.SqlParameter("@Name",
                        System.Data.SqlDbType.NVarChar,
                        255);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, this._name);
                    command.Parameters.Add(parameter);

                    // The Collection Description
                    parameter = new System.Data.SqlClient.SqlParameter("@Description",
                        System.Data.SqlDbType.NVarChar,
                        255);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, this._description);
                    command.Parameters.Add(parameter);

                    // IsSystemGenerated
                    parameter = new System.Data.SqlClient.SqlParameter("@IsSystemGenerated", System.Data.SqlDbType.Bit);
                    parameter.Value = this.IsSystemGenerated;
                    command.Parameters.Add(parameter);

                    parameter = new System.Data.SqlClient.SqlParameter("User_Name", System.Data.SqlDbType.NVarChar, 50);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, TelmeVan.AppContext.One.Settings.Username);
                    command.Parameters.Add(parameter);

                    connection.Open();
                    using (System.Data.SqlClient.SqlDataReader dr = command.ExecuteReader())
                    {
                        try
                        {
                            // The procedure is expected to return the stored row. If it returns
                            // none, the type name, namespace, icon and timestamps keep their
                            // previous values.
                            if (dr.Read())
                            {
                                _typeName = dr["TypeName"].ToString();
                                this.NameSpaceID = Data.SqlClient.SqlParamHelper.GetShort(dr["NameSpace_ID"]);
                                _childName = dr["ChildName"].ToString();
                                _iconId = Data.SqlClient.SqlParamHelper.GetInt(dr["Icon_ID"]);
                                _name = dr["Name"].ToString();
                                _createdTimeStamp = Convert.ToDateTime(dr["CreatedTimeStamp"]);
                                _modifiedTimeStamp = Convert.ToDateTime(dr["Modified_TimeStamp"]);
                            }
                        }
                        catch (Exception ex)
                        {
                            // If the returned row cannot be read, the newly inserted node is
                            // deleted again, so no half-populated record stays behind. The wrapped
                            // exception is then raised or swallowed as ExHandler decides.
                            Delete();
                            TelmeVan.Data.CreateDataException wrappingException = new TelmeVan.Data.CreateDataException(ex,
                                Constant.ExceptionFailAccessBoCreate, this.GetType().Name);

                            if (TelmeVan.AppContext.One.ExHandler.Handle(wrappingException))
                            {
                                throw wrappingException;
                            }

                        }
                    }
                }
                // There is no permissions screen for the access collection object
                if (this.Parent != null)
                {
                    Dictionary<int, TelmeVan.Common.Security.GroupHardwareSecurity> mapGroupSec;

                    // The parent is taken to be either an AccessBO or an AccessBOCollection. Any
                    // other parent type fails the cast below, and the general catch reports it as
                    // a create failure.
                    if (this.Parent is AccessBO)
                    {
                        // The created collection will get all it's parent's permissions.
                        AccessBO parentBo = (AccessBO)this.Parent;
                        mapGroupSec = parentBo.MapGroupIdToSecurity;
                        // The new node copies the parent's Type and is added to the parent's
                        // children, so it shows in the tree without a reload.
                        _linkNode = new LinkNode()
                        {
                            Id = this.Node_ID,
                            UiId = this.GetType().FullName,
                            NamespaceId = this.NameSpaceID,
                            Name = this.Name,
                            Description = this.Description,
                            Type = parentBo.Link.Type,
                            IconId = this.DefaultIcon,
                            IsCollection = true,
                            IsTreeNode = true,
                            IsExpanded = this.Expanded,
                            IsSystemGenerated = this.IsSystemGenerated,
                            CreatedDateTime = this.CreatedTimeStamp,
                            ModifiedDateTime = this.Modified_TimeStamp,
                            Parent = parentBo.Link,
                            AccessCollectionLink = this,
                        };
                        parentBo.Link.Children.Add(_linkNode);
                    }
                    else
                    {
                        AccessBOCollection parentBo = (AccessBOCollection)this.Parent;
                        mapGroupSec = parentBo.MapGroupIdToSecurity;
                        _linkNode = new LinkNode()
                        {
                            Id = this.Node_ID,
                            UiId = this.GetType().FullName,
                            NamespaceId = this.NameSpaceID,
                            Name = this.Name,
                            Description = this.Description,
                            Type = parentBo.Link.Type,
                            IconId = this.DefaultIcon,
                            IsCollection = true,
                            IsTreeNode = true,
                            IsExpanded = this.Expanded,
                            IsSystemGenerated = this.IsSystemGenerated,
                            CreatedDateTime = this.CreatedTimeStamp,
                            ModifiedDateTime = this.Modified_TimeStamp,
                            Parent = parentBo.Link,
                            AccessCollectionLink = this,
                        };
                        parentBo.Link.Children.Add(_linkNode);
                    }

                    // Each of the parent's group permissions is copied into a new entry that is
                    // keyed to this node and namespace and marked as inherited. The parent's own
                    // objects are not shared or modified.
                    if (mapGroupSec != null)
                    {
                        Dictionary<int, TelmeVan.Common.Security.GroupHardwareSecurity> mapInheritedSecurities = new Dictionary<int, TelmeVan.Common.Security.GroupHardwareSecurity>();
                        foreach (KeyValuePair<int, TelmeVan.Common.Security.GroupHardwareSecurity> kvPair in mapGroupSec)
                        {
                            TelmeVan.Common.Security.GroupHardwareSecurity inheritedSec = new TelmeVan.Common.Security.GroupHardwareSecurity();
                            inheritedSec.AddAllow = kvPair.Value.AddAllow;
                            inheritedSec.AddDeny = kvPair.Value.AddDeny;
                            inheritedSec.DeleteAllow = kvPair.Value.DeleteAllow;
                            inheritedSec.DeleteDeny = kvPair.Value.DeleteDeny;
                            inheritedSec.ViewAllow = kvPair.Value.ViewAllow;
                            inheritedSec.ViewDeny = kvPair.Value.ViewDeny;
                            inheritedSec.ViewActionsAllow = kvPair.Value.ViewActionsAllow;
                            inheritedSec.ViewActionsDeny = kvPair.Value.ViewActionsDeny;
                            inheritedSec.Name = kvPair.Value.Name;
                            inheritedSec.GroupId = kvPair.Value.GroupId;
                            inheritedSec.DatabaseId = this._nodeId;
                            inheritedSec.NameSpaceId = this.NameSpaceID;
                            inheritedSec.IsInherited = true;

                            // Keys come from the parent's dictionary keys, but GroupId is what is
                            // used here. If two parent entries carry the same GroupId, Add throws
                            // and the create is reported as failed.
                            mapInheritedSecurities.Add(inheritedSec.GroupId, inheritedSec);
                            // InheritIfMissing is passed so that the link node takes the
                            // permission only under that modify type. The rule for how it is
                            // applied belongs to LinkNode.
                            _linkNode.UpdateSecurity(inheritedSec, TelmeVan.Common.Security.GroupHardwareSecurityModifyType.InheritIfMissing);
                        }
                        // The inherited map replaces any earlier map only when the parent had one.
                        // A null parent map leaves _mapGroupIdToSecurity unchanged.
                        this._mapGroupIdToSecurity = mapInheritedSecurities;
                    }

                }
            }
            catch (TelmeVan.Data.CreateDataException ex)
            {
                if (TelmeVan.AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                TelmeVan.Data.CreateDataException wrappingException = new TelmeVan.Data.CreateDataException(ex,
                    Constant.ExceptionFailAccessBoCreate, this.GetType().Name);

                if (TelmeVan.AppContext.One.ExHandler.Handle(wrappingException))
                {
                    throw wrappingException;
                }
            }
        }

        /// <summary>
        /// Read an AccessBOCollection instance from the database.
        /// </summary>
        public virtual void Read()
        {
            ReadAnsweringFoundRecord();
        }

        /// <summary>
        /// Performs the loading of the AccessBO object from the database answering the question of whether
        /// or not a record was found.
        /// </summary>
        /// <returns>true if a record was found</returns>
        protected bool ReadAnsweringFoundRecord()
        {
            bool foundRecord = false;

            try
            {
                // Create the database connection.
                using (System.Data.SqlClient.SqlConnection connection = new System.Data.SqlClient.SqlConnection(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
                {
                    // Create the command object.
                    System.Data.SqlClient.SqlCommand command = new System.Data.SqlClient.SqlCommand("ID_NodeRead", connection);
                    command.CommandType = System.Data.CommandType.StoredProcedure;

                    // The UI_Id
                    System.Data.SqlClient.SqlParameter parameter = new System.Data.SqlClient.SqlParameter("@UI_ID",
                        System.Data.SqlDbType.NVarChar,
                        255);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, this._uiId);
                    command.Parameters.Add(parameter);

                    // The Node_ID
                    parameter = new System.Data.SqlClient.SqlParameter("@Node_ID", System.Data.SqlDbType.SmallInt);
                    Data.SqlClient.SqlParamHelper.SetInt(parameter, this._nodeId);
                    command.Parameters.Add(parameter);

                    //Sub_Type_ID
                    parameter = new System.Data.SqlClient.SqlParameter("@SubType_ID", System.Data.SqlDbType.SmallInt);
                    Data.SqlClient.SqlParamHelper.SetInt(parameter, this._subTypeId);
                    command.Parameters.Add(parameter);

                    connection.Open();
                    using (System.Data.SqlClient.SqlDataReader dr = command.ExecuteReader())
                    {
                        // Child objects are read only when the node row exists. A missing row
                        // returns false and leaves every field as it was.
                        foundRecord = dr.Read();

                        if (foundRecord)
                        {
                            // Not concerned with the UI_ID - available through the CollectionBase.Item
                            _parentUiId = dr["Parent_UI_ID"].ToString();
                            _parentNodeId = Data.SqlClient.SqlParamHelper.GetInt(dr["Parent_Node_ID"]);
                            _name = dr["Name"].ToString();
                            _description = dr["Description"].ToString();
                            _expanded = Convert.ToBoolean(dr["Expanded"]);
                            IsSystemGenerated = Convert.ToBoolean(dr["IsSystemGenerated"]);
                            _typeName = dr["TypeName"].ToString();
                            this.NameSpaceID = Data.SqlClient.SqlParamHelper.GetShort(dr["NameSpace_ID"]);
                            _childName = dr["ChildName"].ToString();
                            _iconId = Data.SqlClient.SqlParamHelper.GetInt(dr["Icon_ID"]);
                            _createdTimeStamp = Convert.ToDateTime(dr["CreatedTimeStamp"]);
                            _modifiedTimeStamp = Convert.ToDateTime(dr["Modified_TimeStamp"]);
                            // Security is read from the database while the reader is still open.
                            ReadSecurity();
                        }
                    }
                    // ReadCollectionObjects is called after the reader has been disposed, but
                    // while the connection is still open. Derived reads can then run their own
                    // commands on it.
                    if (foundRecord)
                    {
                        ReadCollectionObjects(connection);
                        ReadCollectionObjectsAfter();
                    }
                }
            }
            catch (Data.IDDataException ex)
            {
                if (TelmeVan.AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }

                foundRecord = false; // Exception handler caught the exception because it is specified in the database as unimportant.
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                Data.ReadDataException wrappingException = new Data.ReadDataException(ex,
                    Constant.ExceptionFailAccessBoRead, this.GetType().Name);

                if (TelmeVan.AppContext.One.ExHandler.Handle(wrappingException))
                {
                    throw wrappingException;
                }

                foundRecord = false; // Exception handler caught the exception because it is specified in the database as unimportant.
            }

            return foundRecord;
        }

        public void ReadSecurity()
        {
            _mapGroupIdToSecurity = _helper.ReadSecurity();
        }

        /// <summary>
        /// Update an AccessBOCollection instance in the database.
        /// </summary>
        /// <returns>Will throw exception on failure, returns <c>nothing</c> otherwise.</returns>
        public virtual void Update()
        {
            try
            {
                // Create the database connection.
                using (System.Data.SqlClient.SqlConnection connection = new System.Data.SqlClient.SqlConnection(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
                {
                    // Create the command object.
                    System.Data.SqlClient.SqlCommand command = new System.Data.SqlClient.SqlCommand("ID_NodeUpdate", connection);
                    command.CommandType = System.Data.CommandType.StoredProcedure;

                    // The Collection UI_Id
                    System.Data.SqlClient.SqlParameter parameter = new System.Data.SqlClient.SqlParameter("@UI_ID",
                        System.Data.SqlDbType.NVarChar,
                        255);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, this._uiId);
                    command.Parameters.Add(parameter);

                    // The Collection Node_ID
                    parameter = new System.Data.SqlClient.SqlParameter("@Node_ID", System.Data.SqlDbType.SmallInt);
                    Data.SqlClient.SqlParamHelper.SetInt(parameter, this._nodeId);
                    command.Parameters.Add(parameter);

                    // The Collection UI_ID parent for relationship definition
                    parameter = new System.Data.SqlClient.SqlParameter("@Parent_UI_ID",
                        System.Data.SqlDbType.NVarChar,
                        255);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, this._parentUiId);
                    command.Parameters.Add(parameter);

                    // The Collection Node_ID parent for relationship definition
                    parameter = new System.Data.SqlClient.SqlParameter("@Parent_Node_ID", System.Data.SqlDbType.SmallInt);
                    Data.SqlClient.SqlParamHelper.SetInt(parameter, this._parentNodeId);
                    command.Parameters.Add(parameter);

                    // The Collection Name
                    parameter = new System.Data.SqlClient.SqlParameter("@Name",
                        System.Data.SqlDbType.NVarChar,
                        255);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, this._name);
                    command.Parameters.Add(parameter);

                    // The Collection Description
                    parameter = new System.Data.SqlClient.SqlParameter("@Description",
                        System.Data.SqlDbType.NVarChar,
                        255);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, this._description);
                    command.Parameters.Add(parameter);

                    // Expanded
                    parameter = new System.Data.SqlClient.SqlParameter("@Expanded", System.Data.SqlDbType.Bit);
                    parameter.Value = this._expanded;
                    command.Parameters.Add(parameter);

                    // IsSystemGenerated
                    parameter = new System.Data.SqlClient.SqlParameter("@IsSystemGenerated", System.Data.SqlDbType.Bit);
                    parameter.Value = this.IsSystemGenerated;
                    command.Parameters.Add(parameter);

                    // Output Modified Timestamp
                    System.Data.SqlClient.SqlParameter parameterTimeStamp = new System.Data.SqlClient.SqlParameter("@Modified_TimeStamp", System.Data.SqlDbType.DateTime);
                    parameter = parameterTimeStamp;
                    parameter.IsNullable = true;
                    parameter.Direction = System.Data.ParameterDirection.InputOutput;
                    parameter.Value = DBNull.Value;
                    command.Parameters.Add(parameter);

                    parameter = new System.Data.SqlClient.SqlParameter("User_Name", System.Data.SqlDbType.NVarChar, 50);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, TelmeVan.AppContext.One.Settings.Username);
                    command.Parameters.Add(parameter);

                    connection.Open();
                    command.ExecuteNonQuery();
                    // Convert.ToDateTime turns DBNull into an exception, so the procedure must set
                    // the output timestamp. If it does not, the update is reported as failed after
                    // the row has already been written.
                    _modifiedTimeStamp = Convert.ToDateTime(parameterTimeStamp.Value);

                    // The link node is refreshed from this object only after the database write
                    // succeeds, so the tree never shows unsaved names.
                    _linkNode.AccessCollectionLink = this;
                    _linkNode.UpdateLinkNodeFromObject();
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                Data.UpdateDataException wrappingException = new Data.UpdateDataException(ex,
                    Constant.ExceptionFailAccessBoUpdate, this.GetType().Name);

                if (TelmeVan.AppContext.One.ExHandler.Handle(wrappingException))
                {
                    throw wrappingException;
                }
            }
        }

        /// <summary>
        /// Delete the specific AccessBOCollection and all its children from the database.
        /// </summary>
        /// <note>Children Access Objects should not be exposed to the outside world through
        /// any kind of enumerator.  This method should be sufficient in all cases for deletion.
        /// Indexers in general are not safe because they keep you on the same index even though
        /// the collection gets smaller on every remove.</note>
        /// <returns>Will throw exception on error, returns <c>nothing</c> otherwise.</returns>
        public virtual void Delete()
        {
            try
            {
                // Recursively delete all the children as part of the delete process.
                DeleteChildren();

                // Create the database connection.
                using (System.Data.SqlClient.SqlConnection connection = new System.Data.SqlClient.SqlConnection(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
                {
                    // Create the command object.
                    System.Data.SqlClient.SqlCommand command = new System.Data.SqlClient.SqlCommand("ID_NodeDelete", connection);
                    command.CommandType = System.Data.CommandType.StoredProcedure;

                    // The UI_Id
                    System.Data.SqlClient.SqlParameter parameter = new System.Data.SqlClient.SqlParameter("@UI_ID",
                        System.Data.SqlDbType.NVarChar,
                        255);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, this._uiId);
                    command.Parameters.Add(parameter);

                    // The Node_ID
                    parameter = new System.Data.SqlClient.SqlParameter("@Node_ID", System.Data.SqlDbType.SmallInt);
                    Data.SqlClient.SqlParamHelper.SetInt(parameter, this._nodeId);
                    command.Parameters.Add(parameter);

                    parameter = new System.Data.SqlClient.SqlParameter("User_Name", System.Data.SqlDbType.NVarChar, 50);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, TelmeVan.AppContext.One.Settings.Username);
                    command.Parameters.Add(parameter);

                    connection.Open();
                    command.ExecuteNonQuery();
                }
                // Security rows and the tree link are removed only after the database delete
                // succeeds. A failed delete leaves the node in the tree.
                _helper.DeleteSecurity();
                if (_linkNode != null && _linkNode.Parent != null)
                {
                    _linkNode.Parent.Children.Remove(_linkNode);
                    // Clearing Parent makes a second Delete skip this block instead of removing
                    // the node from a list it is no longer in.
                    _linkNode.Parent = null;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                Data.DeleteDataException wrappingException = new TelmeVan.Data.DeleteDataException(ex,
                    Constant.ExceptionFailAccessBoDelete, this.GetType().Name);

                if (TelmeVan.AppContext.One.ExHandler.Handle(wrappingException))
                {
                    throw wrappingException;
                }
            }
        }

        /// <summary>
        /// Deletes the non-system-generated child objects from the database, then empties the
        /// in-memory list and trims the link node's children. The parts that touch the link node
        /// are skipped when the node or its children list is null.
        /// </summary>
        protected virtual void DeleteChildren()
        {
            //When deleting collection, we want to preserve system generated base points (protected areas).
            //As linkNode has a reference to each base point, we need to do additional check before
            //calling Delete to preserve system generated nodes. Without check, system generated base points will
            //be deleted from the database.

            List<TelmeVan.Access.Common.AccessBO> itemsToDelete = this.Cast<AccessBO>().Where(item => !item.IsSystemGenerated).ToList();
            foreach (var item in itemsToDelete)
            {
                item.Delete();
            }
            this.Clear();


            if (_linkNode == null || _linkNode.Children == null) { return; }

            // Only in namespace 8 are system generated child link nodes kept in the tree. In every
            // other namespace all child link nodes are dropped, whatever their flag.
            if (this.NameSpaceID == NameSpaceIdEnum.TimeZoneCollection)
            {
                // since we should not remove system generated nodes from the tree either, check "IsSystemGenerated".
                // We will not remove System generated nodes, such as BasePoints. These are not displayed
                // in the client, but in the database and used in the communication layer ( HC -> Panel).
                // We should not remove it from LinkNode list.
                foreach (LinkNode ln in _linkNode.Children.Where(item => !item.IsSystemGenerated).ToList())
                {
                    _linkNode.Children.Remove(ln);
                }
            }
            else
            {
                // just remove everything from the children links
                _linkNode.Children.Clear();
            }
        }

        /// <summary>
        /// Updates the expanded property.
        /// </summary>
        private void UpdateExpanded()
        {
            try
            {
                // Create the database connection.
                using (System.Data.SqlClient.SqlConnection connection = new System.Data.SqlClient.SqlConnection(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
                {
                    // Create the command object.
                    System.Data.SqlClient.SqlCommand command = new System.Data.SqlClient.SqlCommand("ID_NodeUpdate", connection);
                    command.CommandType = System.Data.CommandType.StoredProcedure;

                    // The Collection UI_Id
                    System.Data.SqlClient.SqlParameter parameter = new System.Data.SqlClient.SqlParameter("@UI_ID",
                        System.Data.SqlDbType.NVarChar,
                        255);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, this._uiId);
                    command.Parameters.Add(parameter);

                    // The Collection Node_ID
                    parameter = new System.Data.SqlClient.SqlParameter("@Node_ID", System.Data.SqlDbType.SmallInt);
                    Data.SqlClient.SqlParamHelper.SetInt(parameter, this._nodeId);
                    command.Parameters.Add(parameter);

                    // The Collection UI_ID parent for relationship definition
                    parameter = new System.Data.SqlClient.SqlParameter("@Parent_UI_ID",
                        System.Data.SqlDbType.NVarChar,
                        255);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, this._parentUiId);
                    command.Parameters.Add(parameter);

                    // The Collection Node_ID parent for relationship definition
                    parameter = new System.Data.SqlClient.SqlParameter("@Parent_Node_ID", System.Data.SqlDbType.SmallInt);
                    Data.SqlClient.SqlParamHelper.SetInt(parameter, this._parentNodeId);
                    command.Parameters.Add(parameter);

                    // The Collection Name
                    parameter = new System.Data.SqlClient.SqlParameter("@Name",
                        System.Data.SqlDbType.NVarChar,
                        255);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, this._name);
                    command.Parameters.Add(parameter);

                    // The Collection Description
                    parameter = new System.Data.SqlClient.SqlParameter("@Description",
                        System.Data.SqlDbType.NVarChar,
                        255);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, this._description);
                    command.Parameters.Add(parameter);

                    // Expanded
                    parameter = new System.Data.SqlClient.SqlParameter("@Expanded", System.Data.SqlDbType.Bit);
                    parameter.Value = this.Expanded;
                    command.Parameters.Add(parameter);

                    // IsSystemGenerated
                    parameter = new System.Data.SqlClient.SqlParameter("@IsSystemGenerated", System.Data.SqlDbType.Bit);
                    parameter.Value = this.IsSystemGenerated;
                    command.Parameters.Add(parameter);

                    // Output Modified Timestamp
                    System.Data.SqlClient.SqlParameter parameterTimeStamp = new System.Data.SqlClient.SqlParameter("@Modified_TimeStamp", System.Data.SqlDbType.DateTime);
                    parameter = parameterTimeStamp;
                    parameter.IsNullable = true;
                    parameter.Direction = System.Data.ParameterDirection.InputOutput;
                    parameter.Value = DBNull.Value;
                    command.Parameters.Add(parameter);

                    parameter = new System.Data.SqlClient.SqlParameter("User_Name", System.Data.SqlDbType.NVarChar, 50);
                    Data.SqlClient.SqlParamHelper.SetString(parameter, TelmeVan.AppContext.One.Settings.Username);
                    command.Parameters.Add(parameter);

                    connection.Open();
                    command.ExecuteNonQuery();
                    // Unlike Update, a missing timestamp here is tolerated and the cached
                    // timestamp is kept.
                    if (parameterTimeStamp.Value != null && parameterTimeStamp.Value != DBNull.Value)
                    {
                        _modifiedTimeStamp = (DateTime)parameterTimeStamp.Value;
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                Data.UpdateDataException wrappingException = new Data.UpdateDataException(ex,
                    Constant.ExceptionFailAccessBoUpdate, this.GetType().Name);

                if (TelmeVan.AppContext.One.ExHandler.Handle(wrappingException))
                {
                    throw wrappingException;
                }
            }
        }

        /// <summary>
        /// Stores the tree (note the LAYOUTNODE) view state.
        /// </summary>
        /// <param name="read">store read or write?</param>
        public virtual System.Windows.Forms.View CreateReadUpdateViewState(bool read)
        {
            System.Windows.Forms.View viewState = System.Windows.Forms.View.LargeIcon; // default.

            try
            {
                using (Premisys.PremisysDataContext db = new Premisys.PremisysDataContext(TelmeVan.AppContext.One.Settings.SystemDBConnStr))
                {
                    Premisys.NodeViewState viewStateToChange = (from nodeViewStates in db.NodeViewStates
                                                                where nodeViewStates.User_ID == ((TelmeVan.Common.Security.IDIdentity)System.Threading.Thread.CurrentPrincipal.Identity).UserId
                                                                where nodeViewStates.Node_ID == this.Node_ID
                                                                where nodeViewStates.NameSpace_ID == this.NameSpaceID
                                                                select nodeViewStates).FirstOrDefault();
                    if (read)
                    {
                        // Read View State From The Database.
                        if (viewStateToChange != null)
                        {
                            viewState = (System.Windows.Forms.View)viewStateToChange.ViewState;
                        }
                    }
                    else // Write
                    {
                        if (viewStateToChange == null)
                        {
                            // Create a new database row.
                            db.NodeViewStates.InsertOnSubmit(new TelmeVan.Premisys.NodeViewState()
                            {
                                Node_ID = Convert.ToInt16(this.Node_ID),
                                NameSpace_ID = Convert.ToInt16(this.NameSpaceID),
                                User_ID = ((TelmeVan.Common.Security.IDIdentity)System.Threading.Thread.CurrentPrincipal.Identity).UserId,
                                ViewState = Convert.ToInt16(this._viewState),
                            });
                        }
                        else
                        {
                            // Update the existing record.
                            viewStateToChange.ViewState = Convert.ToInt16(this._viewState);
                        }

                        // A write returns LargeIcon, not the stored value, because viewState is
                        // assigned only on the read path.
                        db.SubmitChanges();
                    }
                }

                return viewState;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                TelmeVan.AppContext.One.ExHandler.Handle(ex);
                return System.Windows.Forms.View.LargeIcon;
            }
        }

        public virtual bool IsRefreshNeededForAddChild()
        {
            return false;
        }

        public virtual object AddChild()
        {
            return null;
        }

        public virtual void RemoveChild(TelmeVan.Access.Common.AccessBO bo)
        {
            // Has no effect when bo is not a member. Setting the parameter to null changes only
            // the local copy, not the caller's reference.
            if (Contains(bo))
                Remove(bo);

            bo = null;
        }

        /// <summary>
        /// Utility method for dialog creation for an AccessBOCollection instance.  This will create
        /// and present a dialog that presents the properties of this AccessBOCollection.
        /// </summary>
        /// <param name="MasterList">The input image list to be used by the properties dialog</param>
        /// <returns></returns>
        public virtual System.Windows.Forms.DialogResult PropertiesDialog(System.Windows.Forms.ImageList MasterList)
        {
            System.Windows.Forms.DialogResult results = System.Windows.Forms.DialogResult.Cancel;

            try
            {
                PropertiesBase dialog = new CollectionProperties(this, ShowPermissionsTab);
                dialog.MasterImageList = MasterList;
                results = dialog.ShowDialog();

                // Update runs only on OK. If the dialog recorded a data error and then ended with
                // Cancel, that error is rethrown here and goes through the handlers below.
                if (results == System.Windows.Forms.DialogResult.OK)
                {
                    this.Update();
                }
                else if (results == System.Windows.Forms.DialogResult.Cancel && dialog.DataExceptionOccurred)
                {
                    throw dialog.DataException;
                }
            }
            catch (Data.IDDataException ex)
            {
                if (TelmeVan.AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                Data.AccessUIException wrappingException = new TelmeVan.Data.AccessUIException(
                    "Error occurred on collection Properties dialog.", ex);

                if (TelmeVan.AppContext.One.ExHandler.Handle(wrappingException))
                {
                    throw wrappingException;
                }
            }

            return results;
        }

        /// <summary>
        /// Utility method for dialog creation for an AccessBOCollection instance.  This will create
        /// and present a dialog that presents the system generated actions for this AccessBoCollection (NameSpace23).
        /// </summary>
        /// <returns>Dialog results</returns>
        public virtual System.Windows.Forms.DialogResult ActionsDialog(System.Windows.Forms.ImageList MasterList)
        {
            System.Windows.Forms.DialogResult results = System.Windows.Forms.DialogResult.OK;
            return results;
        }

        /// <summary>
        /// Utility method for dialog creation for an AccessBOCollection instance.  This 
        /// will create and present a dialog that prompts for a delete action to ensue.
        /// </summary>
        /// <returns></returns>
        public virtual DeleteDialogResult DeleteDialog()
        {
            DeleteDialogResult result = new DeleteDialogResult();
            try
            {
                result.Result = System.Windows.Forms.MessageBox.Show(
                    string.Format(Constant.PromptDeleteDialog, this.Name), Constant.PromptDeleteHeader,
                    System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question);
                // On OK only the children are deleted through DeleteChildren. The collection's own
                // row is left in place.
                if (result.Result == System.Windows.Forms.DialogResult.OK)
                    this.DeleteChildren();
            }
            catch (Data.DeleteDataException ex)
            {
                if (TelmeVan.AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                Data.DeleteDataException wrappingException = new TelmeVan.Data.DeleteDataException(ex,
                    Constant.ExceptionFailAccessBoDelete, this.GetType().Name);

                if (TelmeVan.AppContext.One.ExHandler.Handle(wrappingException))
                {
                    throw wrappingException;
                }
            }
            return result;
        }

        /// <summary>
        /// Utility method to provide the framework to perform a dialog assuming data changes occur.
        /// </summary>
        /// <returns> boolean if data has changed, refresh users list.
        ///           default, no refresh</returns>
        public virtual bool DataChangedDialog()
        {
            bool refreshUsers = false;

            try
            {
                // The cases match the codes returned by DataChanged: 1 means changed and 2 means
                // deleted.
                switch (this.DataChanged) //Logic covered in DataChanged Getter
                {
                    case 1:
                        if (System.Windows.Forms.DialogResult.OK == System.Windows.Forms.MessageBox.Show(Constant.DataChanged,
                            Constant.DataChangeTitle, System.Windows.Forms.MessageBoxButtons.OK,
                            System.Windows.Forms.MessageBoxIcon.Exclamation))
                        {
                            // refreshUsers is set only when OK is pressed. With OK as the only
                            // button, that depends on what MessageBox.Show returns when the box is
                            // closed.
                            refreshUsers = true;// Read current object data from server before opening properties.
                        }
                        break;
                    case 2:
                        System.Windows.Forms.MessageBox.Show(Constant.DataDeleted,
                            Constant.DataChangeTitle, System.Windows.Forms.MessageBoxButtons.OK,
                            System.Windows.Forms.MessageBoxIcon.Exclamation);
                        refreshUsers = true;
                        break;
                    default: break;
                }
            }
            catch (Data.UpdateDataException ex)
            {
                if (TelmeVan.AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                Data.AccessUIException wrappingException = new Data.AccessUIException(
                    "Error occurred determining if data changed for " + this.GetType().ToString(), ex);

                if (TelmeVan.AppContext.One.ExHandler.Handle(wrappingException))
                {
                    throw wrappingException;
                }
            }

            return refreshUsers;
        }

        /// <summary>
        /// Adds all non-system objects to the view the specified collection as listview items.
        /// </summary>
        /// <param name="populateView">The control to which the items are added.</param>
        public virtual void GetControlListView(System.Windows.Forms.ListView populateView)
        {
            populateView.Items.Clear();
            // Every element is expected to be an AccessBO, which OnValidate enforces. Items the
            // current user may not view are left out.
            foreach (AccessBO obj in this)
            {
                
                if (TelmeVan.Common.Security.GroupSecurity.UserHasObjectPermission(obj.MapGroupIdToSecurity, TelmeVan.Common.Security.AccessPermissionType.View))
                {
                    obj.AddControlListViewItem(populateView);
                }
            }
        }

        public virtual void AddControlListViewItem(System.Windows.Forms.ListView lv)
        {
            // Uses helper to reduce code duplication by utilizing template pattern.
            this._helper.AddListViewItem(lv);
        }

        public virtual void KillControlListViewUpdate()
        {
        }

        /// <summary>
        /// Strongly typed indexer.
        /// </summary>
        public AccessBO this[int index]
        {
            get
            {
                return (AccessBO)this.List[index];
            }
            set
            {
                this.List[index] = value;
            }
        }

        /// <summary>
        /// Strongly typed add method.
        /// </summary>
        public int Add(AccessBO value)
        {
            return this.List.Add(value);
        }

        /// <summary>
        /// Strongly typed index of method.
        /// </summary>
        public int IndexOf(AccessBO value)
        {
            return this.List.IndexOf(value);
        }

        /// <summary>
        /// Strongly typed insertion method.
        /// </summary>
        public void Insert(int index, AccessBO value)
        {
            this.List.Insert(index, value);
        }

        /// <summary>
        /// Strongly typed remove method.
        /// </summary>
        public void Remove(AccessBO value)
        {
            // Removing an item that is not in the list does nothing and does not throw.
            if (this.List.Contains(value))
            {
                this.List.Remove(value);
            }
        }

        /// <summary>
        /// Strongly typed contains method.
        /// </summary>
        public bool Contains(AccessBO value)
        {
            return this.List.Contains(value);
        }

        /// <summary>
        /// <para>Override for OnInsert method.</para>
        /// </summary>
        protected override void OnInsert(int index, object value)
        {
        }

        /// <summary>
        /// <para>Override for OnRemove method.</para>
        /// </summary>
        protected override void OnRemove(int index, object value)
        {
        }

        /// <summary>
        /// <para>Override for OnSet method.</para>
        /// </summary>
        protected override void OnSet(int index, object oldValue, object newValue)
        {
        }

        /// <summary>
        /// <para>Override for OnValidate method.</para>
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        protected override void OnValidate(object value)
        {
            // Every insert and set goes through this check, so the list can hold only AccessBO
            // instances. The typed indexer and the casts elsewhere rely on that.
            if (!(value is AccessBO))
            {
                throw new ArgumentException("value must be of type AccessBO.", "value");
            }
        }

        /// <summary>
        /// Returns the lowest index from 0 up to MaxIndex - 1 that GetMercuryIndexes does not
        /// report, or -1 when none is free. With the default GetMercuryIndexes the list is empty,
        /// so the result is 0 whenever MaxIndex is above zero. The result is -1 when MaxIndex is
        /// zero or negative, which is the case while MaxIndex keeps its initial -1.
        /// </summary>
        protected virtual int FindNextMercuryIndex()
        {
            int index = -1;

            List<Int16> indexes = this.GetMercuryIndexes();
            // A free slot is searched for only while fewer indexes are in use than MaxIndex
            // allows, so a full range returns -1 without scanning. With MaxIndex 4 and used
            // indexes {0, 1, 3}, the scan stops at 2 and returns 2.
            if (indexes.Count() < this.MaxIndex)
            {
                // Reuse of mercury index memory should not take
                // place as time zone panel index assignments are
                // counted from 0 to maximum.
                Int16 count = 0;
                // The scan counts upward from 0 and takes the lowest gap, so an index freed by a
                // removed item is the next one handed out. Indexes at or above MaxIndex are never
                // returned.
                for (; count < this.MaxIndex; count++)
                {
                    // The first index missing from the list of
                    // active components is the next free index.
                    if (!indexes.Contains(count))
                    {
                        index = count;
                        break;
                    }
                }
            }

            return index;
        }

        protected virtual List<Int16> GetMercuryIndexes()
        {
            // for anything derived from mercury data it is expected that you would override it in that derived class.
            return new List<Int16>();
        }

        protected static int FindNextDatabaseID(string tableName, string columnName)
        {
            return AccessCommonLookup.FindNextSmallintDatabaseID(tableName, columnName);
        }

        /// <summary>
        /// Returns a DataSet of integer values that refer to the values
        /// existing on the database for the table and key specified.
        /// </summary>
        /// <param name="table">The table to check.</param>
        /// <param name="key">The column holding the key in the table.</param>
        /// <returns>A DataSet of integers with the single column name "n".</returns>
        public static System.Data.DataSet GetUsedKeys(string table, string key)
        {
            return AccessCommonLookup.GetUsedKeys(table, key);
        }

        protected void AssertArgumentNotNull(object o, string paramName)
        {
            AccessBOBaseHelper.AssertArgumentNotNull(o, paramName);
        }

        protected void ReadCreateIfAbsent()
        {
            this._helper.ReadCreateIfAbsent();
        }

        protected void HandleException(string origExSource, string origExMessage, Exception origExOrWrapped)
        {
            // The message argument is passed where the source is expected, so origExSource is
            // never forwarded.
            AccessBOBaseHelper.HandleException(origExMessage, origExMessage, origExOrWrapped);
        }

        /// <summary>
        /// Sets a "standard" wrapping message for a create
        /// error that occurs in this class.
        /// </summary>
        /// <param name="ex">
        /// The exception to be handled.
        /// </param>
        /// <exception cref="Data.CreateDataException"/>
        protected void HandleCreateException(System.Exception ex)
        {
            AccessBOBaseHelper.HandleCreateException(this.GetType(), ex);
        }

        /// <summary>
        /// Sets a "standard" wrapping message for a read
        /// error that occurs in this class.
        /// </summary>
        /// <param name="ex">
        /// The exception to be handled.
        /// </param>
        /// <exception cref="Data.ReadDataException"/>
        protected void HandleReadException(System.Exception ex)
        {
            AccessBOBaseHelper.HandleReadException(this.GetType(), ex);
        }

        /// <summary>
        /// Sets a "standard" wrapping message for an update
        /// error that occurs in this class.
        /// </summary>
        /// <param name="ex">
        /// The exception to be handled.
        /// </param>
        /// <exception cref="Data.UpdateDataException"/>
        protected void HandleUpdateException(System.Exception ex)
        {
            AccessBOBaseHelper.HandleUpdateException(this.GetType(), ex);
        }

        /// <summary>
        /// Sets a "standard" wrapping message for a delete
        /// error that occurs in this class.
        /// </summary>
        /// <param name="ex">
        /// The exception to be handled.
        /// </param>
        /// <exception cref="Data.DeleteDataException"/>
        protected void HandleDeleteException(System.Exception ex)
        {
            AccessBOBaseHelper.HandleDeleteException(this.GetType(), ex);
        }

        protected static void HandleAddChildException(System.Exception ex)
        {
            // IDDataException is handed to the handler unwrapped. Every other exception is traced
            // and wrapped as an add-child failure first.
            if (ex is TelmeVan.Data.IDDataException)
            {
                if (TelmeVan.AppContext.One.ExHandler.Handle(ex))
                {
                    // Rethrowing with throw ex resets the stack trace to this method.
                    throw ex;
                }
            }
            else
            {
                ex.WriteToTrace();
                TelmeVan.Data.AccessAddChildException wrappingException =
                    new TelmeVan.Data.AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, ex);

                if (TelmeVan.AppContext.One.ExHandler.Handle(wrappingException))
                {
                    throw wrappingException;
                }
            }
        }

        /// <summary>
        /// Returns true if current user has object operation for this object type
        /// if no security is assigned to object then access will be allowed.
        /// </summary>
        public virtual bool UserHasPermission(TelmeVan.Common.Security.AccessPermissionType permissionType)
        {
            // The result depends entirely on the GroupSecurity lookup for this node id and type
            // name. The initial true only means that no extra condition is combined with it.
            bool hasPermission = true;
            hasPermission &= TelmeVan.Common.Security.GroupSecurity.UserHasObjectPermission((int)_nodeId, this.GetType().ToString(), permissionType);

            return hasPermission;
        }

        /// <summary>
        /// Utility method for derived classes to provide their type-specific read.  The connection is 
        /// open at the time that this method gets called.
        /// </summary>
        /// <param name="connection"></param>
        protected virtual void ReadCollectionObjects(System.Data.SqlClient.SqlConnection connection)
        {
            // by default, do nothing
            return;
        }

        /// <summary>
        /// Gives every loaded child object a link node under this collection's node and points that
        /// node back at the object. This runs only after ReadCollectionObjects has filled the list.
        /// Nothing is done when _linkNode is null.
        /// </summary>
        protected virtual void ReadCollectionObjectsAfter()
        {
            foreach (AccessBO accessObject in this)
            {
                if (_linkNode != null)
                {
                    // An existing child link node with the same Node_ID is reused, so calling this
                    // again after a reload adds no duplicate tree entries. The lookup compares Id
                    // only, so two children with equal Node_ID share one link node.
                    var childLinkNode = _linkNode.Children.FirstOrDefault(linknode => linknode.Id == accessObject.Node_ID);

                    // Objects in namespace 27 whose parent namespace lies between 152 and 163
                    // inclusive are skipped before any link node is created or attached. Their
                    // Link property is therefore left as it was.
                    if (accessObject.NameSpaceID == NameSpaceIdEnum.MonitorPoint && accessObject.ParentNameSpaceId >= 152 && accessObject.ParentNameSpaceId <= 163)
                    {
                        // This object is not shown in the tree, so it gets no link node.
                        continue;
                    }

                    if (childLinkNode == null)
                    {
                        childLinkNode = new LinkNode()
                        {
                            Name = accessObject.Name,
                            Description = accessObject.Description,
                            IconId = accessObject.DefaultIcon,
                            Id = accessObject.Node_ID,
                            IsCollection = false,
                            IsExpanded = true,
                            IsSystemGenerated = accessObject.IsSystemGenerated,
                            NamespaceId = accessObject.NameSpaceID,
                            ParentNamespaceId = accessObject.ParentNameSpaceId,
                            UiId = accessObject.UiId,
                            Parent = _linkNode,
                            CreatedDateTime = accessObject.CreatedTimeStamp,
                            ModifiedDateTime = accessObject.Modified_TimeStamp,
                            Type = _linkNode.Type,
                            IsTreeNode = false,
                        };

                        _linkNode.Children.Add(childLinkNode);
                    }

                    // The link is set in both directions, so tree code can reach the object from
                    // the node and the object can reach its node.
                    accessObject.Link = childLinkNode;
                    accessObject.Link.AccessObjectLink = accessObject;
                }
            }
        }

        protected void RemoveLinkNodeReferences()
        {
            // When any child is system generated, only the other children are detached, and their
            // Parent references are left in place. Otherwise every child has its Parent cleared
            // before the list is emptied, so no node keeps pointing at this collection.
            if (this.Link.Children.Any(linkNode => linkNode.IsSystemGenerated))
            {
                List<LinkNode> children = new List<LinkNode>();
                // The nodes to remove are gathered first and removed in a second loop, because
                // changing Children while iterating it throws.
                foreach (LinkNode child in this.Link.Children)
                {
                    if (!child.IsSystemGenerated)
                    {
                        children.Add(child);
                    }
                }
                foreach (LinkNode ln in children)
                {
                    this.Link.Children.Remove(ln);
                }
            }
            else
            {
                // default behaviour is that there is no anomalies with link node objects and that we want to
                // ensure that the link nodes will get completely removed.
                this.Link.Children.ForEach(linkNode => { linkNode.Parent = null; });
                this.Link.Children.Clear();
            }
        }

        /// <summary>
        /// Copies the items into a new list, so adding to or removing from the returned list does
        /// not change this collection.
        /// </summary>
        public List<AccessBO> ToList()
        {
            List<AccessBO> list = new List<AccessBO>();
            foreach (AccessBO bo in this.InnerList)
            {
                list.Add(bo);
            }

            return list;
        }

        #region ISerializable Implementation

        /// <summary>
        /// Nothing is written to the serialization info, so none of this object's state is carried
        /// by this method.
        /// </summary>
        public void GetObjectData(System.Runtime.Serialization.SerializationInfo info,
            System.Runtime.Serialization.StreamingContext context)
        {
        }

        #endregion
    }
}

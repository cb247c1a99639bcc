/*
 * Base class for hardware tree objects that are stored as rows keyed by a UI id string and a short
 * node id, through stored procedures in the system database. The constructors fill identity from
 * defaults, from a parent object or from an existing LinkNode. Create, Read, Update and Delete
 * then run the stored procedures and keep the LinkNode tree, the parent collections and a
 * change-notification service in step with the row. Per-group hardware security sits in a
 * dictionary that Create copies from the parent and that is reloaded lazily when marked dirty.
 * WinForms dialog helpers wrap these operations, and static helpers send user-action transactions.
 */
using System;
using System.Runtime.Serialization;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Threading;
using System.Net.Sockets;
using System.Security.Principal;


using Ct=TelmeVan.Common.CommonEnums.CommonEnumTypes;
using Rt=TelmeVan.Common.CommonEnums.CommonEnums;
using TelmeVan.Common;
using TelmeVan.Common.Security;
using TelmeVan.API.Objects;

using TelmeVan.Data;
using TelmeVan.Data.CommonEnums;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

using TelmeVan.Printing.CommonUIControls;
using TelmeVan.Reporting.Delivery;
using TelmeVan.ExcelReportGen;
using TelmeVan.ExcelReportGen.JobObjectModel;
using TelmeVan.Printing;
using TelmeVan.Printing.Controls;
using TelmeVan.Printing.CommonUIControls.Cards;
using TelmeVan.Printing.Enums;
using TelmeVan.Printing.Controls.Pages;
using TelmeVan.Printing.DataTransfer;
using TelmeVan.Printing.DataSets;
using TelmeVan.Printing.DataTransfer.CustomGatheringScreen;

using TelmeVan.Printing.Reports;
using TelmeVan.Printing.Reports.UI;
using TelmeVan.Printing.Reports.DataSets;
using TelmeVan.Printing.DataSets.Department;
using TelmeVan.Printing.SDK.Misc;
using TelmeVan.UIControls;

using TelmeVan.Access.Common.ChangeNotification;
using TelmeVan.Access.Common.Clients;
using TelmeVan.Access.Common.DownloadStatus;
using TelmeVan.Access.Common.DownloadStatus.Exceptions;
using TelmeVan.Access.Common.Exceptions;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.ReplyClasses.TransTypes;
using TelmeVan.Access.Common.ReplyClasses.TransTypes.Custom;
using TelmeVan.Access.Common.Tools;
using TelmeVan.Access.Common.Properties;
using TelmeVan.Access.Common.Services;

using TelmeVan.Common.CachedHardwareRecords;
using TelmeVan.Printing.DataSets.Reference;

using System.Data.Linq;
using System.Linq;
using TelmeVan.Premisys;

namespace TelmeVan.Access.Common
{
    /// <summary>
    /// Subclasses supply GetPropertiesDialog and override Create, Read, Update, Delete and the menu
    /// masks as needed. The base versions handle only the shared node row, its security and its
    /// tree links.
    /// </summary>
    [Serializable]
    public abstract class AccessBO : ISerializable, IAccessBOBase
    {
        /// <summary>
        /// Set true on entry to Create and cleared only when Update finishes without throwing, so
        /// it stays true between a create and its first successful save.
        /// </summary>
        protected bool _isNewlyCreated = false;
        
        /// <summary>
        /// Zero-based position of this object on its board. GenerateName adds one to it for display
        /// and uses it to choose between the DPI and REX suffixes.
        /// </summary>
        protected int _mercuryIndex;
        
        /// <summary>
        /// _uiId and _nodeId together key the node row in every stored-procedure call here. The
        /// (nodeId, parent) constructor sets _uiId from GetNameString.
        /// </summary>
        protected string _uiId = string.Empty;
        protected string _parentUiId = string.Empty;
        private int _parentNodeId = -1;
        protected short _nodeId = -1;
        private int _subTypeId = 0; 
        private string _name = string.Empty;
        private string _description = string.Empty;
        private string _typeName = string.Empty;
        private string _childName = string.Empty;
        private short _namespaceId = -1;
        private short _parentNamespaceId = -1;
        private int _iconId = -1;
        private bool _expanded = true;
        private bool _canDragDrop = false;
        /// <summary>
        /// Holds the last list view mode read or set. The ViewState getter overwrites it from the
        /// database on every read.
        /// </summary>
        private View _viewState;
        private DateTime _createdTimeStamp;
        private DateTime _modifiedTimeStamp;
        protected object _parent;

        /// <summary>
        /// Security entries keyed by group id. Both ReadSecurity and the copy built in Create
        /// replace the whole dictionary rather than editing it.
        /// </summary>
        private Dictionary<int, GroupHardwareSecurity> _mapGroupIdToSecurity;

        /// <summary>
        /// Per-instance helper bound to this object. Delete, ReadSecurity, ReadCreateIfAbsent and
        /// list view row building all go through it.
        /// </summary>
        private AccessBOBaseHelper _helper;
        private TelmeVan.Common.Security.IDIdentity _curIDentity = null;

        /// <summary>
        /// Tree node mirroring this object. It is set by the LinkNode constructor or by
        /// AssociateLinkNode, and Update refreshes it.
        /// </summary>
        protected LinkNode _linkNode;

        /// <summary>
        /// When true, the next read of MapGroupIdToSecurity reloads security from the database
        /// before returning it.
        /// </summary>
        private bool _securityIsDirty;

        private object _tag = null;
        public object Tag
        {
            get { return _tag; }
            set { _tag = value; }
        }
        
        public bool DownloadRequired { get; set; }
        
        /// <summary>
        /// Starts as an empty result; ChangeResult lets callers read or replace it.
        /// </summary>
        protected DownloadChangeResult _changeResult = new DownloadChangeResult();

        /// <summary>
        /// Leaves _uiId empty and _nodeId at -1. Both timestamps start at the helper's default
        /// value, which is what WasDataChanged compares against until a read or update replaces it.
        /// </summary>
        public AccessBO()
        {
            _createdTimeStamp =
                AccessBOBaseHelper.DefaultModified_TimeStamp;

            _modifiedTimeStamp =
                AccessBOBaseHelper.DefaultModified_TimeStamp;

            _helper = new AccessBOBaseHelper(this);

            _mapGroupIdToSecurity = new Dictionary<int, GroupHardwareSecurity>(); 
        }

        /// <summary>
        /// A root-level object (no parent) with the given node id.
        /// </summary>
        public AccessBO(int nodeId) : this(nodeId, null)
        {
        }

        /// <summary>
        /// Copies identity, namespace and timestamps from an existing tree node and keeps a
        /// reference to it. Parent stays null; only the parent's ids are taken from
        /// linkNode.Parent, and they stay at their defaults when the node has no parent.
        /// </summary>
        public AccessBO(LinkNode linkNode)
        {
            _uiId = linkNode.UiId;

            _nodeId = linkNode.Id;

            _createdTimeStamp = linkNode.CreatedDateTime;
            _modifiedTimeStamp = linkNode.ModifiedDateTime;

            _namespaceId = linkNode.NamespaceId;
            _parentNamespaceId = linkNode.ParentNamespaceId;

            _helper = new AccessBOBaseHelper(this);
            
            _mapGroupIdToSecurity = new Dictionary<int, GroupHardwareSecurity>(); 

            _linkNode = linkNode;

            IsSystemGenerated = linkNode.IsSystemGenerated;
            
            if (linkNode.Parent != null)
            {
                _parentUiId = linkNode.Parent.UiId;
                _parentNodeId = linkNode.Parent.Id;
            }
        }

        public AccessBO(int nodeId, object parent)
        {
            // GetNameString is virtual and runs here, before any derived constructor body, so an
            // override cannot rely on fields that derived constructor sets.
            _uiId = GetNameString();
            // The conversion is unchecked, so ids outside the short range wrap instead of
            // throwing.
            _nodeId = (short)nodeId;
            _createdTimeStamp =
                AccessBOBaseHelper.DefaultModified_TimeStamp;

            _modifiedTimeStamp =
                AccessBOBaseHelper.DefaultModified_TimeStamp;

            _helper = new AccessBOBaseHelper(this);
            
            _mapGroupIdToSecurity = new Dictionary<int, GroupHardwareSecurity>();  

            if (parent != null)
            {
                _parent = parent;
                // Whatever the parent's ToString returns is stored as the parent UI id that Create
                // and Update later send.
                _parentUiId = _parent.ToString();

                if (_parent is AccessBO)
                {
                    _parentNodeId = ((AccessBO)_parent).Node_ID;
                }
                else
                {

                    // Any parent that is not an AccessBO is cast to AccessBOCollection, and a
                    // parent of any other type throws InvalidCastException here.
                    _parentNodeId = ((AccessBOCollection)_parent).Node_ID;
                }
            }

        }

        public string UiId
        {
            get { return _uiId; }
        }

        /// <summary>
        /// Each subclass returns its own properties form; PropertiesDialog shows it and disposes
        /// it.
        /// </summary>
        public abstract PropertiesBase GetPropertiesDialog();

        /// <summary>
        /// Looked up by this object's namespace id through the shared static cache below.
        /// </summary>
        public virtual Premisys.ID_HardwareTemplateReadResult TemplateObj
        {
            get
            {
                return CacheHardwareTemplateRead.Get(NameSpaceID);
            }
        }
        
        /// <summary>
        /// One cache serves all instances. A template read for a namespace id is reused for five
        /// seconds before HardwareTemplate.Read runs again.
        /// </summary>
        static readonly CacheFunctionReturnValueWithTimeout<short, Premisys.ID_HardwareTemplateReadResult> CacheHardwareTemplateRead = new CacheFunctionReturnValueWithTimeout<short, Premisys.ID_HardwareTemplateReadResult>(new TimeSpan(0, 0, 5), n => Premisys.HardwareTemplate.Read(n));

        [System.ComponentModel.Localizable(false)]
        public virtual string Name
        {
            get { return _name; }
            set { _name = value; }
        }

        /// <summary>
        /// Read-only, and filled from the ChildName column by ReadAnsweringFoundRecord and by
        /// Create.
        /// </summary>
        public virtual string ChildName
        {
            get { return _childName; }
        }

        /// <summary>
        /// Asks ID_NodeModified for the stored modification time and compares it with
        /// Modified_TimeStamp. It returns 2 when the output comes back DBNull and 1 when the stored
        /// time is later. Otherwise it returns 3, which covers both an unchanged record and an
        /// exception the handler swallows. Example: a stored 10:05 against a local 10:00 gives 1,
        /// and equal times give 3.
        /// </summary>
        protected int WasDataChanged(string uiId, int nodeId)
        {
            int result = 3; //set up for data invalid. 

            DateTime changedDateTime = DateTime.MinValue;

            try
            {
                // A new connection is opened per call, and the using block disposes it even when
                // the command throws.
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_NodeModified", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter param = new SqlParameter("@UI_ID", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, uiId);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Node_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, nodeId);
                    cmd.Parameters.Add(param);

                    // param2 keeps hold of the output parameter after param is reused for the user
                    // name.
                    SqlParameter param2 = new SqlParameter("@Modified_TimeStamp", SqlDbType.DateTime);
                    param = param2;
                    param.IsNullable = true;
                    param.Direction = ParameterDirection.Output;
                    param.Value = System.DBNull.Value;
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("User_Name", SqlDbType.NVarChar, 50);
                    SqlParamHelper.SetString(param, AppContext.One.Settings.Username);
                    cmd.Parameters.Add(param);

                    conn.Open();

                    cmd.ExecuteNonQuery();
                    // DataChangedDialog treats this DBNull outcome, code 2, as a deleted record.
                    if (param2.Value == System.DBNull.Value)
                    {
                        result = 2;
                    }
                    else
                    {
                        changedDateTime = Convert.ToDateTime(param2.Value);
                        // Only a strictly later time counts, so an earlier stored time also leaves
                        // 3.
                        if (changedDateTime > Modified_TimeStamp)
                        {
                            result = 1;
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                ex.WriteToTrace();
                UpdateDataException wrappedEx =
                    new UpdateDataException(
                        "Failed to update database record for  " + GetType().ToString(), ex);

                // The handler decides the outcome. True rethrows the wrapped exception; false
                // falls through and returns 3.
                if (AppContext.One.ExHandler.Handle(wrappedEx)) throw wrappedEx;
            }

            return result;
        }

        /// <summary>
        /// Virtual so subclasses can check further records. DataChangedDialog also handles the
        /// value 4, which only an override can produce, since WasDataChanged yields only 1, 2 or 3.
        /// </summary>
        public virtual int DataChanged
        {
            get { return WasDataChanged(_uiId, _nodeId); }
        }

        public string Description
        {
            get { return _description; }
            set { _description = value; }
        }

        public bool Expanded
        {
            get { return _expanded; }
            // Persists through UpdateExpanded only on a real change, so setting the same value
            // makes no database call.
            set
            {
                if (_expanded != value)
                {
                    _expanded = value;

                    UpdateExpanded();
                }
            }
        }

        public bool IsSystemGenerated { get; set; }

        public View ViewState
        {
            get 
            {
                // Each get queries NodeViewStates for the current user and overwrites the cached
                // field. The result is the stored mode, or LargeIcon when no row exists or the
                // read fails.
                _viewState = CreateReadUpdateViewState(true);
                return _viewState; 
            }
            set 
            {
                // Compared against the last value read or set. A differing value is stored for the
                // current user through CreateReadUpdateViewState(false).
                if (_viewState != value)
                {
                    _viewState = value;

                    CreateReadUpdateViewState(false);
                } 
            }
        }

        public object Parent
        {
            get { return _parent; }
            set { _parent = value; }
        }

        /// <summary>
        /// Returns 2 for system-generated nodes and 6 for all others; subclasses override it to
        /// offer other menu entries.
        /// </summary>
        public virtual int MenuMask
        {
            //we could set default menu mask to either base info, (4) or move, update (6)...
            get { return IsSystemGenerated ? 2 : 6; }
        }

        /// <summary>
        /// While this stays 0, ActionsDialog shows nothing and returns OK.
        /// </summary>
        public virtual int ControlMenuMask
        {
            get { return 0; }//1 = view, 2 = overview, and 4 = patch/override, these will all be overridden, we have no defaults for controls.
        }

        public DateTime CreatedTimeStamp
        {
            get { return _createdTimeStamp; }
            set { _createdTimeStamp = value; }
        }

        /// <summary>
        /// Set from the database by read, create and update. WasDataChanged treats any later stored
        /// value as a change made elsewhere.
        /// </summary>
        public DateTime Modified_TimeStamp
        {
            get { return _modifiedTimeStamp; }
            set { _modifiedTimeStamp = value; }
        }

        public int MercuryIndex
        {
            get { return _mercuryIndex; }
            set { _mercuryIndex = value; }
        }

        public int SubType_ID
        {
            get { return _subTypeId; }
            set { _subTypeId = value; }
        }


        public short NameSpaceID
        {
            get { return _namespaceId; }
            set { _namespaceId = value; }
        }

        public short ParentNameSpaceId
        {
            get { return _parentNamespaceId; }
            set { _parentNamespaceId = value; }
        }

        public short Node_ID
        {
            get { return _nodeId; }
            set { _nodeId = value; }
        }

        public int DefaultIcon
        {
            get { return _iconId; }
            set { _iconId = value; }
        }

        public bool CanDragDrop
        {
            get { return _canDragDrop; }
            set { _canDragDrop = value; }
        }

        public virtual bool IsExposedForMonitorAndControl
        {
            get { return false; }
        }

        public virtual bool IsWinform
        {
            get { return true; }
        }

        /// <summary>
        /// The cast of Thread.CurrentPrincipal.Identity happens once and is cached, so a later
        /// change of principal is not seen. An identity that is not an IDIdentity throws
        /// InvalidCastException.
        /// </summary>
        public TelmeVan.Common.Security.IDIdentity CurrentIDentity
        {
            get
            {
                if (_curIDentity == null)
                {
                    _curIDentity = (TelmeVan.Common.Security.IDIdentity)(Thread.CurrentPrincipal.Identity);
                }

                return _curIDentity;
            }
        }


        /// <summary>
        /// Reading this property can hit the database: when SecurityIsDirty is set, ReadSecurity
        /// replaces the map before it is returned.
        /// </summary>
        public Dictionary<int, GroupHardwareSecurity> MapGroupIdToSecurity
        {
            get
            {
                if (_securityIsDirty == true)
                {
                    // The reload runs before the flag is cleared, so if ReadSecurity throws, the
                    // flag stays set and the next read retries.
                    ReadSecurity();
                    _securityIsDirty = false;
                }

                return _mapGroupIdToSecurity;
            }

        }

        public LinkNode Link
        {
            get { return _linkNode; }
            set { _linkNode = value; }
        }

        public DownloadChangeResult ChangeResult
        {
            get { return _changeResult; }
            set { _changeResult = value; }
        }

        public bool SecurityIsDirty
        {
            get { return _securityIsDirty; }
            set { _securityIsDirty = value; }
        }

        /// <summary>
        ///  This was extracted from the Read method.
        ///  The Read method has been virtualized.  Code that wishes to do readonly queries
        ///  of BOs can rely on this code instead of re-writing it.
        /// </summary>
        /// <returns></returns>
        protected bool ReadAnsweringFoundRecord()
        {
            // Returns true only when ID_NodeRead yields a row. A missing row returns false and
            // leaves every field untouched. A failure is wrapped as ReadDataException, then either
            // rethrown or turned into false, depending on the handler.
            bool read = false;

            try
            {
                using (SqlConnection conn =
                    new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_NodeRead", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter param = new SqlParameter("@UI_ID", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, _uiId);
                    cmd.Parameters.Add(param);

                    param =
                        new SqlParameter("@Node_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, _nodeId);
                    cmd.Parameters.Add(param);

                    param =
                        new SqlParameter("@SubType_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, _subTypeId);
                    cmd.Parameters.Add(param);

                    conn.Open();

                    // get parent info
                    using (SqlDataReader results = cmd.ExecuteReader())
                    {
                        // Only the first row is used. Its columns overwrite the identity, display,
                        // namespace and timestamp fields, replacing whatever the constructor set.
                        if (results.Read())
                        {
                            _parentUiId = results["Parent_UI_ID"].ToString();
                            _parentNodeId = SqlParamHelper.GetInt(results["Parent_Node_ID"]);

                            _name = results["Name"].ToString();
                            _description = results["Description"].ToString();
                            _expanded = Convert.ToBoolean(results["Expanded"]);
                            IsSystemGenerated = Convert.ToBoolean(results["IsSystemGenerated"]);
                            _typeName = results["TypeName"].ToString();
                            _namespaceId = SqlParamHelper.GetShort(results["NameSpace_ID"]);
                            _parentNamespaceId = SqlParamHelper.GetShort(results["Parent_NameSpace_ID"]);
                            _childName = results["ChildName"].ToString();
                            _iconId = SqlParamHelper.GetInt(results["Icon_ID"]);
                            _createdTimeStamp = Convert.ToDateTime(results["CreatedTimeStamp"]);
                            _modifiedTimeStamp = Convert.ToDateTime(results["Modified_TimeStamp"]);
                            // This is a direct cast, so a DBNull DragDrop value throws
                            // InvalidCastException, which the catch below wraps.
                            _canDragDrop = (bool)results["DragDrop"];

                            // Security is reloaded on every successful read, so
                            // MapGroupIdToSecurity matches the node just read.
                            ReadSecurity();

                            read = true;
                        }
                        else
                        {
                            return false;
                        }
                    }

                }
            }
            catch (System.Exception ex)
            {
                ex.WriteToTrace();
                ReadDataException wrappedEx =
                    new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, GetType().Name);

                if (AppContext.One.ExHandler.Handle(wrappedEx)) throw wrappedEx;

                read = false;
            }

            return read;
        }

        /// <summary>
        /// Prefixes text with Constant.Description.
        /// </summary>
        protected void SetStandardDescription(string text)
        {
            Description = Constant.Description + text;
        }

        protected void SetStandardName(string text, int id)
        {
            SetStandardName(text, id.ToString());
        }

        [System.ComponentModel.Localizable(false)]
        protected void SetStandardName(string text, string idDescription)
        {
            // No space is inserted before the id. Example: text "Door" and id 5 give "Door(ID:
            // 5)", so callers put any wanted space at the end of text.
            Name = string.Format("{0}{1}{2}{3}", text, "(ID: ", idDescription, ")");
        }

        /// <summary>
        /// Uses the same text for both. Example: "Reader " with 3 gives the name "Reader (ID: 3)"
        /// and the description Constant.Description + "Reader ".
        /// </summary>
        protected void SetStandardNameAndDescription(string text, int id)
        {
            SetStandardName(text, id);
            SetStandardDescription(text);
        }

        protected void SetStandardNameAndDescription(string text, string idDescription)
        {
            SetStandardName(text, idDescription);
            SetStandardDescription(text);
        }

        /// <summary>
        /// Looks up whether this object's namespace is marked as a tree node, then builds the link
        /// node. A namespace id with no row yields false from FirstOrDefault.
        /// </summary>
        public void AssociateLinkNode(LinkNode parentLinkNode, TreeType treeType)
        {
            bool isTreeNode = false;
            
            using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                isTreeNode = (from nmsp in dc.NameSpaces
                             where nmsp.NameSpace_ID == NameSpaceID
                             select nmsp.IsTreeNode).FirstOrDefault();
            }
            AssociateLinkNode(parentLinkNode, treeType, isTreeNode);
        }

        /// <summary>
        /// Builds a fresh LinkNode from this object's current fields, replacing any earlier one,
        /// and links it both ways. The node points back here through AccessObjectLink and is
        /// appended to the parent's children; a null parent leaves it as a root.
        /// </summary>
        public void AssociateLinkNode(
            LinkNode parentLinkNode, 
            TreeType treeType,
            bool isTreeNode)
        {
            _linkNode = new LinkNode
            {
                Id = Node_ID,
                UiId = _uiId,
                NamespaceId = NameSpaceID,
                ParentNamespaceId = ParentNameSpaceId,
                Name = Name,
                Description = Description,
                Type = treeType,
                IconId = DefaultIcon,
                IsCollection = false,
                IsTreeNode = isTreeNode,
                IsExpanded = Expanded,
                IsSystemGenerated = IsSystemGenerated,
                CreatedDateTime = CreatedTimeStamp,
                ModifiedDateTime = Modified_TimeStamp,
                Parent = parentLinkNode,
                AccessObjectLink = this
            };

            if (parentLinkNode != null)
            {
                // There is no duplicate check, so calling this twice with the same parent adds two
                // child nodes.
                parentLinkNode.Children.Add(_linkNode);
            }

            // Reading the property may first reload security when it is dirty. Each group's entry
            // is then pushed into the link node with all fields.
            if (MapGroupIdToSecurity != null)
            {
                foreach (KeyValuePair<int, GroupHardwareSecurity> kvp in
                    MapGroupIdToSecurity)
                {
                    _linkNode.UpdateSecurity(
                        kvp.Value,
                        GroupHardwareSecurityModifyType.All);
                }
            }

        }

        /// <summary>The menu entries of an object's MenuMask, as LinkNode.MenuItem numbers them.</summary>
        public enum MenuValue
        {
            /// <summary>
            /// Each value equals the matching LinkNode.MenuItem, so a cast between the two enums
            /// keeps its meaning.
            /// </summary>
            New = LinkNode.MenuItem.Add,
            Delete = LinkNode.MenuItem.Delete,
            Download = LinkNode.MenuItem.Download,
            Monitor = LinkNode.MenuItem.Monitor,
            Control = LinkNode.MenuItem.Control
        }

        public enum BoardType
        {
            Mercury,
            Id9000,
            Schlage,
            RackArmor,
            // The board type the input dialog tests to leave board supervision off.
            SGS
        };

        /// <summary>
        /// Maps a board's SIO type to the naming family GenerateName uses. Any type not listed
        /// counts as Mercury, and SGS is never returned here.
        /// </summary>
        protected static BoardType DetermineBoardType(SIOType sioType)
        {
            BoardType currentBoardType = BoardType.Mercury;
            switch (sioType)
            {
                case SIOType.SchlagePIM:
                case SIOType.Gateway:
                case SIOType.SchlagePIMAD300:
                    currentBoardType = BoardType.Schlage;
                    break;
                case SIOType.TelmeVanRio:
                case SIOType.TelmeVanTwoReader:
                case SIOType.TelmeVanFourReader:
                    currentBoardType = BoardType.Id9000;
                    break;
                case SIOType.OnBoard_RACKARMOR:
                    currentBoardType = BoardType.RackArmor;
                    break;
                default:
                    currentBoardType = BoardType.Mercury;
                    break;
            }

            return currentBoardType;
        }

        [System.ComponentModel.Localizable(false)]
        public virtual void SetDefault()
        {
            // Subclasses that support defaults must override this, because the base throws on
            // every call.
            throw new NotImplementedException("The method SetDefault() is not implemented in AccessBO class. It should be overridden by child.");
        }

        /// <summary>
        /// Inserts the node row with ID_NodeCreate, then reads back the server-filled type,
        /// namespace, icon, name and timestamps. It then builds the new node's security from the
        /// parent's entries, marked inherited, plus an empty inherited entry for every other group.
        /// _isNewlyCreated is set first and stays set until a later successful Update.
        /// </summary>
        public virtual void Create()
        {
            _isNewlyCreated = true;
            try
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_NodeCreate", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter param = new SqlParameter("@UI_ID", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, _uiId);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Node_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, _nodeId);
                    cmd.Parameters.Add(param);

                    param =
                        new SqlParameter("@Parent_UI_ID", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, _parentUiId);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Parent_Node_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, _parentNodeId);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Name", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, _name);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Description", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, _description);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@IsSystemGenerated", SqlDbType.Bit);
                    param.Value = IsSystemGenerated;
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("User_Name", SqlDbType.NVarChar, 50);
                    SqlParamHelper.SetString(param, AppContext.One.Settings.Username);
                    cmd.Parameters.Add(param);

                    conn.Open();

                    using (SqlDataReader results = cmd.ExecuteReader())
                    {
                        try
                        {
                            // When no row comes back, the server-filled fields keep their previous
                            // values and no error is raised.
                            if (results.Read())
                            {
                                _typeName = results["TypeName"].ToString();
                                _namespaceId = SqlParamHelper.GetShort(results["NameSpace_ID"]);
                                _childName = results["ChildName"].ToString();
                                _iconId = SqlParamHelper.GetInt(results["Icon_ID"]);
                                _name = results["Name"].ToString();

                                _createdTimeStamp = Convert.ToDateTime(results["CreatedTimeStamp"]);
                                _modifiedTimeStamp = Convert.ToDateTime(results["Modified_TimeStamp"]);
                                _canDragDrop = (bool)results["DragDrop"];
                            }
                        }
                        catch (System.Exception ex)
                        {
                            // If reading back the new row fails, the just-created node is deleted
                            // before the error is reported.
                            Delete();

                            CreateDataException wrappedEx2 =
                                new CreateDataException(
                                    ex, Constant.ExceptionFailAccessBoCreate, GetType().Name);

                            // If this rethrows, the outer CreateDataException catch passes the
                            // same exception to the handler once more before it propagates.
                            if (AppContext.One.ExHandler.Handle(wrappedEx2)) throw wrappedEx2;
                        }
                    }
                }

                //copy parents' security, if any.
                if (Parent != null)
                {
                    // Security is copied only from a parent object, so a node created without
                    // Parent keeps its current map. Parent must be an AccessBO or an
                    // AccessBOCollection; otherwise the cast throws and is wrapped as a create
                    // failure.
                    Dictionary<int, GroupHardwareSecurity> mapGroupIdToSecurityOfParent;
                    if (Parent is AccessBO)
                    {
                        AccessBO boparent = (AccessBO)Parent;
                        // Reading the parent's map may first reload it, if the parent's security
                        // is dirty.
                        mapGroupIdToSecurityOfParent = boparent.MapGroupIdToSecurity;
                    }
                    else
                    {
                        AccessBOCollection boparent = (AccessBOCollection)Parent;
                        mapGroupIdToSecurityOfParent = boparent.MapGroupIdToSecurity;
                    }

                    // to copy or not to copy
                    if (mapGroupIdToSecurityOfParent != null)
                    {
                        //making a copy, need to make modifications.
                        Dictionary<int, GroupHardwareSecurity> mapForChild = new Dictionary<int, GroupHardwareSecurity>();
                        // Each copy keeps the group's allow and deny flags but points at this node
                        // and namespace and is marked inherited, so later edits to the child never
                        // touch the parent's objects. Entries are keyed by GroupId, so two parent
                        // entries with the same GroupId make Add throw.
                        foreach (KeyValuePair<int, GroupHardwareSecurity> kvp in
                            mapGroupIdToSecurityOfParent)
                        {
                            GroupHardwareSecurity hardwareSecurity = new GroupHardwareSecurity();
                            hardwareSecurity.AddAllow = kvp.Value.AddAllow;
                            hardwareSecurity.AddDeny = kvp.Value.AddDeny;
                            hardwareSecurity.DeleteAllow = kvp.Value.DeleteAllow;
                            hardwareSecurity.DeleteDeny = kvp.Value.DeleteDeny;
                            hardwareSecurity.ViewAllow = kvp.Value.ViewAllow;
                            hardwareSecurity.ViewDeny = kvp.Value.ViewDeny;
                            //add sec functions
                            hardwareSecurity.ViewActionsAllow = kvp.Value.ViewActionsAllow;
                            hardwareSecurity.ViewActionsDeny = kvp.Value.ViewActionsDeny;

                            hardwareSecurity.Name = kvp.Value.Name;
                            hardwareSecurity.GroupId = kvp.Value.GroupId;
                            // _nodeId and _namespaceId here hold the values after the create
                            // read-back above.
                            hardwareSecurity.DatabaseId = _nodeId;
                            hardwareSecurity.NameSpaceId = _namespaceId;
                            hardwareSecurity.IsInherited = true;

                            mapForChild.Add(hardwareSecurity.GroupId, hardwareSecurity);
                        }
                        _mapGroupIdToSecurity = mapForChild;

                        //read all groups and add the ones not yet added.
                        using (PremisysDataContext dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                        {
                            // Each group the parent had no entry for gets an inherited entry that
                            // carries only the id, name, node and namespace, with no allow or deny
                            // flags set.
                            ISingleResult<ID_GetAllGroupsResult> groups = dc.ID_GetAllGroups();

                            foreach (ID_GetAllGroupsResult data in groups)
                            {
                                if (!(_mapGroupIdToSecurity.ContainsKey(data.group_id)))
                                {
                                    _mapGroupIdToSecurity.Add(
                                        data.group_id,
                                        new GroupHardwareSecurity
                                        {
                                            GroupId = data.group_id,
                                            Name = data.display_name,
                                            NameSpaceId = _namespaceId,
                                            DatabaseId = _nodeId,
                                            IsInherited = true
                                        });
                                }
                            }
                        }
                    }
                }
            }
            catch (CreateDataException ex)
            {
                // The exception is already wrapped, either by the read-back catch or by a
                // subclass, so it is not wrapped again.
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }
            catch (System.Exception ex)
            {
                ex.WriteToTrace();
                CreateDataException wrappedEx =
                        new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate, GetType().Name);

                if (AppContext.One.ExHandler.Handle(wrappedEx)) throw wrappedEx;
            }
        }

        /// <summary>
        /// Discards the found or not-found result; callers that need it use
        /// ReadAnsweringFoundRecord.
        /// </summary>
        public virtual void Read()
        {
            //to have a consistent catch. 
            ReadAnsweringFoundRecord();
        }

        /// <summary>
        /// Writes every stored field back through ID_NodeUpdate and takes the new modification time
        /// from the procedure. It then refreshes the link node from this object and broadcasts an
        /// Update notification for this namespace and node. The notification goes out only after
        /// the database write succeeds.
        /// </summary>
        public virtual void Update()
        {
            //note that _nodeId and _uiId are given, not read (which is why they aren't extracted.)
            try
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_NodeUpdate", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter param = new SqlParameter("@UI_ID", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, _uiId);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Node_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, _nodeId);
                    cmd.Parameters.Add(param);

                    param =
                        new SqlParameter("@Parent_UI_ID", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, _parentUiId);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Parent_Node_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, _parentNodeId);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Name", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, _name);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Description", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, _description);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Expanded", SqlDbType.Bit);
                    param.Value = _expanded;
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@IsSystemGenerated", SqlDbType.Bit);
                    param.Value = IsSystemGenerated;
                    cmd.Parameters.Add(param);

                    SqlParameter param2 = new SqlParameter("@Modified_TimeStamp", SqlDbType.DateTime);
                    param = param2;
                    param.IsNullable = true;
                    // Sent as DBNull and read back after execution; the returned time becomes the
                    // new baseline for WasDataChanged.
                    param.Direction = ParameterDirection.InputOutput;
                    param.Value = System.DBNull.Value;
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("User_Name", SqlDbType.NVarChar, 50);
                    SqlParamHelper.SetString(param, AppContext.One.Settings.Username);
                    cmd.Parameters.Add(param);

                    conn.Open();

                    cmd.ExecuteNonQuery();

                    // This requires the procedure to return a time. Convert.ToDateTime throws on
                    // DBNull, and the catch below reports that as an update failure.
                    // UpdateExpanded checks for DBNull instead.
                    _modifiedTimeStamp = Convert.ToDateTime(param2.Value);

                    //update the link node.
                    if (_linkNode != null)
                    {
                        // Re-pointing AccessObjectLink first makes the refresh read from this
                        // instance, even if the node was linked to another copy.
                        _linkNode.AccessObjectLink = this;
                        _linkNode.UpdateLinkNodeFromObject();
                    }

                    // The service client is checked out from a shared factory and given back when
                    // the using block disposes it.
                    using (
                        var checkedOutService =
                            ChangeNotificationServiceClientFactory.One.CheckoutService())
                    {
                        checkedOutService.Value.SendNodeUpdate(
                            ChangeType.Update,
                            NameSpaceID,
                            Node_ID);
                    }
                }

                // Cleared only after the write, the link refresh and the notification have all
                // succeeded.
                _isNewlyCreated = false;
            }

            catch (System.Exception ex)
            {
                // Of the CRUD methods, only Update also logs the source and message to the
                // application logger before wrapping.
                AppContext.One.Logger.Log(string.Format("{0} - {1}", ex.Source, ex.Message));
                ex.WriteToTrace();
                UpdateDataException wrappedEx =
                    new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate, GetType().Name);

                if (AppContext.One.ExHandler.Handle(wrappedEx)) throw wrappedEx;
            }
        }

        /// <summary>
        /// Removes the node row, then its security through the helper, then detaches the object
        /// from the in-memory tree and parent collection. It then sends a Delete notification and
        /// finally clears any default hardware template for this namespace and node. A failure at
        /// any step skips the later steps and is wrapped as DeleteDataException.
        /// </summary>
        public virtual void Delete()
        {
            //nodeId and uiId should be set always...

            try
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    conn.Open();

                    SqlCommand cmd = new SqlCommand("ID_NodeDelete", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter param = new SqlParameter("@UI_ID", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, _uiId);

                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Node_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, _nodeId);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("User_Name", SqlDbType.NVarChar, 50);
                    SqlParamHelper.SetString(param, AppContext.One.Settings.Username);
                    cmd.Parameters.Add(param);


                    cmd.ExecuteNonQuery();

                    _helper.DeleteSecurity();

                    //update the tree.
                    if (_linkNode != null && _linkNode.Parent != null)
                    {
                        if (_linkNode.Parent.AccessCollectionLink != null)
                        {
                            AccessBO objectToRemove = null;
                            // Matches on Node_ID alone and removes only the first match found in
                            // the parent's collection.
                            foreach (AccessBO accessObj in
                                _linkNode.Parent.AccessCollectionLink)
                            {
                                if (accessObj.Node_ID == this.Node_ID)
                                {
                                    objectToRemove = accessObj;
                                    break;
                                }
                            }

                            if (objectToRemove != null)
                            {
                                _linkNode.Parent.AccessCollectionLink.Remove(objectToRemove);
                            }
                        }

                        // The link node is detached from its parent even when that parent has no
                        // collection link.
                        _linkNode.Parent.Children.Remove(_linkNode);
                        _linkNode.Parent = null;
                        
                    }

                    using (
                        var checkedOutService =
                            ChangeNotificationServiceClientFactory.One.CheckoutService())
                    {
                        checkedOutService.Value.SendNodeUpdate(
                            ChangeType.Delete,
                            NameSpaceID,
                            Node_ID);
                    }
                }
                //remove the hardware template connected to the deleted node
                HardwareTemplate.ClearDefault(NameSpaceID, Node_ID);

            }
            catch (System.Exception ex)
            {
                ex.WriteToTrace();
                DeleteDataException wrappedEx =
                    new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, GetType().Name);

                if (AppContext.One.ExHandler.Handle(wrappedEx)) throw wrappedEx;
            }
        }

        /// <summary>
        /// Reads the namespace id through ID_NodeRead, keyed by the type's full name and the node
        /// id, with subtype 0. There is no try here, so an empty result makes First throw
        /// InvalidOperationException straight to the caller.
        /// </summary>
        public virtual void ReadNamespace()
        {
            using (PremisysDataContext dcPremys = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                ID_NodeReadResult NodeQuery = dcPremys.ID_NodeRead(GetType().ToString(), _nodeId, 0).First();
                _namespaceId = NodeQuery.NameSpace_ID;
            }

        }

        /// <summary>
        /// Sends the same full field set as Update through ID_NodeUpdate, but skips the link-node
        /// refresh and the change notification. The Expanded setter calls it after _expanded has
        /// changed.
        /// </summary>
        public virtual void UpdateExpanded()
        {
            try
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_NodeUpdate", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter param = new SqlParameter("@UI_ID", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, _uiId);
                    cmd.Parameters.Add(param);

                    param =
                        new SqlParameter("@Node_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, _nodeId);
                    cmd.Parameters.Add(param);

                    param =
                        new SqlParameter("@Parent_UI_ID", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, _parentUiId);
                    cmd.Parameters.Add(param);

                    param =
                        new SqlParameter("@Parent_Node_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(param, _parentNodeId);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Name", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, _name);
                    cmd.Parameters.Add(param);

                    param =
                        new SqlParameter("@Description", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(param, _description);
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@Expanded", SqlDbType.Bit);
                    param.Value = Expanded;
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("@IsSystemGenerated", SqlDbType.Bit);
                    param.Value = IsSystemGenerated;
                    cmd.Parameters.Add(param);

                    SqlParameter param2 = new SqlParameter("@Modified_TimeStamp", SqlDbType.DateTime);
                    param = param2;
                    param.IsNullable = true;
                    param.Direction = ParameterDirection.InputOutput;
                    param.Value = System.DBNull.Value;
                    cmd.Parameters.Add(param);

                    param = new SqlParameter("User_Name", SqlDbType.NVarChar, 50);
                    SqlParamHelper.SetString(param, AppContext.One.Settings.Username);
                    cmd.Parameters.Add(param);

                    conn.Open();

                    cmd.ExecuteNonQuery();

                    // Keeps the old timestamp when the procedure returns none, unlike Update.
                    if ((param2.Value != null) && (param2.Value != System.DBNull.Value))
                    {
                        _modifiedTimeStamp = (DateTime)param2.Value;
                    }
                }
            }
            catch (System.Exception ex)
            {
                ex.WriteToTrace();
                UpdateDataException wrappedEx =
                    new UpdateDataException("Failed to update database record for expansion " + GetType().ToString(), ex);

                if (AppContext.One.ExHandler.Handle(wrappedEx)) throw wrappedEx;
            }
        }

        /// <summary>
        /// An unchanged name costs nothing. A new name is saved with a full Update, which also
        /// writes any other unsaved field changes.
        /// </summary>
        public virtual void ChgName(string newName)
        {
            if (this._name != newName)
            {
                this._name = newName;
                Update();
            }
        }
    
        /// <summary>
        /// Base defaults: no refresh is needed, AddChild creates nothing and returns null, and
        /// RemoveChild does nothing.
        /// </summary>
        public virtual bool IsRefreshNeededForAddChild()
        {
            return false;
        }

        public virtual object AddChild()
        {
            return null;
        }

        public virtual void RemoveChild(AccessBO bo)
        {
        }

        /// <summary>
        /// Shows the subclass's properties form and disposes it; OK saves with Update. Cancel marks
        /// security dirty so the next MapGroupIdToSecurity read reloads it from the database. If
        /// the form recorded a data exception, a new addition is also removed from its parent
        /// collection and deleted before that exception is thrown. Any other result returns without
        /// action.
        /// </summary>
        public virtual DialogResult PropertiesDialog(ImageList masterList, bool newAddition)
        {
            DialogResult result = DialogResult.Cancel;
            try
            {
                using (PropertiesBase dialog = GetPropertiesDialog())
                {
                    dialog.MasterImageList = masterList;
                    dialog.IsEditMode = !newAddition;
                    result = dialog.ShowDialog();

                    if (result == DialogResult.OK)
                    {
                        Update();
                    }
                    else if (result == DialogResult.Cancel)
                    {
                        this.SecurityIsDirty = true;

                        if (dialog.DataExceptionOccurred)
                        {
                            if (newAddition)
                            {
	                            if (_parent != null)
	                            {
		                            // The parent of a new addition is cast to a collection here;
		                            // an AccessBO parent throws InvalidCastException, which the
		                            // general catch wraps.
		                            AccessBOCollection parentcollection = (AccessBOCollection)_parent;
		                            parentcollection.RemoveChild(this);
	                            }
	                            this.Delete();
                            }
                            throw dialog.DataException;
                        }
                    }
                }
            }
            catch (IDDataException dex)
            {
                if (AppContext.One.ExHandler.Handle(dex)) throw;
            }
            catch (MissingFeatureException)
            {
                // Passed on without wrapping and without involving the handler.
                throw;
            }
            catch (System.Exception ex)
            {
                ex.WriteToTrace();
                AccessUIException wrappedEx =
                        new AccessUIException(
                            "Error occurred on Properties dialog for " + GetType().ToString(), ex);

                if (AppContext.One.ExHandler.Handle(wrappedEx)) throw wrappedEx;
            }

            return result;
        }

        /// <summary>
        /// Shows the control-actions form only when ControlMenuMask is non-zero and
        /// GetActionsDialog returns a form; otherwise it returns OK without showing anything. A
        /// Cancel that carries a data exception rethrows that exception.
        /// </summary>
        public virtual DialogResult ActionsDialog(ImageList masterList, IMainFormAccessMethods methods)
        {
            DialogResult result = DialogResult.OK;
            try
            {
                if (ControlMenuMask != 0)
                {
                    ActionsBase actionsDialog = GetActionsDialog(methods);
                    if (actionsDialog != null)
                    {
                        actionsDialog.MasterImageList = masterList;
                        result = actionsDialog.ShowDialog();
                        if ((result == DialogResult.Cancel) && (actionsDialog.DataExceptionOccurred))
                        {
                            throw actionsDialog.DataException;
                        }
                    }
                }
            }
            catch (IDDataException dex)
            {
                if (AppContext.One.ExHandler.Handle(dex)) throw;
            }
            catch (System.Exception ex)
            {
                ex.WriteToTrace();
                AccessUIException wrappedEx =
                        new AccessUIException(
                            "Error occurred on Actions dialog for " + GetType().ToString(), ex);

                if (AppContext.One.ExHandler.Handle(wrappedEx)) throw wrappedEx;
            }

            return result;
        }

        /// <summary>
        /// The base version tells the user actions are not implemented and returns null, which
        /// ActionsDialog treats as nothing to show.
        /// </summary>
        public virtual ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            MessageBox.Show(
                "ActionsDialog not implemented for this object.",
                Resources.Not_Implemented,
                MessageBoxButtons.OK,
                MessageBoxIcon.Asterisk);

            return null;
        }

        /// <summary>
        /// Asks for confirmation, naming the object, and deletes only on OK. The chosen button is
        /// returned in Result either way.
        /// </summary>
        public virtual DeleteDialogResult DeleteDialog()
        {
            DeleteDialogResult result = new DeleteDialogResult();
            try
            {
                result.Result = MessageBox.Show(
                    string.Format(Properties.Resources.Delete__0__, Name),
                    Resources.Delete,
                    MessageBoxButtons.OKCancel,
                    MessageBoxIcon.Question);

                if (result.Result == DialogResult.OK)
                {
                    Delete();
                }
            }
            catch (IDDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }
            catch (System.Exception ex)
            {
                DeleteDataException wrappedEx =
                    new DeleteDataException(
                        "Failed to delete the database records.", ex);

                if (AppContext.One.ExHandler.Handle(wrappedEx)) throw wrappedEx;
            }

            return result;
        }


        /// <summary>
        /// Checks to see if the underlying AccessBO has been changed or deleted in the database.
        /// </summary>
        /// <returns>true if the database record was deleted or if the database record is changed and the user wants to continue editing.</returns>
        /// <returns>false if the database record is still valid</returns>
        public virtual bool DataChangedDialog()
        {
            bool changed = false;

            int changedVal = 3; //set up for data invalid.

            try
            {
                // 1 means the stored row is newer: the user is warned, and the method returns true
                // only if the box returns OK. 2 means the row is gone, and 4 comes only from
                // overrides. Any other value, including 3, returns false with no message.
                changedVal = DataChanged;
                if (changedVal == 1)
                {
                    if (DialogResult.OK == MessageBox.Show(Constant.DataChanged, Constant.DataChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning))
                    {
                        changed = true;
                    }
                }
                else if (changedVal == 2)
                {
                    MessageBox.Show(Constant.DataDeleted, Constant.DataChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    changed = true;
                }
                else if (changedVal == 4)
                {
                    MessageBox.Show(Constant.ComponentDataDeleted, Constant.DataChangeTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    changed = true;
                }
            }
            catch (IDDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex)) throw;
            }
            catch (System.Exception ex)
            {
                ex.WriteToTrace();
                AccessUIException wrappedEx =
                    new AccessUIException("Error occurred determining if data was changed by another user.", ex);

                if (AppContext.One.ExHandler.Handle(wrappedEx)) throw wrappedEx;
            }

            return changed;
        }

        /// <summary>
        /// Delegates building the list view row to the helper.
        /// </summary>
        public virtual void AddControlListViewItem(ListView lv)
        {
            _helper.AddListViewItem(lv);
        }

        /// <summary>
        /// Objects built by the (nodeId, parent) constructor get the type's full name as their UI
        /// id, so they share one UI id per type and differ by node id.
        /// </summary>
        protected virtual string GetNameString()
        {
            return GetType().FullName;
        }

        [System.ComponentModel.Localizable(false)]
        protected virtual string GenerateName(string parentName,
            bool generateDoor, BoardType boardType)
        {
            // Builds a display name from the parent name, a suffix taken from the last dotted
            // segment of _uiId, and MercuryIndex + 1. Example: _uiId "A.B.Input" on a Mercury
            // board, with generateDoor true and MercuryIndex 1, gives the suffix DPI and the name
            // "Door1 DPI2" for parent "Door1". Suffixes that are not replaced keep their trailing
            // space, as in "Door1 Input 5".
            char[] dot = ".".ToCharArray();
            string tmpStr = _uiId;
            // An empty or all-dot _uiId gives an empty array, and words[words.Length - 1] then
            // throws IndexOutOfRangeException.
            string[] words = tmpStr.Split(dot, StringSplitOptions.RemoveEmptyEntries);
            string namePostFix = words[words.Length - 1] + " ";
            string currName = string.Empty;

            //BUG-3887: System Task: As a System Administrator I want to rename Output to K because Output could not be read by a customer referencing their inkernel docs.
            if (namePostFix == "Output ")
            {
                // The replacements K and Rdr carry no trailing space, so the number follows
                // directly, as in "Door1 K3".
                namePostFix = "K";
            }

            if (namePostFix == "Reader ")
            {
                namePostFix = "Rdr";
            }

            //for doors only set for DPI and REX
            switch (boardType)
            {
                case BoardType.Mercury:
                    //for doors only set for DPI and REX
                    if ((namePostFix == "Input ") && (generateDoor) && (MercuryIndex < 4))
                    {
                        // Only indexes 0 to 3 are renamed, even ones to REX and odd ones to DPI;
                        // index 4 and above keep the Input suffix.
                        switch (MercuryIndex)
                        {
                            case 0:
                            case 2:
                                {
                                    namePostFix = "REX";
                                }
                                break;

                            case 1:
                            case 3:
                                {
                                    namePostFix = "DPI";
                                }
                                break;
                        }
                    }
                    break;
                case BoardType.Id9000:
                    //for doors only set for DPI and REX
                    if ((namePostFix == "Input ") && (generateDoor))
                    {
                        // Inputs 0 to 7 become DPI and 8 upward become REX.
                        if (MercuryIndex < 8)
                        {
                            namePostFix = "DPI";
                        }
                        else
                        {
                            namePostFix = "REX";
                        }
                    } 
                    break;
                case BoardType.Schlage:
                    // Schlage renames every input regardless of generateDoor: an even index gives
                    // DPI and an odd index gives REX.
                    if (namePostFix == "Input ")
                    {
                        if (MercuryIndex % 2 == 0)
                        {
                            namePostFix = "DPI";
                        }
                        else
                        {
                            namePostFix = "REX";
                        }
                    }
                    break;
            }

            // RackArmor and SGS fall through the switch with the suffix unchanged.
            currName =
                parentName + " " + namePostFix + (MercuryIndex + 1).ToString();
            return currName;
        }
        /// <summary>
        /// Sends one user-action transaction for a single controller and device. Missing arguments
        /// are filled in with the current thread's identity, this machine's name and a newly
        /// created, connected client. scpId and acrMercuryIndex are narrowed to short without a
        /// range check.
        /// </summary>
        public static void SendUserActionTransaction(
            int scpId,
            int acrMercuryIndex,
            short transCode,
            MercurySCPTransSrcType sourceType,
            IDIdentity userIdentity = null,
            string computerName = "",
            ITransactionHandlingServices transactionHandlingClient = null,
            short floorNumber = -1)
        {
            if (userIdentity == null)
            {
                // ReSharper disable SuspiciousTypeConversion.Global
                userIdentity = (IDIdentity)Thread.CurrentPrincipal.Identity;
                // ReSharper restore SuspiciousTypeConversion.Global
            }

            // Only an empty string triggers the default; null is passed on as given.
            if (computerName == string.Empty)
            {
                computerName = Environment.MachineName;
            }

            if (transactionHandlingClient == null)
            {
                transactionHandlingClient = CreateTransactionHandlingClient();
            }

            transactionHandlingClient.HandleSoftwareTransaction(
                new ReplyClasses.TransTypes.Custom.TypeUserAction(
                    (short)scpId,
                    sourceType,
                    (short)acrMercuryIndex,
                    transCode,
                    userIdentity.UserId,
                    computerName,
                    floorNumber,
                    ""));
        }
        /// <summary>
        /// Sends one transaction per device index under each controller key, resolving identity,
        /// machine name and client once and reusing them for every send. Example: {5: [0, 2], 7:
        /// [1]} sends three transactions, for scp/device pairs 5/0, 5/2 and 7/1. An empty
        /// dictionary sends nothing, although a client may already have been created and connected.
        /// </summary>
        public static void SendUserActionTransaction(
            Dictionary<short, List<short>> deviceDictionary,
            short transCode,
            MercurySCPTransSrcType sourceType = MercurySCPTransSrcType.tranSrcACR,
            IDIdentity userIdentity = null,
            string computerName = "",
            ITransactionHandlingServices transactionHandlingClient = null,
            short floorNumber = -1)
        {
            if (userIdentity == null)
            {
                // ReSharper disable SuspiciousTypeConversion.Global
                userIdentity = (IDIdentity)Thread.CurrentPrincipal.Identity;
                // ReSharper restore SuspiciousTypeConversion.Global
            }

            if (computerName == string.Empty)
            {
                computerName = Environment.MachineName;
            }

            if (transactionHandlingClient == null)
            {
                transactionHandlingClient = CreateTransactionHandlingClient();
            }

            foreach (KeyValuePair<short, List<short>> devicePair in deviceDictionary)
            {
                short scpId = devicePair.Key;

                foreach (short acrMercuryIndex in
                    devicePair.Value)
                {
                    SendUserActionTransaction(scpId,
                        acrMercuryIndex, transCode, sourceType,
                        userIdentity, computerName,
                        transactionHandlingClient,
                        floorNumber);
                }
            }
        }

        /// <summary>
        /// Creates a TransactionHandlingClient and connects if needed.
        /// </summary>
        /// <returns></returns>
        private static ITransactionHandlingServices
            CreateTransactionHandlingClient()
        {
            // Returned as the interface, and connected only when the client reports that it needs
            // to be.
            TransactionHandlingClient thc =
                new TransactionHandlingClient();
            
            if (thc.IsConnectRequired)
            {
                thc.Connect(false); // to avoid a loop.
            }
            return thc;
        }

        /// <summary>
        /// The base grants every permission; subclasses override it to restrict access.
        /// </summary>
        public virtual bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            return true;
        }


        /// <summary>
        /// Reads or writes the current user's list view mode for this node, keyed by user id, node
        /// id and namespace id. Read returns the stored mode, or LargeIcon when none exists. Write
        /// inserts or updates the row from _viewState and returns LargeIcon. Any failure is passed
        /// to the handler and LargeIcon is returned.
        /// </summary>
        public virtual View CreateReadUpdateViewState(bool read)
        {
            View viewState = View.LargeIcon;
            try
            {
                using (PremisysDataContext dc = new PremisysDataContext
                    (AppContext.One.Settings.SystemDBConnStr))
                {

                    // The identity cast throws if the principal's identity is not an IDIdentity,
                    // and the catch below handles that like any other failure.
                    var viewStateRec = (from nodeViewStates
                                           in
                                            dc.NodeViewStates
                                        where
                                            nodeViewStates.User_ID ==
                                           ((IDIdentity)(Thread.CurrentPrincipal.Identity)).UserId
                                           &&
                                            nodeViewStates.Node_ID == Node_ID
                                           &&
                                            nodeViewStates.NameSpace_ID == NameSpaceID
                                        select nodeViewStates).FirstOrDefault();

                    if (read)
                    {
                        // null causes the View Menu in ViewContext to apply its default ViewState call.
                        if (viewStateRec != null)
                        {
                            viewState = ((View)viewStateRec.ViewState);
                        }
                    }
                    else
                    {
                        if (viewStateRec == null)
                        {
                            // Convert.ToInt16 stores the enum's numeric value, which the read
                            // branch casts back to View.
                            dc.NodeViewStates.InsertOnSubmit(new NodeViewState
                                {
                                    Node_ID = Node_ID,
                                    NameSpace_ID = NameSpaceID,
                                    User_ID = ((IDIdentity)Thread.CurrentPrincipal.Identity).UserId,
                                    ViewState = Convert.ToInt16(_viewState)
                                });
                        }
                        else
                        {
                            viewStateRec.ViewState = Convert.ToInt16(_viewState);
                        }
                        dc.SubmitChanges();
                    }
                }

                return viewState;
            }
            catch (System.Exception ex)
            {
                ex.WriteToTrace();
                AppContext.One.ExHandler.Handle(ex);
                return View.LargeIcon;
            }
        }

        #region Methods of the _helper instance, moved up here to avoid any future
        //               test reference issues.

        protected static void AssertArgumentNotNull(object o, [System.ComponentModel.Localizable(false)]string paramName)
        {
            AccessBOBaseHelper.AssertArgumentNotNull(o, paramName);
        }

        protected void ReadCreateIfAbsent()
        {
            _helper.ReadCreateIfAbsent();
        }

        /// <summary>
        /// Replaces the whole map with the helper's result, discarding unsaved edits. Unlike the
        /// MapGroupIdToSecurity getter, it does not clear SecurityIsDirty.
        /// </summary>
        public void ReadSecurity()
        {
            _mapGroupIdToSecurity = _helper.ReadSecurity();
        }

        protected void HandleException(string origExSource, string origExMessage, System.Exception origExOrWrapped)
        {
            AccessBOBaseHelper.HandleException(origExMessage, origExMessage, origExOrWrapped);
        }

        protected void HandleCreateException(System.Exception ex)
        {
            // Each Handle*Exception wrapper passes this object's runtime type to the helper along
            // with the exception.
            AccessBOBaseHelper.HandleCreateException(this.GetType(), ex);
        }

        protected void HandleReadException(System.Exception ex)
        {
            AccessBOBaseHelper.HandleReadException(this.GetType(), ex);
        }

        protected void HandleUpdateException(System.Exception ex)
        {
            AccessBOBaseHelper.HandleUpdateException(this.GetType(), ex);
        }

        protected void HandleDeleteException(System.Exception ex)
        {
            AccessBOBaseHelper.HandleDeleteException(this.GetType(), ex);
        }
        #endregion

        #region ISerializable Members
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
        }
        #endregion
    }
}

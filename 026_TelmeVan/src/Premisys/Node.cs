/*
 * Maps rows of the dbo.Node table to Node objects through LINQ to SQL and adds static helpers to
 * look up, list and create nodes. GetNode fetches one node by namespace and node id and, when the
 * row has no Parent_NameSpace_ID, fills it in memory from a process-wide cached list of namespaces
 * matched on Parent_UI_ID. Enumerate loads whole lists through a fresh data context, while Create
 * goes straight to a stored procedure over a raw SqlConnection. Each mapped setter raises
 * PropertyChanging before and PropertyChanged after the write, so a data context can track edits.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using System.Data;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Data.Common;
using System.Data.SqlClient;

namespace TelmeVan.Premisys
{
    [Table(Name = "dbo.Node")]
    public partial class Node : INotifyPropertyChanging, INotifyPropertyChanged
    {
        /// <summary>
        /// Static cache of every NameSpace row, shared by all GetNode calls; it is filled on the
        /// first lookup that needs a parent namespace and then reused.
        /// </summary>
        private static List<NameSpace> _cachedNameSpaces;
        /// <summary>
        /// One shared argument object with an empty property name, passed on every PropertyChanging
        /// event so that no new instance is allocated per setter call.
        /// </summary>
        private static System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new System.ComponentModel.PropertyChangingEventArgs(String.Empty);

        private string _UI_ID;

        private string _Name;

        private string _Parent_UI_ID;

        private string _Description;

        private short _Node_ID;

        private short? _Parent_Node_ID;

        private DateTime _Modified_TimeStamp;

        private bool _Expanded;

        private short _NameSpace_ID;

        private short? _Parent_NameSpace_ID;

        private short? _SubType_ID;

        private DateTime _CreatedTimeStamp;

        private bool _IsSystemGenerated;
       
        /// <summary>
        /// Looks up the node whose NameSpace_ID and Node_ID both match, and returns null when no
        /// row matches.
        /// </summary>
        public static Node GetNode(short namespaceId, short nodeId)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                // The two Where filters combine into one AND condition, and FirstOrDefault yields
                // null when the pair is not found.
                var result = db.Nodes.Where(node => node.NameSpace_ID == namespaceId).Where(node => node.Node_ID == nodeId).FirstOrDefault();

                // Nothing to resolve when the node is missing or its parent namespace id is
                // already stored, so the row is returned as read.
                if (result == null || result.Parent_NameSpace_ID != null)
                    return result;

                // Resolve relationship between Node Namespace and parent namespace by comparing unique identifier value
                // because we cannot gauruntee that they were stored using namespace_id the last time the data was read
                if (_cachedNameSpaces == null)
                {
                    // ToList runs the query now, so the cached list stays usable after this data
                    // context is disposed at the end of the using block.
                    _cachedNameSpaces = db.NameSpaces.ToList();
                }

                // A namespace matches when its UI_ID equals the node's Parent_UI_ID; when none
                // does, Parent_NameSpace_ID stays null on the result.
                var parentNameSpace = _cachedNameSpaces.Where(ns => ns.UI_ID == result.Parent_UI_ID).FirstOrDefault();
                if (parentNameSpace != null)
                {
                    // Going through the setter raises the change events, but GetNode never calls
                    // SubmitChanges, so the value is set only on the returned object and is not
                    // written back.
                    result.Parent_NameSpace_ID = parentNameSpace.NameSpace_ID;
                }
               return result;
            }
        }

        /// <summary>
        /// Uses the item's NamespaceId and Id as the lookup pair; PhotoRecallConfig, for example,
        /// passes its fixed NamespaceId and its PhotoRecallConfig_ID.
        /// </summary>
        public static Node GetNode(AccessUIBase accessUIItem)
        {
            return GetNode(accessUIItem.NamespaceId, accessUIItem.Id);
        }

        /// <summary>
        /// Gets all nodes in the database
        /// </summary>
        /// <returns>List of node objects</returns>
        public static List<Node> Enumerate()
        {
            // The empty list is replaced by the query result before it is returned.
            List<Node> result = new List<Node>();
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // ToList reads every row while the context is still open, so callers get plain
                // objects that need no live connection.
                result = db.Nodes.ToList();
            }
            return result;
        }

        /// <summary>
        /// Returns the nodes whose NameSpace_ID is one of the given ids, so a list holding one
        /// namespace id yields all nodes in that namespace.
        /// </summary>
        public static List<Node> Enumerate(List<short> ids)
        {
            List<Node> result = new List<Node>();
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // The filter tests ids against NameSpace_ID, not Node_ID; an empty list matches no
                // row and gives an empty result.
                result = db.Nodes.Where(node => ids.Contains(node.NameSpace_ID)).ToList();
            }
            return result;
        }
        
        /// <summary>
        /// Two nodes are equal when both Node_ID and NameSpace_ID match, whatever their other
        /// columns hold; any object that is not a Node compares unequal.
        /// </summary>
        public override bool Equals(object obj)
        {
            bool isEqual = false;
            if (obj is Node)
            {
                Node node = ((Node)obj);

                if (node.Node_ID == this.Node_ID && node.NameSpace_ID == this.NameSpace_ID) isEqual = true;

            }
            return isEqual;
        }

        /// <summary>
        /// Puts NameSpace_ID in the upper 16 bits and adds Node_ID, so NameSpace_ID 3 and Node_ID 7
        /// give 3 &lt;&lt; 16 = 196608, plus 7 = 196615. Nodes that Equals treats as equal always
        /// get the same hash.
        /// </summary>
        public override int GetHashCode()
        {
            int hashValue = NameSpace_ID << 16;
            return hashValue + Node_ID;
        }
        
        /// <summary>
        /// Localizable(false) marks the procedure name as fixed text for code analysis. Runs the
        /// stored procedure with the five values and returns the new node id taken from its scalar
        /// result.
        /// </summary>
        [Localizable(false)]
        public static short Create(string name, string description, short namespace_id, short parent_namespace_id, short parent_node_id)
        {
            const string Sql = "ID_NodeCreate_Plugin";

            short newNodeId = -1;

            // Uses a plain SqlConnection rather than the data context, so the stored procedure
            // runs outside LINQ to SQL change tracking.
            using (var sqlConn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                sqlConn.Open();

                using (var cmdToExecute = new SqlCommand(Sql, sqlConn) { CommandType = CommandType.StoredProcedure })
                {
                    // Parameter names must match those declared by the stored procedure, and
                    // AddWithValue infers each SQL type from the .NET value.
                    cmdToExecute.Parameters.AddWithValue("@name", name);
                    cmdToExecute.Parameters.AddWithValue("@description", description);
                    cmdToExecute.Parameters.AddWithValue("@namespace_id", namespace_id);
                    cmdToExecute.Parameters.AddWithValue("@parent_namespace_id", parent_namespace_id);
                    cmdToExecute.Parameters.AddWithValue("@parent_node_id", parent_node_id);

                    // ExecuteScalar returns the first column of the first row; Convert.ToInt16
                    // turns a null reference into 0, throws for DBNull and throws
                    // OverflowException for values outside the short range.
                    newNodeId = Convert.ToInt16(cmdToExecute.ExecuteScalar());
                }
            }

            return newNodeId;
        }

        /// <summary>
        /// Returns the raw Configuration text of the PluginDevice keyed by the same namespace and
        /// node pair, or null when no such device row exists; a found device may still have a null
        /// Configuration.
        /// </summary>
        public static string GetPluginConfiguration(short nameSpaceID, short nodeId)
        {
            PluginDevice device = PluginDevice.Read(nameSpaceID, nodeId);
            if (device != null)
            {
                return device.Configuration;
            }
            return null;
        }

        #region Constructors

        public Node()
        {
        }

        #endregion

        #region Properties

        /// <summary>
        /// UI_ID and Node_ID are both flagged IsPrimaryKey, so LINQ to SQL uses the pair as this
        /// entity's identity.
        /// </summary>
        [Column(Storage = "_UI_ID", DbType = "NVarChar(255) NOT NULL", CanBeNull = false, IsPrimaryKey = true)]
        public string UI_ID
        {
            get
            {
                return this._UI_ID;
            }
            set
            {
                // Setting an equal value raises no events. Otherwise PropertyChanging fires before
                // the field changes, so a tracker can record the old state, and PropertyChanged
                // fires after it; every mapped setter below follows this order.
                if ((this._UI_ID != value))
                {
                    this.SendPropertyChanging();
                    this._UI_ID = value;
                    this.SendPropertyChanged("UI_ID");
                }
            }
        }

        [Column(Storage = "_Name", DbType = "NVarChar(255)")]
        public string Name
        {
            get
            {
                return this._Name;
            }
            set
            {
                if ((this._Name != value))
                {
                    this.SendPropertyChanging();
                    this._Name = value;
                    this.SendPropertyChanged("Name");
                }
            }
        }

        [Column(Storage = "_Parent_UI_ID", DbType = "NVarChar(255)")]
        public string Parent_UI_ID
        {
            get
            {
                return this._Parent_UI_ID;
            }
            set
            {
                if ((this._Parent_UI_ID != value))
                {
                    this.SendPropertyChanging();
                    this._Parent_UI_ID = value;
                    this.SendPropertyChanged("Parent_UI_ID");
                }
            }
        }

        [Column(Storage = "_Description", DbType = "NVarChar(255)")]
        public string Description
        {
            get
            {
                return this._Description;
            }
            set
            {
                if ((this._Description != value))
                {
                    this.SendPropertyChanging();
                    this._Description = value;
                    this.SendPropertyChanged("Description");
                }
            }
        }

        /// <summary>
        /// Node_ID is stored as SmallInt, which matches the short used by Create, GetNode and the
        /// hash.
        /// </summary>
        [Column(Storage = "_Node_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]
        public short Node_ID
        {
            get
            {
                return this._Node_ID;
            }
            set
            {
                if ((this._Node_ID != value))
                {
                    this.SendPropertyChanging();
                    this._Node_ID = value;
                    this.SendPropertyChanged("Node_ID");
                }
            }
        }

        /// <summary>
        /// Null when the row stores no parent node.
        /// </summary>
        [Column(Storage = "_Parent_Node_ID", DbType = "SmallInt")]
        public short? Parent_Node_ID
        {
            get
            {
                return this._Parent_Node_ID;
            }
            set
            {
                if ((this._Parent_Node_ID != value))
                {
                    this.SendPropertyChanging();
                    this._Parent_Node_ID = value;
                    this.SendPropertyChanged("Parent_Node_ID");
                }
            }
        }

        [Column(Storage = "_Modified_TimeStamp", DbType = "DateTime NOT NULL")]
        public DateTime Modified_TimeStamp
        {
            get
            {
                return this._Modified_TimeStamp;
            }
            set
            {
                if ((this._Modified_TimeStamp != value))
                {
                    this.SendPropertyChanging();
                    this._Modified_TimeStamp = value;
                    this.SendPropertyChanged("Modified_TimeStamp");
                }
            }
        }

        [Column(Storage = "_Expanded", DbType = "Bit NOT NULL")]
        public bool Expanded
        {
            get
            {
                return this._Expanded;
            }
            set
            {
                if ((this._Expanded != value))
                {
                    this.SendPropertyChanging();
                    this._Expanded = value;
                    this.SendPropertyChanged("Expanded");
                }
            }
        }

        [Column(Storage = "_NameSpace_ID", DbType = "SmallInt NOT NULL")]
        public short NameSpace_ID
        {
            get
            {
                return this._NameSpace_ID;
            }
            set
            {
                if ((this._NameSpace_ID != value))
                {
                    this.SendPropertyChanging();
                    this._NameSpace_ID = value;
                    this.SendPropertyChanged("NameSpace_ID");
                }
            }
        }

        /// <summary>
        /// May be null in the database; GetNode fills it in memory from the cached namespaces when
        /// a matching Parent_UI_ID is found.
        /// </summary>
        [Column(Storage = "_Parent_NameSpace_ID", DbType = "SmallInt")]
        public short? Parent_NameSpace_ID
        {
            get
            {
                return this._Parent_NameSpace_ID;
            }
            set
            {
                if ((this._Parent_NameSpace_ID != value))
                {
                    this.SendPropertyChanging();
                    this._Parent_NameSpace_ID = value;
                    this.SendPropertyChanged("Parent_NameSpace_ID");
                }
            }
        }

        [Column(Storage = "_SubType_ID", DbType = "SmallInt")]
        public short? SubType_ID
        {
            get
            {
                return this._SubType_ID;
            }
            set
            {
                if ((this._SubType_ID != value))
                {
                    this.SendPropertyChanging();
                    this._SubType_ID = value;
                    this.SendPropertyChanged("SubType_ID");
                }
            }
        }

        [Column(Storage = "_CreatedTimeStamp", DbType = "DateTime NOT NULL")]
        public DateTime CreatedTimeStamp
        {
            get
            {
                return this._CreatedTimeStamp;
            }
            set
            {
                if ((this._CreatedTimeStamp != value))
                {
                    this.SendPropertyChanging();
                    this._CreatedTimeStamp = value;
                    this.SendPropertyChanged("CreatedTimeStamp");
                }
            }
        }

        [Column(Storage = "_IsSystemGenerated", DbType = "Bit NOT NULL")]
        public bool IsSystemGenerated
        {
            get
            {
                return this._IsSystemGenerated;
            }
            set
            {
                if ((this._IsSystemGenerated != value))
                {
                    this.SendPropertyChanging();
                    this._IsSystemGenerated = value;
                    this.SendPropertyChanged("IsSystemGenerated");
                }
            }
        }

        #endregion

        #region Change Notification Implementation

        public event PropertyChangingEventHandler PropertyChanging;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raised with the shared empty-name arguments before any field changes, so listeners learn
        /// that the entity is about to change, not which property.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        /// <summary>
        /// Unlike the changing event, this one carries the name of the property that was just
        /// written.
        /// </summary>
        protected virtual void SendPropertyChanged(String propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion
    }
}

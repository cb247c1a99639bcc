using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.PropertiesDialogs.Global;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// IndicatorIcon object. It shows indicators on maps of all of the
    /// linked points defined in the "all points" list
    /// </summary>
    public class IndicatorIcon : AccessBO
    {
        public List<IndicatorIconPoint> AllPoints
        {
            get { return _allPoints; }
            set { _allPoints = value; }
        }

        private List<IndicatorIconPoint> _allPoints = new List<IndicatorIconPoint>();

    #region constructors

        /// <summary>
        /// Defaulted constructor
        /// </summary>
        public IndicatorIcon() { }

        /// <summary>
        /// LinkNode Constructor
        /// </summary>
        /// <param name="linkNode">Tree node instance</param>
        public IndicatorIcon(LinkNode linkNode)
            : base(linkNode)
        {
            // The tree node supplies the identity, so the stored record and its linked points are
            // loaded at once.
            Read();
        }

        /// <summary>
        /// Standard constructor
        /// </summary>
        /// <param name="databaseId">Database Id</param>
        /// <param name="parent">Parent object</param>
        public IndicatorIcon(int databaseId, object parent)
            : base(databaseId, parent)
        {
            // Builds the database record when none exists for this ID yet, otherwise loads it.
            ReadCreateIfAbsent();
        }

    #endregion constructors

        /// <summary>
        /// Gets the next available indicator icon node ID.
        /// </summary>
        public static short GetNextIndicatorIconNodeId()
        {
            List<short> results;
            short newId = 100;
            using (var dataContext = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Only nodes in namespace 163 are considered, ordered by Node_ID ascending, so the
                // last element is the highest ID in use. With no such nodes the first ID is 100.
                results = dataContext.Nodes.Where(s => s.NameSpace_ID == NameSpaceIdEnum.IndicatorIcon).OrderBy(s1 => s1.Node_ID).Select(s2 => s2.Node_ID).ToList();
            }
            if (results.Count > 0)
            {
                var last = results[results.Count - 1];
                // The next ID is one past the highest existing one, so gaps left by deletions are
                // never reused. For example, IDs 100, 101 and 105 give 106. At 32767 the cast
                // wraps to a negative short.
                newId = (short) (last + 1);
            }
            return newId;
        }

        /// <summary>
        /// Deletes the linked points.
        /// </summary>
        private void DeleteLinkedPoints()
        {
            using (var conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();
                using (var cmd = new SqlCommand("delete from dbo.Indicator_Icon where II_ID = @nodeId", conn))
                {
                    cmd.Parameters.AddWithValue("@nodeId", Node_ID);
                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Write the linked points to the DB
        /// </summary>
        [Localizable(false)]
        private void WriteLinkedPoints()
        {
            // An empty point list writes nothing, so after the delete in Update the icon is left
            // with no linked points.
            if (_allPoints.Count <= 0)
            {
                return;
            }
            // All points go into one batch of INSERT statements, one per point, sent in a single
            // command. The column order must match the Indicator_Icon table: icon ID, point node,
            // namespace, map.
            var batch = _allPoints.Aggregate("",
                (current, point) => (current + "INSERT INTO dbo.Indicator_Icon VALUES (" +
                                     Node_ID + "," +
                                     point.NodeId + "," +
                                     point.NamespaceId + "," +
                                     point.MapId + ");"));

            using (var conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();
                using (var cmd = new SqlCommand(batch, conn))
                {
                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Deletes the indicator icon links for the specified node.
        /// </summary>
        /// <param name="namespaceId">Specified Namespace</param>
        /// <param name="nodeId">Specified Node</param>
        public static void DeleteIndicatorIconLinks(short namespaceId, short nodeId)
        {
            using (var conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();
                // Removes every link to the given point from all indicator icons, so a deleted
                // point leaves no icon referring to it.
                using (var cmd = new SqlCommand(@"delete from Indicator_Icon
                                                    where NameSpace_ID = @namespaceId and Point_Node_ID = @nodeId", conn))
                {
                    cmd.Parameters.AddWithValue("@namespaceId", namespaceId);
                    cmd.Parameters.AddWithValue("@nodeId", nodeId);
                    cmd.ExecuteNonQuery();
                }
                conn.Close();
            }
        }

        /// <summary>
        /// Get the proper properties dialog.
        /// </summary>
        /// <returns>IndicatorIcon Properties dialog</returns>
        public override PropertiesBase GetPropertiesDialog()
        {
            return new IndicatorIconProperties(this, true);
        }

        /// <summary>
        /// Get the proper actions dialog.
        /// </summary>
        /// <returns>IndicatorIcon Action dialog</returns>
        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            // Indicator icons offer no actions dialog.
            return null;
        }

        /// <summary>
        /// Create a new instance of this object in the database
        /// </summary>
        public override void Create()
        {
            try
            {
                // Without a parent collection there is no name or link to attach to, so nothing is
                // created.
                if (Parent == null)
                    return;
                string name = ((AccessBOCollection)Parent).ChildName;
                // The name embeds the node ID, for example "Indicator(ID: 104)" when ChildName is
                // "Indicator".
                Name = name + "(ID: " + Node_ID + ")";
                Description = Constant.Description + name;
                base.Create();
                // The link node is attached only after the base record exists.
                AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.Map, false);
            }
            catch (TelmeVan.Data.CreateDataException ex)
            {
                // document/raise only once
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }
            catch (Exception ex)
            {
                // Any other failure is wrapped so the handler sees one exception type; it is
                // rethrown only when the handler says so.
                TelmeVan.Data.CreateDataException dae = new TelmeVan.Data.CreateDataException(ex, Constant.ExceptionFailAccessBoCreate, GetType().Name);
                if (AppContext.One.ExHandler.Handle(dae))
                {
                    // document and raise
                    throw dae;
                }
            }
        }

        /// <summary>
        /// Read the details of this object from the database
        /// </summary>
        public override void Read()
        {
            base.Read();
            // The list is replaced rather than cleared, so a list handed out earlier through
            // AllPoints keeps its old contents.
            _allPoints = new List<IndicatorIconPoint>();
            using (var conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();
                using (var cmd = new SqlCommand("SELECT Point_Node_ID, NameSpace_ID, Map_ID FROM dbo.Indicator_Icon WHERE II_ID = @nodeId", conn))
                {
                    cmd.Parameters.AddWithValue("@nodeId", Node_ID);
                    using (var reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            _allPoints.Add(new IndicatorIconPoint(
                                Convert.ToInt16(reader["Point_Node_ID"]),
                                Convert.ToInt16(reader["NameSpace_ID"]),
                                Convert.ToInt16(reader["Map_ID"])));
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Update the changes made within this instance to the database
        /// </summary>
        public override void Update()
        {
            // Update replaces all links: existing rows are deleted, then the current list is
            // inserted. Reversing the order would delete the rows just written.
            DeleteLinkedPoints();
            WriteLinkedPoints();
            base.Update();
        }

        /// <summary>
        /// Delete this object from the database
        /// </summary>
        public override void Delete()
        {
            // Linked-point rows are removed before the base record that owns them.
            DeleteLinkedPoints();
            base.Delete();
        }
    }
}

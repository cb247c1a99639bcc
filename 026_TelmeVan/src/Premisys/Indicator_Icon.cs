/*
 * Maps dbo.Indicator_Icon link rows for LINQ to SQL. Each row ties an icon id (II_ID, matched
 * against nodes of namespace 163) to one point node whose kind is given by NameSpace_ID.
 * IndicatorIcons and Enumerate return the raw rows. Read and ReadFromPointNodeId resolve the links
 * into separate dictionaries of door readers, monitor points and cabinet nodes keyed by
 * Point_Node_ID, then return a new Indicator_Icon that carries those dictionaries. Each static
 * member opens its own PremisysDataContext and finishes its queries before disposing it.
 */
using System.Collections.Generic;
using System.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{

    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Indicator_Icon")]
    public class Indicator_Icon : AccessUIBase
    {
        /// <summary>
        /// Namespace of the icon nodes; it serves as NamespaceId and filters the Node rows that
        /// II_ID is joined to.
        /// </summary>
        private const short _namespaceId = 163;

        private short _II_ID;

        private short _Point_Node_ID;

        private short _NameSpace_ID;

        private short? _Map_ID;

        public override short Id
        {
            get { return II_ID; }
        }

        public override short NamespaceId
        {
            get { return _namespaceId; }
        }

        /// <summary>
        /// These dictionaries are assigned only in Read and ReadFromPointNodeId; rows from
        /// IndicatorIcons or Enumerate leave them null.
        /// </summary>
        public Dictionary<short, AccessControlReader> LinkedACRPointDictionary { get; private set; }

        public Dictionary<short, MonitorPoint> LinkedMonitorPointDictionary { get; private set; }

        public Dictionary<short, Node> LinkedRackDictionary { get; private set; }

        public Dictionary<short, short> LinkedRackMPCountDictionary { get; private set; }

        /// <summary>
        /// Each get runs the query again and builds a new list.
        /// </summary>
        public static List<Indicator_Icon> IndicatorIcons
        {
            get
            {
                List<Indicator_Icon> list = new List<Indicator_Icon>();
                using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The inner join keeps only icon rows whose II_ID matches a node of namespace
                    // 163 and drops the rest.
                    var data = from iis in db.Indicator_Icons
                               join node in db.Nodes on iis.II_ID equals node.Node_ID
                               where node.NameSpace_ID == _namespaceId
                               select iis;
                    // Any issues a separate query; when it is false, the empty list created above
                    // is returned, so the result is never null.
                    if (data.Any())
                    {
                        list = data.ToList();
                    }
                }
                return list;
            }
        }

        public static List<Indicator_Icon> Enumerate()
        {
            List<Indicator_Icon> list = new List<Indicator_Icon>();
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Unlike IndicatorIcons, this loads all link rows with no namespace filter.
                List<Indicator_Icon> iiList = db.Indicator_Icons.ToList();
                List<Node> nodeList = Node.Enumerate(new List<short> { _namespaceId });

                foreach (Indicator_Icon ii in iiList)
                {
                    // Linear search per row. When no node of namespace 163 has this id, _node is
                    // set to null and the row is still added.
                    ii._node = nodeList.FirstOrDefault(n => n.Node_ID == ii.II_ID);
                    list.Add(ii);
                }
            }
            return list;
        }

        public static Indicator_Icon Read(short indicatoriconId)
        {
            Indicator_Icon indicatoriconData = null;
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // The id must name a node of namespace 163. If none exists, node is null and
                // reading node.Node_ID in the initializer below throws NullReferenceException.
                Node node = db.Nodes.FirstOrDefault(s => s.NameSpace_ID == _namespaceId && s.Node_ID == indicatoriconId);
                // ToList loads the door link rows first, so the join with AccessControlReaders
                // runs in memory through LINQ to Objects, which enumerates that whole table.
                var acrData = from pointnode in db.Indicator_Icons.Where(ii => ii.II_ID == indicatoriconId && ii.NameSpace_ID == NameSpaceIdEnum.Door).ToList()
                              join acr in db.AccessControlReaders on pointnode.Point_Node_ID equals acr.ACR_ID
                              select new { pointnode, acr };
                // Keyed by Point_Node_ID; if this icon links the same reader twice, ToDictionary
                // throws ArgumentException, unlike the grouped form in ReadFromPointNodeId.
                Dictionary<short, AccessControlReader> acrDict = acrData.ToDictionary(acrpoint => acrpoint.pointnode.Point_Node_ID, acrpoint => acrpoint.acr);

                var monitorPointData = from pointnode in db.Indicator_Icons.Where(ii => ii.II_ID == indicatoriconId && ii.NameSpace_ID == NameSpaceIdEnum.MonitorPoint).ToList()
                                       join monitorPoint in db.MonitorPoints on pointnode.Point_Node_ID equals monitorPoint.MonitorPoint_ID
                                       select new { pointnode, monitorPoint };
                // Same shape as the door lookup: monitor point links are joined in memory on
                // MonitorPoint_ID, and a repeated Point_Node_ID throws.
                Dictionary<short, MonitorPoint> monitorPointDict = monitorPointData.ToDictionary(mppoint => mppoint.pointnode.Point_Node_ID, mppoint => mppoint.monitorPoint);

                Dictionary<short, Node> rackDict = new Dictionary<short, Node>();
                Dictionary<short, short> rackMPCountDict = new Dictionary<short, short>();

                List<Indicator_Icon> rackIndicatorList = db.Indicator_Icons.Where(ii => ii.II_ID == indicatoriconId && ii.NameSpace_ID == NameSpaceIdEnum.Cabinet).ToList();
                // Left as a query, so each pass of the outer loop below runs it against the
                // database again.
                IQueryable<Node> rackList = db.Nodes.Where(s => s.NameSpace_ID == NameSpaceIdEnum.Cabinet);

                foreach (Indicator_Icon rackIndicator in rackIndicatorList)
                {
                    foreach (Node rack in rackList)
                    {
                        // Example: a cabinet link row with Point_Node_ID 7 matches the cabinet
                        // node with Node_ID 7, so both dictionaries get key 7, one holding the
                        // node and the other the monitor point count from Cabinet.Read.
                        if (rack.Node_ID == rackIndicator.Point_Node_ID)
                        {
                            Cabinet cabinet = Cabinet.Read(rack.Node_ID);
                            // Add throws ArgumentException if this icon links the same cabinet
                            // twice; the count is narrowed to short.
                            rackMPCountDict.Add(rack.Node_ID, (short)cabinet.MonitorPointDictionary.Count);
                            rackDict.Add(rackIndicator.Point_Node_ID, rack);
                            // Stops scanning cabinet nodes at the first one with that id.
                            break;
                        }
                    }
                }
                // Only II_ID and the dictionaries are set; Point_Node_ID, NameSpace_ID and Map_ID
                // keep their default values.
                indicatoriconData = new Indicator_Icon { II_ID = node.Node_ID, LinkedACRPointDictionary = acrDict, LinkedMonitorPointDictionary = monitorPointDict, LinkedRackDictionary = rackDict, LinkedRackMPCountDictionary = rackMPCountDict };
            }
            return indicatoriconData;
        }

        public static Indicator_Icon ReadFromPointNodeId(short PointNodeId)
        {
            Indicator_Icon indicatoriconData = null;
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Every row selected has Point_Node_ID equal to PointNodeId, so each dictionary
                // holds at most that one key. Several rows linking it in the same namespace
                // collapse into that one key.
                var acrData = from pointnode in db.Indicator_Icons.Where(ii => ii.Point_Node_ID == PointNodeId && ii.NameSpace_ID == NameSpaceIdEnum.Door).ToList()
                              join acr in db.AccessControlReaders on pointnode.Point_Node_ID equals acr.ACR_ID
                              select new { pointnode, acr };
                Dictionary<short, AccessControlReader> acrDict = acrData.GroupBy(acrpoint => acrpoint.pointnode.Point_Node_ID).ToDictionary(g => g.Key, g => g.First().acr);

                var monitorPointData = from pointnode in db.Indicator_Icons.Where(ii => ii.Point_Node_ID == PointNodeId && ii.NameSpace_ID == NameSpaceIdEnum.MonitorPoint).ToList()
                                       join monitorPoint in db.MonitorPoints on pointnode.Point_Node_ID equals monitorPoint.MonitorPoint_ID
                                       select new { pointnode, monitorPoint };
                Dictionary<short, MonitorPoint> monitorPointDict = monitorPointData.GroupBy(mppoint => mppoint.pointnode.Point_Node_ID).ToDictionary(g => g.Key, g => g.First().monitorPoint);

                Dictionary<short, Node> rackDict = new Dictionary<short, Node>();
                Dictionary<short, short> rackMPCountDict = new Dictionary<short, short>();

                // Every cabinet link row selected here has the same Point_Node_ID, so the loop
                // below can only write the key PointNodeId.
                List<Indicator_Icon> rackIndicatorList = db.Indicator_Icons.Where(ii => ii.Point_Node_ID == PointNodeId && ii.NameSpace_ID == NameSpaceIdEnum.Cabinet).ToList();
                IQueryable<Node> rackList = db.Nodes.Where(s => s.NameSpace_ID == NameSpaceIdEnum.Cabinet);

                foreach (Indicator_Icon rackIndicator in rackIndicatorList)
                {
                    foreach (Node rack in rackList)
                    {
                        if (rack.Node_ID == rackIndicator.Point_Node_ID)
                        {
                            Cabinet cabinet = Cabinet.Read(rack.Node_ID);
                            // Indexer assignment overwrites instead of throwing, so several icons
                            // linking the same cabinet leave a single entry.
                            rackMPCountDict[rack.Node_ID] = (short)cabinet.MonitorPointDictionary.Count;
                            rackDict[rackIndicator.Point_Node_ID] = rack;
                            break;
                        }
                    }
                }
                // No node lookup happens here, so II_ID stays 0 and the result does not say which
                // icon holds the links.
                indicatoriconData = new Indicator_Icon { LinkedACRPointDictionary = acrDict, LinkedMonitorPointDictionary = monitorPointDict, LinkedRackDictionary = rackDict };
            }
            return indicatoriconData;
        }

        /// <summary>
        /// IndicatorIcons and Enumerate match this against Node.Node_ID in namespace 163.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_II_ID", DbType="SmallInt NOT NULL")]
        public short II_ID
        {
            get
            {
                return this._II_ID;
            }
            set
            {
                if ((this._II_ID != value))
                {
                    this._II_ID = value;
                }
            }
        }

        /// <summary>
        /// Id of the linked point. Read and ReadFromPointNodeId match it to ACR_ID, MonitorPoint_ID
        /// or a cabinet Node_ID, depending on NameSpace_ID.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Point_Node_ID", DbType="SmallInt NOT NULL")]
        public short Point_Node_ID
        {
            get
            {
                return this._Point_Node_ID;
            }
            set
            {
                if ((this._Point_Node_ID != value))
                {
                    this._Point_Node_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt NOT NULL")]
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
                    this._NameSpace_ID = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Map_ID", DbType="SmallInt")]
        public short? Map_ID
        {
            get
            {
                return this._Map_ID;
            }
            set
            {
                if ((this._Map_ID != value))
                {
                    this._Map_ID = value;
                }
            }
        }
    }
}

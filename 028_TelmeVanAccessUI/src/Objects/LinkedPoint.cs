using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Objects
{
    /// <summary>
    /// A hardware point as the device links of a plug-in device list it: where it stands, whether
    /// it is linked to the device and whether the device is its default one.
    /// </summary>
    public class LinkedPoint
    {
        public short Namespace_ID { get; set; }
        public short Node_ID { get; set; }
        public string Site_Name { get; set; }
        public string Channel_Name { get; set; }
        public string Controller_Name { get; set; }
        public string Point_Type { get; set; }
        public string Point_Name { get; set; }
        public bool IsLinked { get; set; }
        public bool IsDefault { get; set; }

        public string Site => Site_Name;
        public string Channel => Channel_Name;
        public string Controller => Controller_Name;
        public string Point => Point_Name;

        /// <summary>
        /// True when the search text stands, in any case, in one of the point's shown columns.
        /// </summary>
        public bool Match(string searchText)
        {
            var text = searchText.ToUpperInvariant();
            return new[] { Site_Name, Channel_Name, Controller_Name, Point_Type, Point_Name }
                .Any(value => value != null && value.ToUpperInvariant().Contains(text));
        }

        /// <summary>
        /// The points the user may see, each marked when linked to the plug-in device; a null user
        /// (the security administrator) sees all.
        /// </summary>
        public static List<LinkedPoint> EnumerateForPluginDevice(short deviceNamespaceId, short deviceNodeId, Guid? userId)
        {
            var points = new List<LinkedPoint>();
            using (var connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            using (var command = new SqlCommand("ID_EnumPointsForPluginDevice", connection) { CommandType = CommandType.StoredProcedure })
            {
                command.Parameters.Add(new SqlParameter("@PluginDeviceNamespace_Id", SqlDbType.SmallInt) { Value = deviceNamespaceId });
                command.Parameters.Add(new SqlParameter("@PluginDeviceNode_Id", SqlDbType.SmallInt) { Value = deviceNodeId });
                command.Parameters.Add(new SqlParameter("@User_ID", SqlDbType.UniqueIdentifier) { Value = (object)userId ?? DBNull.Value });
                connection.Open();
                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        points.Add(new LinkedPoint
                        {
                            Namespace_ID = Convert.ToInt16(reader["Namespace_ID"]),
                            Node_ID = Convert.ToInt16(reader["Node_ID"]),
                            Site_Name = reader["Site_Name"] as string,
                            Channel_Name = reader["Channel_Name"] as string,
                            Controller_Name = reader["Controller_Name"] as string,
                            Point_Type = reader["Point_Type"] as string,
                            Point_Name = reader["Point_Name"] as string,
                            IsLinked = Convert.ToInt32(reader["IsLinked"]) != 0,
                            IsDefault = reader["IsDefault"] != DBNull.Value && Convert.ToBoolean(reader["IsDefault"]),
                        });
                    }
                }
            }
            return points;
        }

        /// <summary>
        /// True when a stored link of the device belongs to a point that is no longer linked.
        /// </summary>
        public static bool CheckNeedToDeleteLinks(List<LinkedPoint> points, short deviceNamespaceId, short deviceNodeId)
        {
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var links = DeviceLinks(context, deviceNamespaceId, deviceNodeId).ToList();
                return points.Any(p => !p.IsLinked && links.Any(l => l.Namespace_ID == p.Namespace_ID && l.Node_ID == p.Node_ID));
            }
        }

        /// <summary>
        /// Stores the device's links as the points say. A point made default here takes the place
        /// of another device's default link; those links are given back in deletedLinks, and are
        /// only deleted (and the links saved) when includeDeletedLinks is set. Returns false when
        /// such links exist and were not to be deleted.
        /// </summary>
        public static bool UpdateLinkedPoints(List<LinkedPoint> points, short deviceNamespaceId, short deviceNodeId,
            bool includeDeletedLinks, out Dictionary<LinkedPoint, PluginPointDeviceLink> deletedLinks)
        {
            deletedLinks = new Dictionary<LinkedPoint, PluginPointDeviceLink>();
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                foreach (var point in points.Where(p => p.IsLinked && p.IsDefault))
                {
                    var otherDefault = context.PluginPointDeviceLinks.FirstOrDefault(l =>
                        l.Namespace_ID == point.Namespace_ID && l.Node_ID == point.Node_ID && l.IsDefault == true &&
                        !(l.PluginDeviceNamespace_Id == deviceNamespaceId && l.PluginDeviceNode_Id == deviceNodeId));
                    if (otherDefault != null)
                        deletedLinks.Add(point, otherDefault);
                }
                if (deletedLinks.Count > 0 && !includeDeletedLinks)
                    return false;

                context.PluginPointDeviceLinks.DeleteAllOnSubmit(deletedLinks.Values);
                var links = DeviceLinks(context, deviceNamespaceId, deviceNodeId).ToList();
                foreach (var point in points)
                {
                    var link = links.FirstOrDefault(l => l.Namespace_ID == point.Namespace_ID && l.Node_ID == point.Node_ID);
                    if (!point.IsLinked)
                    {
                        if (link != null)
                            context.PluginPointDeviceLinks.DeleteOnSubmit(link);
                    }
                    else if (link == null)
                    {
                        context.PluginPointDeviceLinks.InsertOnSubmit(new PluginPointDeviceLink
                        {
                            Namespace_ID = point.Namespace_ID,
                            Node_ID = point.Node_ID,
                            PluginDeviceNamespace_Id = deviceNamespaceId,
                            PluginDeviceNode_Id = deviceNodeId,
                            IsDefault = point.IsDefault,
                        });
                    }
                    else
                    {
                        link.IsDefault = point.IsDefault;
                    }
                }
                context.SubmitChanges();
            }
            return true;
        }

        private static IQueryable<PluginPointDeviceLink> DeviceLinks(PremisysDataContext context, short deviceNamespaceId, short deviceNodeId)
        {
            return context.PluginPointDeviceLinks.Where(l => l.PluginDeviceNamespace_Id == deviceNamespaceId && l.PluginDeviceNode_Id == deviceNodeId);
        }
    }
}

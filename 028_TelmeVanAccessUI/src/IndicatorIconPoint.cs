namespace TelmeVan.AccessUI
{
    /// <summary>
    /// A point linked to an indicator icon on a map.
    /// </summary>
    public struct IndicatorIconPoint
    {
        /// <summary>
        /// The node ID of the linked point
        /// </summary>
        public short NodeId;

        /// <summary>
        /// The namespace of the linked point
        /// </summary>
        public short NamespaceId;

        /// <summary>
        /// The map the point is shown on
        /// </summary>
        public short MapId;

        /// <summary>
        /// Standard constructor
        /// </summary>
        /// <param name="nodeId">Node ID of the point</param>
        /// <param name="namespaceId">Namespace of the point</param>
        /// <param name="mapId">Map ID</param>
        public IndicatorIconPoint(short nodeId, short namespaceId, short mapId)
        {
            // A plain value type with no validation; all three IDs are stored as given, so a zero
            // or negative ID passes through unchanged to the Indicator_Icon rows written from it.
            NodeId = nodeId;
            NamespaceId = namespaceId;
            MapId = mapId;
        }
    }
}

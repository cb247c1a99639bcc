/*
 * Holds a node id, namespace id and ACR name, all settable.
 */
namespace TelmeVan.AccessUI.Objects
{
    public class CardAcrAssignment
    {
        public short NodeId { get; set; }
        public short NamespaceId { get; set; }
        public string AcrName { get; set; }
    }
}

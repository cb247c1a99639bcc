/*
 * Pairs a point node with a selection flag, forming one row of a selectable point list.
 */
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Wpf.Helper
{
    public class PointListItem
    {
        public Node Node { get; set; }

        public bool IsSelected { get; set; }

        public PointListItem(bool isSelected, Node node)
        {
            IsSelected = isSelected;
            Node = node;
        }
    }
}

/*
 * Pairs a controller node with a selection flag, forming one row of a selectable controller list.
 */
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Wpf.Helper
{
    public class ControllerListItem
    {
        public Node Node { get; set; }

        public bool IsSelected { get; set; }

        public ControllerListItem(bool isSelected, Node nodeController)
        {
            IsSelected = isSelected;
            Node = nodeController;
        }
    }
}

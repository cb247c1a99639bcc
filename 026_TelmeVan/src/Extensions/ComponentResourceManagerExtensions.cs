/*
 * Applies localized resources to a control using its Name as the resource key prefix, so Name must
 * match the keys in the resource file.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace TelmeVan.Extensions
{
    public static class ComponentResourceManagerExtensions
    {
        public static void ApplyResources(this ComponentResourceManager manager, Control control)
        {
            manager.ApplyResources(control, control.Name);
        }
    }
}

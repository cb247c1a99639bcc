/*
 * Holds one plugin entry for a combo box cell and draws a strip of plugin icons for a set of
 * entries. Entries are grouped by NamespaceId, and each group becomes one icon scaled to the cell
 * height, placed left to right. ToString returns an empty string, so a combo box listing these
 * items shows no text for them and the icons carry the information.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using TelmeVan.BusinessObject.ImageUtility;
using TelmeVan.PluginManager.Objects;

namespace TelmeVan.AccessUI.DataGrid
{
    public class PluginCellItem
    {
        public short PtNamespaceId { get; set; }
        public short PtNodeId { get; set; }

        public short NamespaceId { get; set; }

        public short Id { get; set; }

        public string Name { get; set; }

        public Bitmap PluginIcon { get; set; }

        public Bitmap PluginMultipleIcon { get; set; }

        public XDocument DeviceConfiguration { get; set; }

        public PluginAction Action { get; set; }

        public Rectangle CellBounds { get; set; }

        /// <summary>
        /// Properties are copied as they stand, so the bitmaps, DeviceConfiguration and the copied
        /// action configuration documents are the same objects as the source's. The Action is a new
        /// PluginAction, and the source's TargetNamespaceIds entries are added to it one at a time.
        /// </summary>
        public PluginCellItem Clone()
        {
            var item = new PluginCellItem
            {
                NamespaceId = NamespaceId,
                Id = Id,
                Name = Name,
                PluginIcon = PluginIcon,
                PluginMultipleIcon = PluginMultipleIcon,
                DeviceConfiguration = DeviceConfiguration,
                CellBounds = CellBounds,
                PtNamespaceId = PtNamespaceId,
                PtNodeId = PtNodeId
            };

            if (Action == null)
            {
                item.Action = null;
            }
            else
            {
                item.Action = new PluginAction
                {
                    ActionId = Action.ActionId,
                    EnableTest = Action.EnableTest,
                    ExecutionType = Action.ExecutionType,
                    Name = Action.Name,
                    PluginName = Action.PluginName,
                    IsMonitorTransaction = Action.IsMonitorTransaction,
                    IsMonitorControlDetails = Action.IsMonitorControlDetails,
                    IsAlarmAcknowledgement = Action.IsAlarmAcknowledgement,
                    MonitorTransactionActionConfig = Action.MonitorTransactionActionConfig,
                    MonitorControlDetailActionConfig = Action.MonitorControlDetailActionConfig,
                    AlarmAcknowledgementActionConfig = Action.AlarmAcknowledgementActionConfig
                };

                foreach (var entry in Action.TargetNamespaceIds)
                {
                    item.Action.TargetNamespaceIds.Add(entry.Key, entry.Value);
                }
            }

            return item;
        }

        public override string ToString()
        {
            return string.Empty;
        }

        public static void DrawRollupIcons(Graphics graphics, Rectangle cellBounds, DataGridViewComboBoxCell.ObjectCollection items)
        {
            var pluginCellItems = new List<PluginCellItem>();
            // In both collection overloads the foreach casts every entry to PluginCellItem, so an
            // item of any other type throws InvalidCastException.
            foreach (PluginCellItem item in items)
            {
                pluginCellItems.Add(item);
            }
            DrawRollupIcons(graphics, cellBounds, pluginCellItems);
        }

        public static void DrawRollupIcons(Graphics graphics, Rectangle cellBounds, ComboBox.ObjectCollection items)
        {
            var pluginCellItems = new List<PluginCellItem>();
            foreach (PluginCellItem item in items)
            {
                pluginCellItems.Add(item);
            }
            DrawRollupIcons(graphics, cellBounds, pluginCellItems);
        }

        public static void DrawRollupIcons(Graphics graphics, Rectangle cellBounds, List<PluginCellItem> items)
        {
            if (items.Count <= 0) return;
            // Entries that share a NamespaceId go into one list, so each namespace is drawn once
            // however many of its items the cell holds.
            var dict = new Dictionary<short, List<PluginCellItem>>();

            foreach (var item in items)
            {
                if (dict.ContainsKey(item.NamespaceId))
                {
                    dict[item.NamespaceId].Add(item);
                }
                else
                {
                    dict.Add(item.NamespaceId, new List<PluginCellItem> { item });
                }
            }

            var currentLeft = cellBounds.Left;
            foreach (var pair in dict)
            {
                Bitmap image = null;
                // A namespace with two or more items shows its first item's multiple icon; a
                // namespace with one item shows its plain icon.
                if (pair.Value.Count > 1)
                {
                    image = pair.Value[0].PluginMultipleIcon;
                }
                else
                {
                    image = pair.Value[0].PluginIcon;
                }

                // The target width keeps the image's aspect ratio at the cell height, using
                // integer division. For example, a 32×16 icon in a 20-pixel-high cell gives 20 *
                // 32 / 16 = 40 pixels.
                var adjustedImage = ImageUtilityCommon.ScaleBitmap(image, cellBounds.Height * image.Width / image.Height);

                graphics.DrawImage(adjustedImage, new Rectangle(currentLeft, cellBounds.Top, adjustedImage.Width, cellBounds.Height));

                // The next icon starts where this one ends.
                currentLeft += adjustedImage.Width;
            }
        }
    }
}

/*
 * Static UI helpers for plugin-linked points, plugin icons and MDI child placement. The icon
 * methods cache their images in the given ImageLists under string keys built from their arguments.
 * Repeat calls with the same arguments therefore reuse the stored image instead of creating it
 * again.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.PluginManager;
using TelmeVan.PluginManager.Attributes;
using TelmeVan.PluginManager.Enumerations;
using TelmeVan.Premisys;
using System.Windows.Forms;
using System.Windows;

namespace TelmeVan.AccessUI.Utilities
{
    public static class UIHelper
    {
        public static bool IsPointLinkedToPluginDevice(short pointNamespaceId, short pointNodeId, List<PluginPointDeviceLink> linkedDevices)
        {
            // A link counts only when both its namespace and node match and the plugin for its
            // device namespace is currently available. An empty list gives false.
            return linkedDevices.Any(ld => ld.Namespace_ID == pointNamespaceId && ld.Node_ID == pointNodeId
                                                && PluginManager.PluginManager.Instance.IsPluginAvailable(ld.PluginDeviceNamespace_Id));
        }

        /// <summary>
        /// Adds the bulleted image to both lists but returns the index from the small list, because
        /// the large-list result is overwritten. The two indexes can differ if the lists hold
        /// different keys.
        /// </summary>
        public static int GetPluginPointDeviceLinkImageIndex(ImageList largeImageList, ImageList smallImageList, 
            short namespaceId, short nodeId, int curImageIndex)
        {
            //  Large Icon...
            int imgIndex = GetPluginPointDeviceLinkImageIndex(largeImageList, namespaceId, nodeId, curImageIndex);

            // Small Icon...
            imgIndex = GetPluginPointDeviceLinkImageIndex(smallImageList, namespaceId, nodeId, curImageIndex);

            return imgIndex;
        }

        [Localizable(false)]
        private static int GetPluginPointDeviceLinkImageIndex(ImageList imageList, short namespaceId, short nodeId, int curImageIndex)
        {
            // With namespace 3, node 12 and image index 4, the key is
            // PluginPoint_NamespaceId_3_NodeId_12_ImageIndex_4, so one bulleted variant is stored
            // per point and source image.
            const string imageKey = "PluginPoint_NamespaceId_{0}_NodeId_{1}_ImageIndex_{2}";
            int imageIndex = -1;

            string iconImageKey = string.Format(imageKey, namespaceId, nodeId, curImageIndex);
            if (!imageList.Images.ContainsKey(iconImageKey))
            {
                Image image = imageList.Images[curImageIndex];
                imageList.Images.Add(iconImageKey, IconTransform.DrawBulletUpperRight(image, ResUI.PluginBullet));
            }

            imageIndex = imageList.Images.IndexOfKey(iconImageKey);

            return imageIndex;
        }
        
        [Localizable(false)]
        public static int GetPluginImageIndex(PluginManager.PluginManager manager, ImageList largeImageList, 
            ImageList smallImageList, short pluginNamespaceId, short iconId, PluginDeviceStates deviceState)
        {
            // The key includes iconId, so each icon for a plugin and state is cached separately.
            const string imageKey = "Plugin_{0}_Icon_{1}_State_{2}";
           
            int imageIndex = -1;
            string iconImageKey = string.Format(imageKey, pluginNamespaceId, iconId, deviceState);
            // When the key is missing, each list fetches its own copy of the image from the plugin
            // manager. Unlike the point link method, the index returned here comes from the large
            // list.
            if (!largeImageList.Images.ContainsKey(iconImageKey))
            {
                Image image = manager.RetrieveIconImage(pluginNamespaceId, iconId, deviceState);
                largeImageList.Images.Add(iconImageKey, image);
            }

            if (!smallImageList.Images.ContainsKey(iconImageKey))
            {
                Image image = manager.RetrieveIconImage(pluginNamespaceId, iconId, deviceState);
                smallImageList.Images.Add(iconImageKey, image);
            }

            imageIndex = largeImageList.Images.IndexOfKey(iconImageKey);

            return imageIndex;
        }

        /// <summary>
        /// Only MDI children move. The form is shifted 10 pixels down and right for each child of
        /// the same type in the parent, so two matches move it by 20. Other forms are left where
        /// they are.
        /// </summary>
        public static void ShiftWindowPosition(System.Windows.Forms.Form form)
        {
            if (form.IsMdiChild)
            {
                Type formType = form.GetType();
                int childCnt = 0;
                foreach (System.Windows.Forms.Form ctrl in form.MdiParent.MdiChildren)
                {
                    if (ctrl.GetType().Equals(formType)) { childCnt++; }
                }

                form.Top = form.Top + (10 * (childCnt));
                form.Left = form.Left + (10 * (childCnt));
            }



        }
    }
}

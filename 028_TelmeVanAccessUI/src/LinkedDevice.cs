using System.Linq;
using System.Xml.Linq;
using TelmeVan.Common.Security;
using TelmeVan.PluginManager;
using TelmeVan.PluginManager.Objects;
using TelmeVan.Premisys;
using System;
using System.Drawing;
using System.Windows;

using TelmeVan.AccessUI.Extensions;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI;

/// <summary>
/// A video device linked to an access point, holding what is needed to open its live view.
/// </summary>
internal sealed class LinkedDevice
{
    private static readonly PluginManager.PluginManager PluginManagerInstance = PluginManager.PluginManager.Instance;

    /// <summary>
    /// Gets/sets the name.
    /// </summary>
    public string? Name { get; internal set; }

    /// <summary>
    /// Gets the plugin device namespace id.
    /// </summary>
    public short NameSpaceId { get; private set; }

    /// <summary>
    /// Gets the plugin device node id.
    /// </summary>
    public short NodeId { get; private set; }

    /// <summary>
    /// Gets the point namespace id.
    /// </summary>
    public short PtNameSpaceId { get; private set; }

    /// <summary>
    /// Gets the point node id.
    /// </summary>
    public short PtNodeId { get; private set; }

    /// <summary>
    /// Gets the icon.
    /// </summary>
    public Bitmap? Icon { get; private set; }

    /// <summary>
    /// Gets the multiple plugin action icon.
    /// </summary>
    public Bitmap? MultiplicityIcon { get; private set; }

    /// <summary>
    /// Gets the device configuration.
    /// </summary>
    public XDocument? DeviceConfiguration { get; private set; }

    /// <summary>
    /// Gets the action id.
    /// </summary>
    public short ActionId { get; private set; }

    /// <summary>
    /// Gets the action configuration.
    /// </summary>
    public XDocument? ActionConfiguration { get; private set; }

    /// <summary>
    /// Returns true if this is the default device, or false if not.
    /// </summary>
    public bool IsPrimary { get; private set; }

    private LinkedDevice(PluginPointDeviceLink deviceLink)
    {
        var pluginAction = deviceLink.GetPluginAction();
        ActionId = (short)pluginAction.ActionId;
        ActionConfiguration = pluginAction.GetActionConfiguration();
        Name = deviceLink.Name;
        NameSpaceId = deviceLink.PluginDeviceNamespace_Id;
        NodeId = deviceLink.PluginDeviceNode_Id;
        PtNameSpaceId = deviceLink.Namespace_ID;
        PtNodeId = deviceLink.Node_ID;
        Icon = PluginManagerInstance.GetIcon(deviceLink.PluginDeviceNamespace_Id);
        MultiplicityIcon = PluginManagerInstance.RetrieveMultipleDeviceIcon(deviceLink.PluginDeviceNamespace_Id);
        // The stored plugin configuration must be valid XML; a parse failure aborts construction
        // of this device and of the whole list.
        DeviceConfiguration = XDocument.Parse(PluginManagerInstance.ReadPluginConfigurationFromDB(deviceLink.PluginDeviceNamespace_Id, deviceLink.PluginDeviceNode_Id));
        // A missing default flag counts as not primary.
        IsPrimary = deviceLink.IsDefault ?? false;
    }

    /// <summary>
    /// Devices whose plugin namespace is not loaded, or which the user may not use, are left out
    /// rather than reported.
    /// </summary>
    public static LinkedDevice[] CreateLinkedDevices(Guid userId, short pointNameSpaceId, short pointNodeId)
    {
        return PluginPointDeviceLink.GetLinkedDevicesWithName(userId, pointNameSpaceId, pointNodeId)
            .Where(dl =>
            {
                var plugin = PluginManagerInstance.GetNamespace(dl.PluginDeviceNamespace_Id);
                return plugin is not null && GroupSecurity.UserHasObjectPermission(dl.PluginDeviceNode_Id, plugin.UiID, AccessPermissionType.DevicePlugin);
            }).Select(dl => new LinkedDevice(dl)).ToArray();
    }

    public override string ToString()
    {
        return Name!;
    }

    /// <summary>
    /// Shows the live video associated with this device, or returns false on failure.
    /// </summary>
    public bool ShowLiveVideo(out string errorMessage)
    {
        errorMessage = string.Empty;
        // Reuses an open window for the same action and device instead of running the action
        // again.
        if (PluginWindowManager.Instance.ShowExistingWindow(ActionId, NameSpaceId, NodeId))
        {
            return true;
        }

        // On failure errorMessage carries the reason from ExecuteActionClientSide; the early
        // return above leaves it empty.
        var windowNullable = PluginManagerInstance.ExecuteActionClientSide(ActionId, NameSpaceId,
            DeviceConfiguration!, ActionConfiguration!, out errorMessage);
        if (windowNullable.IsNull())
        {
            return false;
        }

        // The point ids are passed so the window is tied to the access point that opened it.
        PluginWindowManager.Instance.ShowClientActionWindow(ActionId, NameSpaceId, NodeId, DeviceConfiguration!,
            ActionConfiguration!, windowNullable, PtNameSpaceId, PtNodeId);
        return true;
    }
}

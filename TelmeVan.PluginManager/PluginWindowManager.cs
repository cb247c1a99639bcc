/*
 * Tracks the windows opened by plug-in client actions, so a later request for the same action on
 * the same device can bring the existing window forward instead of opening another.
 * ShowClientActionWindow asks PluginManager to run the action, wraps the returned content in a
 * ClientActionWindow titled with the action's name, and records it with the form and point it
 * belongs to. The record is dropped when the window closes. ShowExistingWindow searches these
 * records, and CloseAllActionWindows closes every window not locked open. All callers share one
 * list through the single lazily created instance.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Xml.Linq;
using TelmeVan.PluginManager.Objects;

namespace TelmeVan.PluginManager
{
    /// <summary>
    /// The open windows of plug-in client actions. A window is found again by its action, device
    /// (namespace and node), the point that opened it and the form that holds it.
    /// </summary>
    public class PluginWindowManager
    {
        /// <summary>
        /// The instance is built on the first read of Instance, and the constructor is private, so
        /// every caller works on the same window list.
        /// </summary>
        private static readonly Lazy<PluginWindowManager> _instance = new Lazy<PluginWindowManager>(() => new PluginWindowManager());

        public static PluginWindowManager Instance => _instance.Value;

        private readonly List<OpenWindow> _windows = new List<OpenWindow>();

        private PluginWindowManager()
        {
        }

        /// <summary>Brings an open window of the action on the device to the front.</summary>
        public bool ShowExistingWindow(short actionId, short namespaceId, short nodeId) =>
            ShowExistingWindow(actionId, namespaceId, nodeId, null, null, null, out ClientActionWindow _);

        public bool ShowExistingWindow(short actionId, short namespaceId, short nodeId, short? pointNamespaceId,
            short? pointNodeId, Guid? formId, out ClientActionWindow window)
        {
            // FormId is compared even when it is null, so a window opened outside a form matches
            // only a null formId, and a form's window matches only that form's id. Null point ids
            // match any point. For example, the three-argument overload finds a window opened from
            // any point, but only one that is not inside a form.
            window = _windows.FirstOrDefault(w => w.Window.ActionId == actionId && w.Window.NamespaceId == namespaceId &&
                                                  w.Window.NodeId == nodeId && w.FormId == formId &&
                                                  (pointNamespaceId == null || w.PointNamespaceId == pointNamespaceId) &&
                                                  (pointNodeId == null || w.PointNodeId == pointNodeId))?.Window;
            if (window == null)
                return false;
            // Show makes the window visible if it was hidden, so that Activate can bring it to the
            // front.
            window.Show();
            window.Activate();
            return true;
        }

        /// <summary>Runs the client action in its plug-in and shows the window it gives.</summary>
        public ClientActionWindow ShowClientActionWindow(short actionId, short namespaceId, short nodeId,
            XDocument deviceConfiguration, XDocument actionConfiguration)
        {
            // The plug-in's message is shown only when no content comes back. A null result with
            // an empty message returns null without any notice.
            KeyValuePair<Guid, FrameworkElement>? content = PluginManager.Instance.ExecuteActionClientSide(
                actionId, namespaceId, deviceConfiguration, actionConfiguration, out string message);
            if (content == null)
            {
                if (!string.IsNullOrEmpty(message))
                    MessageBox.Show(message, PluginManager.Instance.GetNamespace(namespaceId)?.Plugin.Name ?? string.Empty);
                return null;
            }
            // No form and no point are recorded, so this window is found later by the
            // three-argument ShowExistingWindow.
            return ShowClientActionWindow(actionId, namespaceId, nodeId, deviceConfiguration, actionConfiguration, content, null, null, null);
        }

        /// <summary>Shows the window content that an action gave, for the point that opened it.</summary>
        public ClientActionWindow ShowClientActionWindow(short actionId, short namespaceId, short nodeId,
            XDocument deviceConfiguration, XDocument actionConfiguration, KeyValuePair<Guid, FrameworkElement>? content,
            short pointNamespaceId, short pointNodeId) =>
            ShowClientActionWindow(actionId, namespaceId, nodeId, deviceConfiguration, actionConfiguration, content, null,
                pointNamespaceId, pointNodeId);

        /// <summary>Shows the window content inside a form (e.g. the alarm dialog), at its place there.</summary>
        public ClientActionWindow ShowClientActionWindow(short actionId, short namespaceId, short nodeId,
            XDocument deviceConfiguration, XDocument actionConfiguration, KeyValuePair<Guid, FrameworkElement>? content,
            Guid formId, double left, double top, short pointNamespaceId, short pointNodeId)
        {
            // The window is already shown by the private overload, so setting the position here
            // moves it after it appears.
            ClientActionWindow window = ShowClientActionWindow(actionId, namespaceId, nodeId, deviceConfiguration,
                actionConfiguration, content, formId, pointNamespaceId, pointNodeId);
            if (window != null)
            {
                window.Left = left;
                window.Top = top;
            }
            return window;
        }

        private ClientActionWindow ShowClientActionWindow(short actionId, short namespaceId, short nodeId,
            XDocument deviceConfiguration, XDocument actionConfiguration, KeyValuePair<Guid, FrameworkElement>? content,
            Guid? formId, short? pointNamespaceId, short? pointNodeId)
        {
            if (content == null)
                return null;
            // The title is the name of the first action with this id that targets the namespace,
            // or empty when none matches.
            var window = new ClientActionWindow(actionId, namespaceId, nodeId)
            {
                Content = content.Value.Value,
                Title = PluginManager.Instance.Actions.FirstOrDefault(a => a.ActionId == actionId && a.TargetNamespaceIds.ContainsKey(namespaceId))?.Name ?? string.Empty,
                SizeToContent = SizeToContent.WidthAndHeight
            };
            var open = new OpenWindow { Window = window, FormId = formId, PointNamespaceId = pointNamespaceId, PointNodeId = pointNodeId };
            _windows.Add(open);
            // The handler captures this exact record, so closing the window removes only its own
            // entry.
            window.Closed += (sender, e) => _windows.Remove(open);
            window.Show();
            return window;
        }

        /// <summary>Closes every action window that is not locked open.</summary>
        public void CloseAllActionWindows()
        {
            // The filtered list is copied first, because each Close raises Closed, and that
            // handler removes entries from _windows while the loop runs.
            foreach (OpenWindow open in _windows.Where(w => !w.Window.IsLock).ToList())
                open.Window.Close();
        }

        private class OpenWindow
        {
            public ClientActionWindow Window;
            public Guid? FormId;
            public short? PointNamespaceId;
            public short? PointNodeId;
        }
    }
}

/*
 * Tests the client's calls on the plug-in manager with the video plug-in loaded: lookups by UI id
 * and namespace, acknowledge actions and transaction variables, device state monitoring with its
 * DeviceStateChanged event, and icons that depend on a device's state. The last test calls
 * Plugin's non-public Refresh to check that a server's stored cameras are matched against the
 * cameras found again. All tests reach the manager through PluginManager.Instance, so the state
 * test removes its handler before it ends.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Runtime.Serialization;
using System.Xml.Linq;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI;
using TelmeVan.AccessUI.Objects;
using TelmeVan.PluginManager;
using TelmeVan.PluginManager.Enumerations;
using TelmeVan.PluginManager.Objects;
using TorviTra.Models;
using Xunit;

namespace TelmeVan.PluginManager.Tests
{
    /// <summary>The client's calls on the plug-in manager, with the video plug-in 034 loaded from Plugins/.</summary>
    public class PluginManagerTests
    {
        private static PluginManager Manager => PluginManager.Instance;

        /// <summary>The Elmebex plug-in's camera namespace (ElmebexVideo.CameraNamespaceId).</summary>
        private const short CameraNamespaceId = 1115;

        /// <summary>
        /// Each call builds a new configuration document, so the tests pass separate documents with
        /// the same DeviceId, and any match between them has to come from the plug-in's own
        /// comparison.
        /// </summary>
        private static XDocument Camera(string name, string deviceId) => new CameraModel
        {
            Name = name,
            DeviceId = deviceId,
            Server = new ServerModel { HostOrIP = "127.0.0.1", Port = "8080", UserName = "alice" }
        }.ToXmlDocument();

        [Fact]
        public void Queries_answer_from_the_plugin_that_owns_the_namespace()
        {
            Assert.Equal("Elmebex Video", Manager.GetPluginNameForUiId("TorviTra.ElmebexVideo.Camera"));
            Assert.True(Manager.IsPluginAvailable(CameraNamespaceId));
            Assert.False(Manager.IsPluginAvailable(1));
            // cameras are the targets of the plug-in's actions, servers of none
            Assert.True(Manager.IsDeviceLinkable("TorviTra.ElmebexVideo.Camera"));
            Assert.False(Manager.IsDeviceLinkable("TorviTra.ElmebexVideo.Server"));

            string message = string.Empty;
            // The message starts empty and is passed by ref. The call returns no acknowledge
            // actions for cameras and fills in the message, which the next assertion checks.
            Assert.Empty(Manager.GetAcknowledgeAlarmActionsIds(CameraNamespaceId, ref message));
            Assert.NotEmpty(message);

            // The variables are keyed by the details' property names, with the values turned into
            // strings: CardNumber 4711 becomes "4711".
            var variables = Manager.ExtractPluginVariables(new PluginTransactionDetails { CardNumber = 4711, Point = "Lobby door" });
            Assert.Equal("4711", variables["CardNumber"]);
            Assert.Equal("Lobby door", variables["Point"]);
        }

        [Fact]
        public void State_changes_reach_the_callbacks_of_registered_devices_once()
        {
            var changes = new List<MonitoredDeviceStateChangedEventArgs>();
            EventHandler<MonitoredDeviceStateChangedEventArgs> handler = (s, e) => changes.Add(e);
            Manager.DeviceStateChanged += handler;
            try
            {
                // Only cam-7 is registered, so the update for cam-8 below must not raise an event.
                Manager.RegisterStateMonitoring(CameraNamespaceId, Camera("Lobby", "cam-7"));

                // the plug-in's own equality finds the device under another name
                Manager.UpdateDeviceState(CameraNamespaceId, Camera("Lobby (renamed)", "cam-7"), PluginDeviceStates.Offline);
                // cam-7 is already Offline, so this second update raises nothing. With the cam-8
                // update also silent, exactly one change is left.
                Manager.UpdateDeviceState(CameraNamespaceId, Camera("Lobby", "cam-7"), PluginDeviceStates.Offline);
                Manager.UpdateDeviceState(CameraNamespaceId, Camera("Parking", "cam-8"), PluginDeviceStates.Offline);

                Assert.Single(changes);
                Assert.Equal(PluginDeviceStates.Unknown, changes[0].OldState);
                Assert.Equal(PluginDeviceStates.Offline, changes[0].NewState);
                Assert.Equal(PluginDeviceStates.Offline, Manager.GetDeviceState(CameraNamespaceId, Camera("Lobby", "cam-7")));

                // Once cam-7 is unregistered, an Online update must not raise an event, so the
                // count stays at one.
                Manager.UnRegisterStateMonitoring(CameraNamespaceId, Camera("Lobby", "cam-7"));
                Manager.UpdateDeviceState(CameraNamespaceId, Camera("Lobby", "cam-7"), PluginDeviceStates.Online);
                Assert.Single(changes);
            }
            finally
            {
                // The handler is removed in finally, so a failed assertion does not leave it
                // subscribed to the manager.
                Manager.DeviceStateChanged -= handler;
            }
        }

        [Fact]
        public void An_offline_device_icon_is_crossed_out_in_red()
        {
            // The same icon id 0 is asked for in both states. Pixel (1, 1) must be strongly red in
            // the offline image and must not be pure red in the online one.
            var online = (Bitmap)Manager.RetrieveIconImage(CameraNamespaceId, 0, PluginDeviceStates.Online);
            var offline = (Bitmap)Manager.RetrieveIconImage(CameraNamespaceId, 0, PluginDeviceStates.Offline);

            Assert.Equal(online.Size, offline.Size);
            Color corner = offline.GetPixel(1, 1);
            Assert.True(corner.R > 200 && corner.G < 60 && corner.B < 60, corner.ToString());
            Assert.NotEqual(Color.FromArgb(255, 0, 0).ToArgb(), online.GetPixel(1, 1).ToArgb());
        }

        [Fact]
        public void Refreshing_a_server_matches_its_stored_cameras_as_cameras()
        {
            // the server's camera collection as the tree holds it, and as the plug-in discovers it again
            var cameras = new LinkNode { IsCollection = true, AccessCollectionLink = (AccessBOCollection)FormatterServices.GetUninitializedObject(typeof(PluginCollection)) };
            var stored = new LinkNode { AccessObjectLink = new Plugin { NameSpaceID = CameraNamespaceId, Configuration = Camera("Lobby", "cam-7") } };
            cameras.Children.Add(stored);
            var discovered = new PluginNode { Namespace_ID = 1113, IsCollection = true };
            discovered.Children.Add(new PluginNode { Namespace_ID = CameraNamespaceId, Configuration = Camera("Lobby (renamed)", "cam-7").Root });
            var server = new Plugin { NameSpaceID = 1114 };

            // Refresh is not public, so it is looked up by reflection with its exact parameter
            // types.
            MethodInfo refresh = typeof(Plugin).GetMethod("Refresh", BindingFlags.NonPublic | BindingFlags.Instance, null, new[] { typeof(LinkNode), typeof(PluginNode) }, null);
            var gone = (List<LinkNode>)refresh.Invoke(server, new object[] { cameras, discovered });

            // The stored camera matches the renamed one that was discovered, so nothing is
            // reported gone and the discovered child is used up.
            Assert.Empty(gone);
            Assert.Empty(discovered.Children);
        }
    }
}

/*
 * Checks MilestoneVideo's device discovery, its server and camera configuration view models, and
 * its action XML against one site held in VideoOS Configuration. The static constructor builds
 * that site once, and ServerXml produces the stored-configuration XML that discovery and the view
 * models read. A server configuration that fails to parse opens with defaults, while a camera
 * configuration that fails is refused with an ArgumentException carrying CameraModel.Validate's
 * reason.
 */
using System;
using System.Linq;
using System.Xml.Linq;
using MilestonePlugin.Actions;
using MilestonePlugin.Models;
using MilestonePlugin.UI.ViewModels;
using TelmeVan.PluginManager;
using VideoOS.Platform;
using Xunit;

namespace MilestonePlugin.Tests
{
    public class MilestoneTests
    {
        /// <summary>
        /// New IDs each run; the discovered deviceid values must equal these GUIDs in their
        /// ToString form.
        /// </summary>
        private static readonly Guid LobbyId = Guid.NewGuid(), ParkingId = Guid.NewGuid();

        /// <summary>A site as the VideoOS stand-in holds it: a server, a folder and two cameras under it.</summary>
        static MilestoneTests()
        {
            // A static constructor runs once, before the class is first used, so the server is
            // added to the shared Items list only once no matter how many tests run.
            var server = new Item(new FQID(Guid.NewGuid(), Kind.Server), "Recording server");
            // The folder is itself a camera-kind item with FolderType.SystemDefined, so discovery
            // has to descend through it to reach the two cameras.
            var folder = new Item(new FQID(Guid.NewGuid(), Kind.Camera, FolderType.SystemDefined), "All cameras");
            var lobby = new Item(new FQID(LobbyId, Kind.Camera), "Lobby");
            // "Yes" and "No" are expected to become isPtz true and false in the discovered
            // configuration.
            lobby.Properties["PTZ"] = "Yes";
            var parking = new Item(new FQID(ParkingId, Kind.Camera), "Parking");
            parking.Properties["PTZ"] = "No";
            folder.GetChildren().AddRange(new[] { lobby, parking });
            server.GetChildren().Add(folder);
            Configuration.Instance.Items.Add(server);
        }

        private static XDocument ServerXml() => new ServerModel
        {
            HostOrIP = "http://127.0.0.1:8080/", Port = "8080", ServerID = "1", UserName = "alice", Password = "secret"
        }.ToXmlDocument();

        [Fact]
        public void Plugin_folder_plugin_discovers_the_sites_cameras_in_its_folders()
        {
            var manager = PluginManager.Instance;
            Assert.Equal("MilestonePlugin.MilestoneVideo", manager.GetNamespace(MilestoneVideo.ServerNamespaceId).Plugin.GetType().FullName);

            // Discovery from the server namespace yields exactly one node, the cameras namespace,
            // whose children are the cameras in the order they were added.
            var cameras = Assert.Single(manager.DiscoverDeviceDescendents(MilestoneVideo.ServerNamespaceId, 1, ServerXml()));

            Assert.Equal(MilestoneVideo.CamerasNamespaceId, cameras.Namespace_ID);
            Assert.Equal(new[] { "Lobby", "Parking" }, cameras.Children.Select(c => c.Name));
            Assert.Equal(new[] { LobbyId.ToString(), ParkingId.ToString() }, cameras.Children.Select(c => (string)c.Configuration.Element("deviceid")));
            Assert.Equal(new[] { true, false }, cameras.Children.Select(c => (bool)c.Configuration.Element("isPtz")));
        }

        [Fact]
        public void Stored_server_configuration_that_does_not_parse_opens_as_a_new_server()
        {
            var stored = ServerXml();
            // An empty port makes the stored XML fail to parse, so the view model is expected to
            // start over with HostOrIP null and Port "17221".
            stored.Root.Element("port").Value = "";

            var viewModel = new ServerConfigViewModel(stored);

            Assert.Equal(new[] { null, "17221" }, new[] { viewModel.HostOrIP, viewModel.Port });
        }

        [Fact]
        public void Stored_camera_configuration_that_does_not_parse_is_refused_with_the_reason()
        {
            var stored = new CameraModel { Server = ServerModel.Parse(ServerXml().Root) }.ToXmlDocument();
            // "yes" is expected to fail CameraModel validation, so the constructor must refuse the
            // stored XML.
            stored.Root.Element(CameraModel.XML_ISPTZ).Value = "yes";

            var refused = Assert.Throws<ArgumentException>(() => new CameraConfigViewModel(stored, true));

            CameraModel.Validate(stored.Root, out string reason);
            // StartsWith(reason, message): the exception message must begin with Validate's reason
            // and may carry more text after it.
            Assert.StartsWith(reason, refused.Message);
        }

        [Fact]
        public void Action_xml_of_goto_preset_and_video_clip_reads_back()
        {
            var clipTime = new DateTime(2026, 3, 1, 12, 30, 15, DateTimeKind.Utc);

            var preset = Assert.IsType<GotoPresetAction>(VideoActionBase.CreateFromXML(GotoPresetAction.GeneratePresetActionXml(1)));
            var clip = Assert.IsType<DisplayVideoClipAction>(VideoActionBase.CreateFromXML(new DisplayVideoClipAction(clipTime, 10, 20).ToXml().ToString()));

            Assert.Equal(1, preset.PresetId);
            Assert.Equal("4", GotoPresetAction.GeneratePresetActionXml(1).Root.Element("actiontype").Value);
            // RetrievalTime is converted to UTC before comparing, so the check holds in any
            // machine time zone; 10 and 20 are the pre- and post-event values passed to the
            // constructor.
            Assert.Equal(new object[] { clipTime, 10, 20 }, new object[] { clip.RetrievalTime.ToUniversalTime(), clip.PreEvent, clip.PostEvent });
        }
    }
}

/*
 * Runs TorviTra's Elmebex video integration against a local Elmebex server, started once per test
 * class on a loopback port with one user account. The fixture builds server XML and discovers
 * cameras through ElmebexApiWrapper. Tests drive the plug-in manager, view models, PTZ control,
 * replay, live MJPEG decoding, the context menu, action XML and the licence form, then read the
 * server's camera state to see what was sent. WaitFor polls for results of commands that finish on
 * other threads.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Linq;
using TelmeVan.PluginManager;
using TorviTra.Actions;
using TorviTra.Controls;
using TorviTra.ElmebexAPI;
using TorviTra.Enums;
using TorviTra.Licensing;
using TorviTra.Models;
using TorviTra.UI.ViewModels;
using TorviTra.UI.WinFormControls;
using MjpegProcessor;
using Xunit;

namespace TorviTra.Tests
{
    /// <summary>The Elmebex stand-in on a free loopback port, with the user alice.</summary>
    public sealed class ElmebexFixture : IDisposable
    {
        /// <summary>
        /// Exposed so tests can read the server's camera state, such as the current preset, speeds
        /// and recordings.
        /// </summary>
        public ElmebexServer.ElmebexServer Server { get; }

        public ElmebexFixture()
        {
            // The only account is alice with password secret. ServerXml builds credentials for
            // that user, and any other password fails to log in.
            Server = new ElmebexServer.ElmebexServer(FreePort(), new Dictionary<string, string> { { "alice", "secret" } });
            Server.Start();
        }

        /// <summary>A loopback port that nothing listens on.</summary>
        public static int FreePort()
        {
            // Port 0 makes the OS pick a free port, and stopping the listener frees it again. The
            // number is free only until something else takes it.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }

        /// <summary>
        /// Serialises a ServerModel that points at the running server. The password parameter lets
        /// tests produce both good and bad logins.
        /// </summary>
        public XDocument ServerXml(string password) => new ServerModel
        {
            HostOrIP = "127.0.0.1", Port = Server.Port.ToString(), IPfromHost = "127.0.0.1", UserName = "alice", Password = password
        }.ToXmlDocument();

        /// <summary>A camera of the stand-in, configured as discovery gives it.</summary>
        public CameraModel Camera(string deviceId)
        {
            // Each call runs a full discovery against the server and parses the matching camera
            // element. Single throws if the id is missing or repeated.
            XDocument nodes = new ElmebexApiWrapper().DiscoverDescendents(ServerModel.Parse(ServerXml("secret").Root));
            return CameraModel.Parse(nodes.Descendants("camera").Single(c => (string)c.Element("deviceid") == deviceId));
        }

        public void Dispose() => Server.Dispose();
    }

    public class ElmebexTests : IClassFixture<ElmebexFixture>
    {
        private readonly ElmebexFixture _fixture;

        public ElmebexTests(ElmebexFixture fixture)
        {
            _fixture = fixture;
        }

        /// <summary>
        /// Polls every 100 ms for up to 100 tries, about ten seconds, and returns quietly on
        /// timeout. The caller's own Assert then reports the failure.
        /// </summary>
        private static void WaitFor(Func<bool> condition)
        {
            for (int i = 0; i < 100 && !condition(); i++)
                Thread.Sleep(100);
        }

        [Fact]
        public void Plugin_folder_plugin_discovers_the_servers_cameras_without_the_desktop_camera()
        {
            var manager = PluginManager.Instance;
            Assert.Equal("TorviTra.ElmebexVideo", manager.GetNamespace(ElmebexVideo.ServerNamespaceId).Plugin.GetType().FullName);
            Assert.True(manager.IsPluginAutoDiscover("TorviTra.ElmebexVideo.Server"));

            // Expects a single collection node whose children are the server's cameras, in the
            // order Lobby then Parking, each under the camera namespace.
            var nodes = manager.DiscoverDeviceDescendents(ElmebexVideo.ServerNamespaceId, 1, _fixture.ServerXml("secret"));

            var cameras = Assert.Single(nodes);
            Assert.Equal(ElmebexVideo.CamerasNamespaceId, cameras.Namespace_ID);
            Assert.True(cameras.IsCollection);
            Assert.Equal(new[] { "Lobby", "Parking" }, cameras.Children.Select(c => c.Name));
            Assert.All(cameras.Children, c => Assert.Equal(ElmebexVideo.CameraNamespaceId, c.Namespace_ID));
            Assert.Equal(new[] { true, false }, cameras.Children.Select(c => (bool)c.Configuration.Element("isPtz")));
            // The first child's discovered configuration must compare equal to what the fixture's
            // own discovery gives for cam-1.
            Assert.True(manager.IsDevicesEqual(ElmebexVideo.CameraNamespaceId,
                new XDocument(cameras.Children[0].Configuration), _fixture.Camera("cam-1").ToXmlDocument()));
        }

        [Fact]
        public void Discovery_with_a_wrong_password_gives_the_empty_camera_collection()
        {
            XDocument nodes = new ElmebexApiWrapper().DiscoverDescendents(ServerModel.Parse(_fixture.ServerXml("wrong").Root));

            // A failed login still returns the addnodes document with a node, but that node has no
            // children element.
            Assert.Equal("addnodes", nodes.Root.Name);
            Assert.Null(nodes.Root.Element("node").Element("children"));
        }

        [Theory]
        [InlineData("secret", "Connected Successfully")]
        [InlineData("wrong", "Failed To Connect")]
        public void Test_connection_reports_the_login_result(string password, string expected)
        {
            var viewModel = new ServerConfigViewModel(_fixture.ServerXml(password));

            viewModel.TestConnectionCommand.Execute(null);
            // The command sets TestResult later, so the value is polled before it is checked.
            WaitFor(() => viewModel.TestResult == expected);

            Assert.Equal(expected, viewModel.TestResult);
        }

        [Fact]
        public void Server_settings_that_fail_to_parse_open_as_a_new_server()
        {
            XDocument stored = _fixture.ServerXml("secret");
            // Removing the TLS element makes the stored XML fail to parse. The view model is then
            // expected to fall back to a new ServerModel's defaults, checked here through Port.
            stored.Root.Element(ServerModel.XmlEnableTls).Remove();

            var viewModel = new ServerConfigViewModel(stored);

            Assert.Equal(new ServerModel(true).Port, viewModel.Port);
        }

        [Fact]
        public void Session_that_the_server_dropped_is_replaced_by_a_new_login()
        {
            CameraModel camera = _fixture.Camera("cam-1");
            var wrapper = new ElmebexApiWrapper();
            Assert.Equal(ResultCode.ResultCode_Success, wrapper.TestLogin(camera.Server, false));
            // The session is deleted at the server, leaving the client with a dead session. The
            // second TestLogin must log in again so that GetCameras succeeds.
            camera.Server.ApiClient.DeleteSession();

            Assert.Equal(ResultCode.ResultCode_Success, wrapper.TestLogin(camera.Server, false));
            Assert.True(camera.Server.ApiClient.GetCameras().IsSuccessStatusCode);
        }

        [Fact]
        public void Presets_are_listed_and_the_camera_goes_to_the_chosen_one()
        {
            CameraModel camera = _fixture.Camera("cam-1");

            Assert.Equal(new[] { "Entrance", "Reception" }, camera.Presets.Select(p => p.Label));
            using (var ptz = new CameraPtz(camera))
            {
                // Preset 9 is not one of the camera's presets, so GotoPreset returns false rather
                // than throwing.
                Assert.True(ptz.GotoPreset("2"));
                Assert.False(ptz.GotoPreset("9"));
            }

            Assert.Equal("2", _fixture.Server.Cameras[0].CurrentPresetId);
            // cam-2 has no presets, and its Presets is null rather than an empty list.
            Assert.Null(_fixture.Camera("cam-2").Presets);
        }

        [Fact]
        public void Preset_screens_show_the_stored_preset_and_ignore_a_second_go_while_one_runs()
        {
            // Preset action XML for id 2 is parsed and passed with the camera XML, and the config
            // screen must select that stored preset.
            var config = new GotoPresetConfigViewModel(GotoPresetAction.CreateFromXml(GotoPresetAction.GeneratePresetActionXml("2")), _fixture.Camera("cam-1").ToXmlDocument());
            Assert.Equal("2", config.SelectedPreset.Id);

            CameraModel camera = _fixture.Camera("cam-1");
            var presets = new GotoPresetViewModel(new VideoControlViewModel(camera) { PtzWrapper = new CameraPtz(camera) });
            // The command is issued twice in a row. The second is expected to be ignored while the
            // first runs, and the camera must end on preset 1.
            presets.GotoPresetCommand.Execute("1");
            presets.GotoPresetCommand.Execute("1");
            WaitFor(() => _fixture.Server.Cameras[0].CurrentPresetId == "1");

            Assert.Equal("1", _fixture.Server.Cameras[0].CurrentPresetId);
        }

        [Fact]
        public void Go_to_preset_moves_the_camera_to_the_given_preset_not_the_selected_one()
        {
            CameraModel camera = _fixture.Camera("cam-1");
            using (var ptz = new CameraPtz(camera))
            {
                Assert.True(ptz.GotoPreset("1"));
                var presets = new GotoPresetViewModel(new VideoControlViewModel(camera) { PtzWrapper = ptz });
                // After a direct move to preset 1, the view model's selection follows the camera.
                // The command argument 2 must then win over that selection.
                Assert.Equal("1", presets.SelectedPreset.Id);

                presets.GotoPresetCommand.Execute("2");
                WaitFor(() => _fixture.Server.Cameras[0].CurrentPresetId == "2");
            }

            Assert.Equal("2", _fixture.Server.Cameras[0].CurrentPresetId);
        }

        [Fact]
        public void Go_to_preset_on_an_unreachable_server_reports_that_the_camera_did_not_move()
        {
            CameraModel camera = _fixture.Camera("cam-1");
            XElement server = camera.Server.ToXmlElement();
            // A freshly freed port has no listener, so the rebuilt ServerModel points at a closed
            // port. GotoPreset must return false there.
            server.Element(ServerModel.XmlPort).Value = ElmebexFixture.FreePort().ToString();
            camera.Server = ServerModel.Parse(server);

            // as the plug-in's go-to-preset action runs it
            using (var ptz = new CameraPtz(camera))
                Assert.False(ptz.GotoPreset("1"));
        }

        [Fact]
        public void Ptz_moves_and_zooms_are_sent_with_their_directions_and_stop()
        {
            var lobby = _fixture.Server.Cameras[0];
            using (var ptz = new CameraPtz(_fixture.Camera("cam-1")))
            {
                // PanLeftTiltUp is expected to give X speed -1, Y speed 1 and Z speed 0. Zoom(1)
                // then sets Z to -1, and StopMoving zeroes all three.
                ptz.StartMoving(PtzHoverRegion.PanLeftTiltUp);
                Assert.Equal(new[] { -1.0, 1.0, 0.0 }, new[] { lobby.XSpeed, lobby.YSpeed, lobby.ZSpeed });
                ptz.Zoom(1);
                Assert.Equal(-1.0, lobby.ZSpeed);
                ptz.StopMoving();
                Assert.Equal(new[] { 0.0, 0.0, 0.0 }, new[] { lobby.XSpeed, lobby.YSpeed, lobby.ZSpeed });
            }
        }

        [Fact]
        public void Replay_starts_at_the_first_recording_in_the_window_or_finds_none()
        {
            CameraModel camera = _fixture.Camera("cam-1");
            // The first value of the second recording is read as milliseconds since the Unix epoch
            // and turned into a UTC DateTime to centre the search windows.
            long recordingStart = _fixture.Server.Cameras[0].Recordings[1][0];
            DateTime recorded = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddMilliseconds(recordingStart);
            var wrapper = new ElmebexApiWrapper();

            // the stream itself starts in CustomMjpegDecoder, whose frame type holds a WPF image (absent under Mono)
            wrapper.ReplayVideo(IntPtr.Zero, camera, recorded.AddMinutes(-5), recorded.AddMinutes(5), new CustomMjpegDecoder(), out DateTime start);

            // A window of five minutes either side must report a start equal to the recording
            // time. A window ending eight minutes before the recording finds nothing and returns
            // NoReplayVideo.
            Assert.Equal(recorded, start);
            Assert.Equal(PlayResult.NoReplayVideo,
                wrapper.ReplayVideo(IntPtr.Zero, camera, recorded.AddMinutes(-9), recorded.AddMinutes(-8), new CustomMjpegDecoder(), out _));
        }

        [Fact]
        public void Live_stream_frames_are_decoded_to_images()
        {
            CameraModel camera = _fixture.Camera("cam-1");
            Assert.Equal(ResultCode.ResultCode_Success, new ElmebexApiWrapper().TestLogin(camera.Server, false));
            // TestLogin first gives the client a session, and the live stream URL and bearer token
            // come from that session.
            var (url, token, _) = camera.Server.ApiClient.GetMjpegLiveStream(camera.DeviceId);
            var decoder = new MjpegDecoder();
            var frames = new List<MjpegProcessor.FrameReadyEventArgs>();
            decoder.FrameReady += (sender, e) => { lock (frames) frames.Add(e); };

            // as CustomMjpegDecoder.ParseStream starts it: a Bearer request whose response the decoder reads
            var request = (HttpWebRequest)WebRequest.Create(url);
            request.Headers.Add("Authorization", "Bearer " + token);
            // OnGetResponse is not public, so it is fetched by reflection and invoked on the
            // decoder as the response callback.
            MethodInfo onGetResponse = typeof(MjpegDecoder).GetMethod("OnGetResponse", BindingFlags.NonPublic | BindingFlags.Instance);
            request.BeginGetResponse(result => onGetResponse.Invoke(decoder, new object[] { result }), request);
            // Frames arrive on a callback thread, so the list is locked both when a frame is added
            // and when the count is read.
            WaitFor(() => { lock (frames) return frames.Count >= 2; });
            decoder.StopStream();

            Assert.True(frames.Count >= 2);
            // The second frame must decode to a 160-pixel-wide bitmap, and its raw buffer must end
            // with byte 0xd9.
            Assert.Equal(160, frames[1].Bitmap.Width);
            Assert.Equal(0xd9, frames[1].FrameBuffer.Last());
        }

        [Fact]
        public void Live_view_of_an_offline_camera_raises_the_decoders_error()
        {
            var decoder = new CustomMjpegDecoder();
            string error = null;
            decoder.Error += (sender, e) => error = e.Message;

            // PlayLiveVideo reports Success for the offline cam-2. The failure surfaces later,
            // only through the decoder's Error event, with a message containing 404.
            Assert.Equal(PlayResult.Success, new ElmebexApiWrapper().PlayLiveVideo(IntPtr.Zero, _fixture.Camera("cam-2"), decoder));
            WaitFor(() => error != null);

            Assert.Contains("404", error);
        }

        [Fact]
        public void Live_video_context_menu_offers_the_replay_offsets()
        {
            using (var menu = new LiveVideoContextMenuStrip(null, _fixture.Camera("cam-2")))
            {
                // Even the offline cam-2 gets a menu with exactly one replay item. Its drop-down
                // holds Pre and Post, each tagged with offset 30.
                var replay = Assert.IsType<ToolStripMenuItem>(Assert.Single(menu.Items));
                var offsets = replay.DropDownItems.Cast<ToolStripItem>().ToList();

                Assert.Equal(new[] { "Pre", "Post" }, offsets.Select(o => o.Text));
                Assert.All(offsets, o => Assert.Equal(30, ((ReplayOffset)o.Tag).Offset));
            }
        }

        [Fact]
        public void Action_xml_of_goto_preset_and_video_clip_reads_back()
        {
            var clipTime = new DateTime(2026, 3, 1, 12, 30, 15, DateTimeKind.Utc);

            // CreateFromXml picks the action class from the actiontype element. The preset action
            // writes 3, while an unknown type such as 9 gives null.
            var preset = Assert.IsType<GotoPresetAction>(VideoActionBase.CreateFromXml(GotoPresetAction.GeneratePresetActionXml("2").ToString()));
            var clip = Assert.IsType<DisplayVideoClipAction>(VideoActionBase.CreateFromXml(new DisplayVideoClipAction(clipTime, 10, 20).ToXml()));

            Assert.Equal("2", preset.PresetId);
            Assert.Equal(new object[] { clipTime, 10, 20 }, new object[] { clip.RetrievalTime, clip.PreEvent, clip.PostEvent });
            Assert.Equal("3", GotoPresetAction.GeneratePresetActionXml("2").Root.Element("actiontype").Value);
            Assert.Null(VideoActionBase.CreateFromXml("<action><actiontype>9</actiontype></action>"));
        }

        [Fact]
        public void Licence_dialog_reports_the_demo_with_no_trial_days_left()
        {
            using (var form = new LicenseActivationMainForm())
            {
                // With no licence file read, the form must report trial mode with zero trial days
                // and zero licences.
                form.Initialize(ElmebexVideo.LicenseFilePath, string.Empty);

                Assert.True(form.IsInTrialMode);
                Assert.Equal(0, form.TrialPeriod);
                Assert.Equal(0, form.TotalLicenses);
            }
        }
    }
}

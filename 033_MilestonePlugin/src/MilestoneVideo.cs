using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Windows;
using System.Windows.Forms.Integration;
using System.Xml.Linq;
using MilestonePlugin.Actions;
using MilestonePlugin.Enums;
using MilestonePlugin.Models;
using MilestonePlugin.UI.ViewModels;
using MilestonePlugin.UI.Views;
using TelmeVan.PluginManager;
using TelmeVan.PluginManager.Enumerations;
using TelmeVan.PluginManager.Objects;

namespace MilestonePlugin
{
    /// <summary>
    /// The Milestone video plug-in as the TelmeVan plug-in manager loads it: a Milestone server
    /// node whose cameras are discovered, and the video, recording and preset actions on them.
    /// </summary>
    public class MilestoneVideo : IPlugin
    {
        public const short CamerasNamespaceId = 1095;
        public const short ServerNamespaceId = 1096;
        public const short CameraNamespaceId = 1097;

        private delegate XDocument ConfigurationReader(out bool refreshNeed);

        private readonly Dictionary<short, ConfigurationReader> _deviceConfigurations = new Dictionary<short, ConfigurationReader>();
        private Func<XDocument> _presetConfiguration;

        /// <summary>No Milestone licence is held here: the video runs as a trial.</summary>
        public bool IsInTrialMode => true;

        public string Name => "Milestone Video";

        public IList<PluginNamespace> Namespaces { get; } = new List<PluginNamespace>
        {
            new PluginNamespace { Id = ServerNamespaceId, UiID = "MilestonePlugin.MilestoneVideo.Server", Name = Properties.Resources.ServerConfig, DisplayAllName = "Milestone Servers", CanDelete = true, IsAutoDiscover = true, AllowedCount = 1 },
            new PluginNamespace { Id = CamerasNamespaceId, UiID = "MilestonePlugin.MilestoneVideo.Cameras", Name = "Camera(s)", DisplayAllName = "Camera(s)", AllowedCount = 1 },
            new PluginNamespace { Id = CameraNamespaceId, UiID = "MilestonePlugin.MilestoneVideo.Camera", Name = Properties.Resources.CameraConfig, DisplayAllName = "Milestone Cameras", IsStateMonitored = true, AllowedCount = short.MaxValue }
        };

        public IList<PluginAction> Actions { get; } = new List<PluginAction>
        {
            CameraAction(VideoAction.DisplayLiveVideo, "Display Live Video"),
            CameraAction(VideoAction.DisplayVideoClip, "Display Video Clip"),
            CameraAction(VideoAction.CreateVideoClip, "Create Video Clip"),
            CameraAction(VideoAction.GotoPreset, "Go To Preset")
        };

        private static PluginAction CameraAction(VideoAction action, string name) => new PluginAction
        {
            ActionId = (int)action,
            Name = name,
            ExecutionType = PluginActionExecutionType.ClientOnly,
            TargetNamespaceIds = { { CameraNamespaceId, "Camera" } }
        };

        public object GetDeviceConfigurationControl(short namespaceId, XDocument configuration)
        {
            switch (namespaceId)
            {
                case ServerNamespaceId:
                    var server = new ServerConfigViewModel(configuration);
                    _deviceConfigurations[namespaceId] = server.GetDeviceConfig;
                    return new ServerConfigView(server);
                case CameraNamespaceId:
                    var camera = new CameraConfigViewModel(configuration, IsInTrialMode);
                    _deviceConfigurations[namespaceId] = camera.GetDeviceConfig;
                    return new CameraConfigView(camera);
            }
            return null;
        }

        public XDocument ReadDeviceConfiguration(short namespaceId, out bool refreshNeed)
        {
            refreshNeed = false;
            return _deviceConfigurations.TryGetValue(namespaceId, out var read) ? read(out refreshNeed) : null;
        }

        public XDocument DiscoverDescendents(short namespaceId, XDocument configuration)
        {
            if (namespaceId != ServerNamespaceId || configuration == null)
                return null;
            return new MilestoneApiWrapper().DiscoverDescendents(ServerModel.Parse(configuration.Root));
        }

        public bool IsDevicesEqual(short namespaceId, XDocument configuration1, XDocument configuration2)
        {
            switch (namespaceId)
            {
                case ServerNamespaceId:
                    return ServerModel.Equals(ServerModel.Parse(configuration1.Root), ServerModel.Parse(configuration2.Root));
                case CameraNamespaceId:
                    return CameraModel.Equals(configuration1, configuration2);
            }
            return XNode.DeepEquals(configuration1, configuration2);
        }

        /// <summary>Only Go To Preset has a configuration view here.</summary>
        public object GetActionConfigurationControl(int actionId, short namespaceId, XDocument actionConfiguration, XDocument deviceConfiguration)
        {
            if ((VideoAction)actionId != VideoAction.GotoPreset)
                return null;
            var preset = new GotoPresetConfigViewModel(GotoPresetAction.CreateFromXML(actionConfiguration), deviceConfiguration);
            _presetConfiguration = () => preset.ToXml;
            return new GotoPresetConfig { DataContext = preset };
        }

        public XDocument ReadActionConfiguration(int actionId, short namespaceId) =>
            (VideoAction)actionId == VideoAction.GotoPreset ? _presetConfiguration?.Invoke() : null;

        public object ExecuteActionClientSide(int actionId, short namespaceId, XDocument deviceConfiguration,
            XDocument actionConfiguration, IDictionary<string, string> variables, out string message)
        {
            message = string.Empty;
            CameraModel camera = CameraModel.Parse(deviceConfiguration);
            if (camera == null)
            {
                message = "The device has no camera configuration.";
                return null;
            }
            camera.IsInTrialMode = IsInTrialMode;
            switch ((VideoAction)actionId)
            {
                case VideoAction.DisplayLiveVideo:
                    camera.Mode = DisplayMode.LiveVideo;
                    return VideoHost(camera);
                case VideoAction.DisplayVideoClip:
                    var clip = DisplayVideoClipAction.CreateFromXML(actionConfiguration) ?? new DisplayVideoClipAction();
                    camera.Mode = DisplayMode.ReplayRecordedVideo;
                    camera.ReplayBeginTime = clip.RetrievalTime.AddSeconds(-clip.PreEvent);
                    camera.ReplayEndTime = clip.RetrievalTime.AddSeconds(clip.PostEvent);
                    return VideoHost(camera);
                case VideoAction.CreateVideoClip:
                    new MilestoneApiWrapper().CreateVideoClip(camera);
                    return null;
                case VideoAction.DisplayLiveVideoAndCreateVideoClip:
                    System.Threading.ThreadPool.QueueUserWorkItem(state => new MilestoneApiWrapper().CreateVideoClip(camera));
                    camera.Mode = DisplayMode.LiveVideo;
                    return VideoHost(camera);
                case VideoAction.GotoPreset:
                    var preset = GotoPresetAction.CreateFromXML(actionConfiguration);
                    var presets = camera.Presets;
                    if (preset == null || preset.PresetId < 0 || preset.PresetId >= presets.Count || !new CameraPtz(camera).GotoPreset(presets[preset.PresetId].Id))
                        message = "The camera did not go to the preset.";
                    return null;
            }
            message = $"Unknown action {actionId}.";
            return null;
        }

        /// <summary>A picture box that the Milestone viewer plays the camera's video in.</summary>
        private static FrameworkElement VideoHost(CameraModel camera)
        {
            var picture = new System.Windows.Forms.PictureBox { Dock = System.Windows.Forms.DockStyle.Fill };
            var viewModel = new VideoControlViewModel(camera);
            picture.Disposed += (sender, e) => viewModel.Dispose();
            viewModel.PlayVideo(picture.Handle);
            return new WindowsFormsHost { Child = picture };
        }

        public Bitmap GetIcon(short namespaceId)
        {
            switch (namespaceId)
            {
                case ServerNamespaceId: return Properties.Resources.video_track_48;
                case CamerasNamespaceId: return Properties.Resources.double_cam_48;
                default: return Properties.Resources.single_cam_48;
            }
        }

        #region Logging

        public static void WriteToLog(Exception ex) => WriteToLog(ex.ToString(), LogTypes.Error);

        public static void WriteToLog(string message, LogTypes type) =>
            Trace.WriteLine($"{DateTime.Now:yyyy-MM-dd HH:mm:ss.fff} MilestoneVideo {type}: {message}");

        /// <summary>The plug-in's log, written through the host's trace listeners.</summary>
        public static class Log
        {
            public static void Info(string message) => WriteToLog(message, LogTypes.Info);

            public static void Info(string format, params object[] args) => WriteToLog(string.Format(format, args), LogTypes.Info);

            public static void Error(Exception ex) => WriteToLog(ex);
        }

        #endregion
    }
}

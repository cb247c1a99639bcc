using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows;
using System.Xml.Linq;
using TelmeVan.PluginManager;
using TelmeVan.PluginManager.Enumerations;
using TelmeVan.PluginManager.Objects;
using TorviTra.Actions;
using TorviTra.ElmebexAPI;
using TorviTra.Enums;
using TorviTra.Licensing;
using TorviTra.Models;
using TorviTra.UI.ViewModels;
using TorviTra.UI.Views;

namespace TorviTra
{
    /// <summary>
    /// The Elmebex video plug-in as the TelmeVan plug-in manager loads it: an Elmebex server node
    /// whose cameras are discovered, and the live video, video clip and preset actions on them.
    /// </summary>
    public class ElmebexVideo : IPlugin
    {
        public const short CamerasNamespaceId = 1113;
        public const short ServerNamespaceId = 1114;
        public const short CameraNamespaceId = 1115;

        /// <summary>The plug-in's licence file, beside its assembly.</summary>
        public static string LicenseFilePath { get; set; } =
            Path.Combine(Path.GetDirectoryName(typeof(ElmebexVideo).Assembly.Location), "ElmebexVideo.lic");

        private delegate XDocument ConfigurationReader(out bool refreshNeed);

        private readonly Dictionary<short, ConfigurationReader> _deviceConfigurations = new Dictionary<short, ConfigurationReader>();
        private readonly Dictionary<int, Func<XDocument>> _actionConfigurations = new Dictionary<int, Func<XDocument>>();

        public ElmebexVideo()
        {
            var license = new VideoLicenseFile();
            license.Initialize(LicenseFilePath, string.Empty);
            IsInTrialMode = license.IsDemo;
        }

        /// <summary>Demo licence: the video shows the trial overlay.</summary>
        public bool IsInTrialMode { get; }

        public string Name => "Elmebex Video";

        public IList<PluginNamespace> Namespaces { get; } = new List<PluginNamespace>
        {
            new PluginNamespace { Id = ServerNamespaceId, UiID = "TorviTra.ElmebexVideo.Server", Name = Properties.Resources.ServerConfig, DisplayAllName = "Elmebex Servers", CanDelete = true, IsAutoDiscover = true, AllowedCount = 1 },
            new PluginNamespace { Id = CamerasNamespaceId, UiID = "TorviTra.ElmebexVideo.Cameras", Name = "Camera(s)", DisplayAllName = "Camera(s)", AllowedCount = 1 },
            new PluginNamespace { Id = CameraNamespaceId, UiID = "TorviTra.ElmebexVideo.Camera", Name = Properties.Resources.CameraConfig, DisplayAllName = "Elmebex Cameras", IsStateMonitored = true, AllowedCount = short.MaxValue }
        };

        public IList<PluginAction> Actions { get; } = new List<PluginAction>
        {
            CameraAction(VideoAction.DisplayLiveVideo, "Display Live Video"),
            CameraAction(VideoAction.DisplayVideoClip, "Display Video Clip"),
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
            return new ElmebexApiWrapper().DiscoverDescendents(ServerModel.Parse(configuration.Root));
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

        public object GetActionConfigurationControl(int actionId, short namespaceId, XDocument actionConfiguration, XDocument deviceConfiguration)
        {
            switch ((VideoAction)actionId)
            {
                case VideoAction.GotoPreset:
                    var preset = new GotoPresetConfigViewModel(GotoPresetAction.CreateFromXml(actionConfiguration), deviceConfiguration);
                    _actionConfigurations[actionId] = () => preset.ToXml;
                    return new GotoPresetConfig { DataContext = preset };
                case VideoAction.DisplayVideoClip:
                    var clip = new DisplayVideoClipConfig(DisplayVideoClipAction.CreateFromXml(actionConfiguration));
                    _actionConfigurations[actionId] = () => clip.ToXml;
                    return clip;
            }
            return null;
        }

        public XDocument ReadActionConfiguration(int actionId, short namespaceId) =>
            _actionConfigurations.TryGetValue(actionId, out var read) ? read() : null;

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
                    return new LiveVideoView(new LiveVideoViewModel(camera));
                case VideoAction.DisplayVideoClip:
                    var clip = DisplayVideoClipAction.CreateFromXml(actionConfiguration) ?? new DisplayVideoClipAction();
                    camera.ReplayBeginTime = clip.RetrievalTime.AddSeconds(-clip.PreEvent);
                    camera.ReplayEndTime = clip.RetrievalTime.AddSeconds(clip.PostEvent);
                    return new ReplayVideoView(new ReplayVideoViewModel(camera));
                case VideoAction.GotoPreset:
                    var preset = GotoPresetAction.CreateFromXml(actionConfiguration);
                    using (var ptz = new CameraPtz(camera))
                    {
                        if (preset == null || !ptz.GotoPreset(preset.PresetId))
                            message = "The camera did not go to the preset.";
                    }
                    return null;
            }
            message = $"Unknown action {actionId}.";
            return null;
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
            Trace.WriteLine($"{DateTime.Now:yyyy-MM-dd HH:mm:ss.fff} ElmebexVideo {type}: {message}");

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

namespace ElmebexVideo
{
    /// <summary>The plug-in's log, as the files that import the ElmebexVideo namespace call it.</summary>
    public static class Log
    {
        public static void Info(string message) => TorviTra.ElmebexVideo.Log.Info(message);

        public static void Error(Exception ex) => TorviTra.ElmebexVideo.Log.Error(ex);
    }
}

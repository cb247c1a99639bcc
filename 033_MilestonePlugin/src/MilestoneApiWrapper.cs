/*
 * Drives the Milestone VideoOS SDK for the plugin: it logs in to a server, shows live or recorded
 * video from a camera inside a WinForms host control, triggers a timed recording, and lists
 * cameras as an "addnodes" XML tree. Each public camera method first calls TestLogin when the
 * camera's server reports it is not connected, ignoring the result. It then resolves the camera by
 * parsing CameraModel.DeviceId as a Guid and looking it up in the SDK configuration. The two
 * viewer methods catch every exception, log it and return null, whereas CreateVideoClip and
 * DiscoverDescendents let exceptions from their own code reach the caller.
 */
namespace MilestonePlugin
{
    #region Namespace
    using System;
    using VideoOS.Platform;
    using VideoOS.Platform.Client;
    #endregion

    public class MilestoneApiWrapper : Milestone.IMilestoneAPIWrapper
    {
        /// <summary>
        /// Replay Video
        /// </summary>
        /// <param name="videoPictureBoxHandle"></param>
        /// <param name="camera"></param>
        /// <param name="beginTime"></param>
        /// <param name="endTime"></param>
        /// <returns>ImageViewerControl</returns>
        public ImageViewerControl ReplayVideo(IntPtr videoPictureBoxHandle, Models.CameraModel camera, DateTime beginTime, DateTime endTime)
        {
            try
            {
                MilestoneVideo.Log.Info("Start MilestoneApiWrapper.ReplayVideo(...). beginTime = " + beginTime.ToString());
                if (!camera.Server.IsConnected)
                {
                    TestLogin(camera.Server);
                }
                // The handle must belong to a WinForms control; otherwise FromHandle returns null,
                // the next use of picVideo throws, and the catch below turns that into a null
                // result.
                System.Windows.Forms.Control picVideo = System.Windows.Forms.Control.FromHandle(videoPictureBoxHandle);

                // A playback controller created for this call; the viewer is bound to it, and the
                // mode, goto and play messages below are addressed to it.
                FQID playbackController = ClientControl.Instance.GeneratePlaybackController();

                Guid cameraGuid;
                // A DeviceId that is not a Guid leaves cameraGuid as Guid.Empty, and the lookup
                // goes ahead with that value.
                Guid.TryParse(camera.DeviceId, out cameraGuid);

                Item item = Configuration.Instance.GetItem(cameraGuid, Kind.Camera);
                ImageViewerControl clientImageControl = ClientControl.Instance.GenerateImageViewerControl();
                clientImageControl.Dock = System.Windows.Forms.DockStyle.Fill;
                // Any earlier viewer is removed from the host before the new one fills it.
                picVideo.Controls.Clear();
                picVideo.Controls.Add(clientImageControl);

                clientImageControl.PlaybackControllerFQID = playbackController;
                clientImageControl.CameraFQID = item.FQID;
                clientImageControl.EnableVisibleHeader = true;
                clientImageControl.EnableVisibleTimeStamp = true;
                clientImageControl.EnableVisibleLiveIndicator = false;
                clientImageControl.Initialize();
                clientImageControl.Connect();
                clientImageControl.Selected = true;

                DateTime startTime = beginTime;
                // Before playback starts, a JPEG source over the same camera checks that recorded
                // video exists in the window: it moves forward to beginTime and fetches the first
                // frame there.
                VideoOS.Platform.Data.JPEGVideoSource gopVideoSource = new VideoOS.Platform.Data.JPEGVideoSource(item);
                gopVideoSource.Init();
                gopVideoSource.GoTo(startTime, VideoOS.Platform.Data.GoToMethod.Forward.ToString(System.Globalization.CultureInfo.InvariantCulture));
                VideoOS.Platform.Data.JPEGData gopData = (VideoOS.Platform.Data.JPEGData)gopVideoSource.Get(startTime);
                // b is true when that frame's timestamp lies between beginTime and endTime, both
                // inclusive.
                bool b = gopData.DateTime >= beginTime && gopData.DateTime <= endTime;
                // startTime is only an iteration bound: each pass fetches the next frame and adds
                // one second. A window of 10:00:00 to 10:00:05 therefore allows at most five
                // further frames, whatever their timestamps; a null frame throws and ends in a
                // null result.
                while (startTime < endTime)
                {
                    if (b)
                        break;
                    gopData = (VideoOS.Platform.Data.JPEGData)gopVideoSource.GetNext();
                    b = gopData.DateTime >= beginTime && gopData.DateTime <= endTime;
                    startTime = startTime.AddSeconds(1);
                }
                // The probe source is closed whether or not a frame was found; only b and gopData
                // are used after this point.
                gopVideoSource.Close();

                if (b)
                {
                    // The controller is first switched to playback mode, then moved to the found
                    // frame's time rather than beginTime, and then told to play forward at speed
                    // 1.0, so playing begins from that frame.
                    var modeChangeMessage = new VideoOS.Platform.Messaging.Message(VideoOS.Platform.Messaging.MessageId.System.ModeChangeCommand, Mode.ClientPlayback);
                    EnvironmentManager.Instance.SendMessage(modeChangeMessage, playbackController);

                    var GotoMessage = new VideoOS.Platform.Messaging.Message("SmartClient.PlaybackCommand",
                                                                                new VideoOS.Platform.Messaging.PlaybackCommandData { Command = "Goto", DateTime = gopData.DateTime });
                    EnvironmentManager.Instance.SendMessage(GotoMessage, playbackController);

                    var PlayBackMessage = new VideoOS.Platform.Messaging.Message("SmartClient.PlaybackCommand",
                                                                               new VideoOS.Platform.Messaging.PlaybackCommandData { Command = "PlayForward", Speed = 1.0 });
                    EnvironmentManager.Instance.SendMessage(PlayBackMessage, playbackController);

                    MilestoneVideo.Log.Info("End MilestoneApiWrapper.ReplayVideo(...). beginTime = " + beginTime.ToString());
                    return clientImageControl;
                }
                else
                    return null;
            }
            catch (Exception ex)
            {
                // Any exception in the steps above is logged and reported as a null viewer, so
                // callers must check for null.
                MilestoneVideo.WriteToLog(ex);
                return null;
            }

        }

        /// <summary>
        /// Play Live video
        /// </summary>
        /// <param name="videoPictureBoxHandle"></param>
        /// <param name="camera"></param>
        /// <returns>ImageViewerControl</returns>
        public ImageViewerControl PlayLiveVideo(IntPtr videoPictureBoxHandle, Models.CameraModel camera)
        {
            try
            {
                MilestoneVideo.Log.Info("Start MilestoneApiWrapper.PlayLiveVideo(...). videoPictureBoxHandle = " + videoPictureBoxHandle.ToString());
                if (!camera.Server.IsConnected)
                {
                    TestLogin(camera.Server);
                }
                System.Windows.Forms.Control picVideo = System.Windows.Forms.Control.FromHandle(videoPictureBoxHandle);

                Guid cameraGuid;
                Guid.TryParse(camera.DeviceId, out cameraGuid);

                // Set up like the replay viewer, but with no playback controller and no playback
                // messages.
                ImageViewerControl clientImageControl = ClientControl.Instance.GenerateImageViewerControl();
                clientImageControl.Dock = System.Windows.Forms.DockStyle.Fill;
                picVideo.Controls.Clear();
                picVideo.Controls.Add(clientImageControl);

                clientImageControl.CameraFQID = Configuration.Instance.GetItem(cameraGuid, Kind.Camera).FQID;
                clientImageControl.EnableVisibleHeader = true;
                clientImageControl.EnableVisibleTimeStamp = true;
                clientImageControl.EnableVisibleLiveIndicator = false;
                clientImageControl.Initialize();
                clientImageControl.Connect();
                clientImageControl.Selected = true;

                MilestoneVideo.Log.Info("Finish MilestoneApiWrapper.PlayLiveVideo(...).");
                return clientImageControl;
            }
            catch (Exception ex)
            {
                // As in ReplayVideo, any exception is logged and null is returned instead of a
                // viewer.
                MilestoneVideo.WriteToLog(ex);

                return null;
            }
        }

        /// <summary>
        /// Create videoclip. Start video recording and stop record after post recording time
        /// </summary>
        /// <param name="camera"></param>
        public void CreateVideoClip(Models.CameraModel camera)
        {
            MilestoneVideo.Log.Info("Start MilestoneApiWrapper.CreateVideoClip(...).");
            if (!camera.Server.IsConnected)
            {
                TestLogin(camera.Server);
            }

            // Connection is checked again after the login attempt; when it still fails, nothing is
            // recorded and only the log lines are written.
            if (camera.Server.IsConnected)
            {
                Guid cameraGuid;
                Guid.TryParse(camera.DeviceId, out cameraGuid);

                var startRecordingCommand = new VideoOS.Platform.Messaging.Message(VideoOS.Platform.Messaging.MessageId.Control.StartRecordingCommand);
                EnvironmentManager.Instance.SendMessage(startRecordingCommand, Configuration.Instance.GetItem(cameraGuid, Kind.Camera).FQID);
                // Blocks the calling thread for the post-record time in seconds between the start
                // and stop commands, e.g. 15 gives Sleep(15000). A null PostRecordTime throws
                // here, and this method catches nothing.
                System.Threading.Thread.Sleep(camera.PostRecordTime.Value * 1000);//POST RECORD TIME
                var stopRecordingCommand = new VideoOS.Platform.Messaging.Message(VideoOS.Platform.Messaging.MessageId.Control.StopRecordingCommand);
                EnvironmentManager.Instance.SendMessage(stopRecordingCommand, Configuration.Instance.GetItem(cameraGuid, Kind.Camera).FQID);
            }
            MilestoneVideo.Log.Info("Finish MilestoneApiWrapper.CreateVideoClip(...).");
        }

 
        /// <summary>
        /// Connects and Logs to Milestone Server
        /// </summary>
        /// <param name="server"></param>
        public Enums.ResultCode TestLogin(Models.ServerModel server)
        {
            Enums.ResultCode resultcode = Enums.ResultCode.ResultCode_Failure;           
           
            try
            {
                if (!server.HostOrIP.StartsWith("http://", StringComparison.OrdinalIgnoreCase) &&
                    !server.HostOrIP.StartsWith("https://", StringComparison.OrdinalIgnoreCase))
                {
                    server.HostOrIP = "http://" + server.HostOrIP;
                }
                var uri = new Uri(server.HostOrIP);
                // Credentials are sent with Basic authentication.
                var credentialCache = VideoOS.Platform.Login.Util.BuildCredentialCache(uri, server.UserName, server.Password,
                                                    "Basic");

                VideoOS.Platform.SDK.Environment.AddServer(uri, credentialCache, false);
                VideoOS.Platform.SDK.Environment.Login(uri, false);
                // Success is reported only when the SDK says the server is connected after the add
                // and login calls.
                if (VideoOS.Platform.SDK.Environment.IsServerConnected(uri))
                {
                    resultcode = Enums.ResultCode.ResultCode_Success;
                }
            }
            catch (Exception e)
            {
                // Any exception, such as a null or malformed host, is logged by its message only
                // and turned into ResultCode_Failure.
                MilestoneVideo.Log.Info(e.Message);
                resultcode = Enums.ResultCode.ResultCode_Failure;
                return resultcode;
            }
            return resultcode;
        }

        public System.Xml.Linq.XDocument DiscoverDescendents(Models.ServerModel server)
        {
            // The outer collection node; its namespaceid 1095 is the value each camera node names
            // as parentnamespaceid, which links the children to it.
            var configxml = new System.Xml.Linq.XElement("node",
                                                       new System.Xml.Linq.XElement("name", "Camera(s)"),
                                                       new System.Xml.Linq.XElement("description", ""),
                                                       new System.Xml.Linq.XElement("namespaceid", 1095),
                                                       new System.Xml.Linq.XElement("parentnamespaceid", 1096),
                                                       new System.Xml.Linq.XElement("iscollection", bool.TrueString));
            // The login result is not checked; the camera list is read whatever it returns.
            if (!server.IsConnected)            
            {
                TestLogin(server);
            }
           
            System.Collections.Generic.List<Models.CameraDetails> cameraCollections;
            Enums.ResultCode resultcode = GetCameraList(server, out cameraCollections);
            // With a failed or empty camera list, the document still holds the collection node,
            // just without a children element.
            if (resultcode == Enums.ResultCode.ResultCode_Success && cameraCollections.Count > 0)
            {
                var configXmlChild = new System.Xml.Linq.XElement("children");
                foreach (Models.CameraDetails cameralist in cameraCollections)
                {
                    // Cameras with a blank DeviceID are skipped; the rest carry the CameraModel's
                    // XML as their configuration element.
                    if (!string.IsNullOrWhiteSpace(cameralist.DeviceID))
                    {
                        var camera = new Models.CameraModel(cameralist.DeviceID, cameralist.Name, cameralist.Desc, server, cameralist.IsActive, cameralist.IsPTZEnabled);
                        configXmlChild.Add(new System.Xml.Linq.XElement("node",
                                                      new System.Xml.Linq.XElement("name", cameralist.Name),
                                                      new System.Xml.Linq.XElement("description", cameralist.Desc),
                                                      new System.Xml.Linq.XElement("namespaceid", 1097),
                                                      new System.Xml.Linq.XElement("parentnamespaceid", 1095),
                                                      new System.Xml.Linq.XElement("iscollection", bool.FalseString),
                                                      new System.Xml.Linq.XElement("configuration", camera.ToXmlElement())));
                    }
                }
                configxml.Add(configXmlChild);
            }
            {
                var discoverxml = new System.Xml.Linq.XElement("addnodes", configxml);
                {
                    var discover = new System.Xml.Linq.XDocument(new System.Xml.Linq.XDeclaration("1.0", "utf-8", "yes"),
                                                                discoverxml);
                    return discover;
                }
            }
        }

        /// <summary>
        /// The server argument is only null-checked. A null server gives Failure with an empty
        /// list; otherwise every camera item in the SDK configuration is collected, whichever
        /// server it came from.
        /// </summary>
        private static Enums.ResultCode GetCameraList(Models.ServerModel server, out System.Collections.Generic.List<Models.CameraDetails> cameraList)
        {
            cameraList = new System.Collections.Generic.List<Models.CameraDetails>();           
            if (server == null)
            {
                return Enums.ResultCode.ResultCode_Failure;
            }
             System.Collections.Generic.List<VideoOS.Platform.Item> itemCollection = Configuration.Instance.GetItemsByKind(VideoOS.Platform.Kind.Camera);         
            FillCameraList(itemCollection, cameraList);           
            return Enums.ResultCode.ResultCode_Success;
        }

        private static void FillCameraList(System.Collections.Generic.IEnumerable<VideoOS.Platform.Item> items, System.Collections.Generic.ICollection<Models.CameraDetails> cameraList)
        {
            if (items == null)
            {
                return;
            }
                // Walks the item tree depth first: a non-folder camera becomes a CameraDetails
                // entry, while servers, folders and folder-type cameras are searched through their
                // children. Other kinds are ignored.
                foreach (Item item in items)
                {
                    Models.CameraDetails tempItem;
                    if (item.FQID.FolderType == FolderType.No && item.FQID.Kind == Kind.Camera)
                    {
                        // Description is left empty and IsActive is always true. PTZ counts as
                        // enabled unless the PTZ property is exactly "No", and a camera reached by
                        // more than one path is added once per path.
                        tempItem = new Models.CameraDetails()
                        {
                            Name = item.Name,
                            Desc = string.Empty,
                            DeviceID = item.FQID.ObjectId.ToString(),
                            IsActive = true,
                            IsPTZEnabled = Convert.ToBoolean(item.Properties["PTZ"] != "No")
                        };
                        cameraList.Add(tempItem);
                    }                    
                    else if (item.FQID.Kind == Kind.Server || item.FQID.Kind == Kind.Camera || item.FQID.Kind == Kind.Folder)
                    {
                        FillCameraList(item.GetChildren(), cameraList);
                    }
                }            
        }
    }
}

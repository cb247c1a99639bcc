/*
 * Models one camera's configuration and converts it to and from XML: ToXmlElement writes a camera
 * element that embeds the element built by ServerModel, and Parse rebuilds a model from such an
 * element, handing the server part to ServerModel.Parse. TryParse, Validate and the Equals
 * overloads reach the data through Parse, and Clone round-trips through the same XML, so a copy
 * keeps only the serialized fields plus the trial-mode flag. A camera is identified by its
 * server's host string together with its device id.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Xml.Linq;
using System.Xml.Serialization;
using MilestonePlugin.Enums;
using MilestonePlugin.Helpers;
using VideoOS.Platform;

namespace MilestonePlugin.Models
{
    /// <summary>
    ///     Class that holds the state of the Camera configuration and monitors for configuration
    ///     changes. Pass this class between views that handle editing the camera configuration.
    /// </summary>
    public class CameraModel
    {
        /// <summary>
        /// Element names shared by ToXmlElement and Parse; renaming one changes the stored format,
        /// and documents already written could no longer be read.
        /// </summary>
        public const string XML_ROOT = "camera";
        public const string XML_SERVER = "server";
        public const string XML_NAME = "name";
        public const string XML_CAMERCHANNEL = "camerachannel";
        public const string XML_DEVICE_ID = "deviceid";
        public const string XML_PRE_RECORD_TIME = "prerecordtime";
        public const string XML_POST_RECORD_TIME = "postrecordtime";
        public const string XML_ISPTZ = "isPtz";
        public const string XML_STATEMONITORED = "StateMonitored";

        private List<Preset> _presets;
        /// <summary>
        /// Filled on first read by Preset.Enumerate, which may log in to the server, and then
        /// cached; later changes to Server or DeviceId do not refresh the list.
        /// </summary>
        public List<Preset> Presets => _presets ?? (_presets = Preset.Enumerate(this));


        /// <summary>
        /// Placeholder values; Parse starts from this constructor and overwrites only the
        /// serialized fields, so the rest keep these defaults.
        /// </summary>
        public CameraModel()
            : this("Not Yet", "Not Yet", "Not Yet", new ServerModel(), false, false)
        {
        }

        public CameraModel(string deviceId, string name, string desc, ServerModel server, bool isActive,
            bool isPtzEnabled)
        {
            DeviceId = deviceId;
            Name = name;
            IsActive = isActive;
            Server = server;
            IsPtzEnabled = isPtzEnabled;
            PreRecordTime = new RecordTime(XML_PRE_RECORD_TIME);
            PostRecordTime = new RecordTime(XML_POST_RECORD_TIME);
        }

        public DisplayMode Mode { get; set; }

        public bool IsInTrialMode { get; set; }

        public string DeviceId { get; set; }

        public string Name { get; set; }

        public string Desc { get; set; }

        public bool IsActive { get; set; }

        /// <summary>
        /// If false, Ptz controls are disabled for this camera.
        /// Used in both the configuration and Smart Client
        /// </summary>
        public bool IsPtzEnabled { get; set; }

        // Is Device Changed
        public bool IsChanged { get; set; }
        public ServerModel Server { get; set; }

        // Video playback time properties
        public DateTime ReplayBeginTime { get; set; }
        public DateTime ReplayEndTime { get; set; }

        /// <summary>
        /// Seconds to record before the time of incident
        /// </summary>
        public RecordTime PreRecordTime { get; set; }

        /// <summary>
        /// Seconds to record after the time of incident
        /// </summary>
        public RecordTime PostRecordTime { get; set; }

        /// <summary>
        /// Indicates if currently connected to a camera.
        /// When it equals false, shows a black square.
        /// </summary>
        public bool IsConnected { get; set; }

        /// <summary>
        /// Gets a string that uniquely identifies a camera/device
        /// </summary>
        public string GetIdString()
        {
            // Joins the server's id (its host string) and the device id, e.g. host "hostA" and
            // device "cam1" give "hostA|cam1"; Equals compares the same two parts.
            return $"{Server.GetIdString()}|{DeviceId}";
        }

        public XElement ToXmlElement()
        {
            // The record times go in as element content and are read back through RecordTime's own
            // constructor. StateMonitored is always written as true and Parse never reads it.
            return new XElement(XML_ROOT,
                Server.ToXmlElement(),
                new XElement(XML_NAME, Name),
                new XElement(XML_DEVICE_ID, DeviceId),
                new XElement(XML_PRE_RECORD_TIME, PreRecordTime),
                new XElement(XML_POST_RECORD_TIME, PostRecordTime),
                new XElement(XML_ISPTZ, IsPtzEnabled),
                new XElement(XML_STATEMONITORED, true));
        }

        public XDocument ToXmlDocument()
        {
            var doc = new XDocument(new XDeclaration("1.0", "utf-8", "yes"),
                ToXmlElement());
            return doc;
        }

        public static CameraModel Parse(XElement camerXml)
        {
            var api = new MilestoneApiWrapper();
            Guard.ArgumentIsNotNull(camerXml, "camerXml");

            // A missing name or device id element becomes an empty string and a missing isPtz
            // element becomes false; the bool is written as "true" or "false", which
            // Convert.ToBoolean reads back. The server element must hold every child
            // ServerModel.Parse expects, or this throws.
            var cameraModel = new CameraModel
            {
                Name = camerXml.Element(XML_NAME) != null ? camerXml.Element(XML_NAME).Value : string.Empty,
                DeviceId = camerXml.Element(XML_DEVICE_ID) != null ? camerXml.Element(XML_DEVICE_ID).Value : string.Empty,
                PreRecordTime = new RecordTime(camerXml, XML_PRE_RECORD_TIME),
                PostRecordTime = new RecordTime(camerXml, XML_POST_RECORD_TIME),
                IsPtzEnabled = camerXml.Element(XML_ISPTZ) != null ? Convert.ToBoolean(camerXml.Element(XML_ISPTZ).Value) : false,
                Server = ServerModel.Parse(camerXml.Element(XML_SERVER)),
            };
           
            return cameraModel;
        }

        public static CameraModel Parse(XDocument serverConfiguration)
        {
            // A null document gives a null model instead of an exception.
            CameraModel cameraModel = null;
            if (serverConfiguration != null)
            {
                cameraModel = Parse(serverConfiguration.Root);
            }
            return cameraModel;
        }

        /// <summary>
        ///     Factory method
        /// </summary>
        /// <param name="xmlDeviceSpec"></param>
        /// <returns></returns>
        public static bool TryParse(XDocument xmlDeviceSpec, out CameraModel cameraModel)
        {
            // Only exceptions from Parse turn into false; a null document returns true with
            // cameraModel left null.
            bool result = true;
            cameraModel = null;

            try
            {
                cameraModel = Parse(xmlDeviceSpec);
            }
            catch (Exception ex)
            {
                Trace.Write("An Exception was catch in CameraModel.TryParse: " + ex.Message);
                MilestoneVideo.WriteToLog(ex);
                result = false;
            }

            return result;
        }

        #region Static Validate

        public static bool Validate(XElement serverConfiguration, out string errorMessage)
        {
            errorMessage = string.Empty;
            CameraModel model;
            try
            {
                model = Parse(serverConfiguration);
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                return false;
            }

            // Parsing an element either returns a new model or throws, so this is true whenever
            // parsing completes and false, with the exception's message, otherwise.
            return !(model == null);
        }

        public static bool Equals(XDocument xmlDeviceConfig1, XDocument xmlDeviceConfig2)
        {
            // False when either document is null; parse errors in either document are not caught
            // here.
            bool result = false;
            if ((xmlDeviceConfig1 != null) && (xmlDeviceConfig2 != null))
            {
                var cameraModel1 = Parse(xmlDeviceConfig1);
                var cameraModel2 = Parse(xmlDeviceConfig2);

                result = Equals(cameraModel1, cameraModel2);
            }

            return result;
        }

        public static bool Equals(CameraModel camera1, CameraModel camera2)
        {
            // Cameras match on device id and server host alone; name, record times and PTZ flag
            // are ignored.
            return (camera1.DeviceId == camera2.DeviceId) &&
                ServerModel.Equals(camera1.Server, camera2.Server);
        }

        #endregion Static Validate

        public CameraModel Clone()
        {
            // Mode, IsActive, IsConnected, IsChanged, Desc and the replay times are not in the
            // XML, so the clone gets the default constructor's values for them; IsInTrialMode is
            // copied by hand.
            var xmlCameraModel = ToXmlElement();
            var clone = Parse(xmlCameraModel);
            clone.IsInTrialMode = IsInTrialMode;
            return clone;
        }
    }
}

/*
 * Describes one camera on a video server and converts it to and from XML. Parse is the single
 * reader that the document overload, TryParse, Validate, the XDocument Equals and Clone all route
 * through. A camera is identified by its server plus DeviceId, which is what GetIdString and
 * Equals use. PTZ presets are fetched lazily through Preset.Enumerate, which logs in via the API
 * wrapper and then asks the server's REST client for this camera's presets.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Xml.Linq;
using TorviTra.Enums;
using TorviTra.Helpers;
using TorviTra.ElmebexAPI;

namespace TorviTra.Models
{
  public class CameraModel
  {
    #region XmlKeywords

    public const string XmlRoot = "camera";
    public const string XmlServer = "server";
    public const string XmlName = "name";
    public const string XmlCameraChannel = "camerachannel";
    public const string XmlDeviceId = "deviceid";
    public const string XmlPhysicalId = "physicalid";
    public const string XmlPtzId = "ptzid";
    public const string XmlGlobalId = "globalNumber";
    public const string XmlPreRecordTime = "prerecordtime";
    public const string XmlPostRecordTime = "postrecordtime";
    public const string XmlIsPtz = "isPtz";
    public const string XmlStateMonitored = "StateMonitored";
    public const string XmlRecordEventId = "RecordEventId";

    #endregion

    /// <summary>
    /// Placeholder values. Parse starts from this constructor and overwrites only the fields it
    /// reads from XML, so a parsed camera keeps Desc as "Not Yet" and IsActive false.
    /// </summary>
    public CameraModel() : this("Not Yet", "Not Yet", "Not Yet", "Not Yet", new ServerModel(), 0, false, false, -1) { }

    public CameraModel(string deviceId, string physicalId, string name, string desc, ServerModel server, long globalNumber, bool isActive, bool isPtzEnabled, long recEventId)
    {
      DeviceId = deviceId;
      PhysicalId = physicalId;
      GlobalNumber = globalNumber;
      Name = name;
      Desc = desc;
      IsActive = isActive;
      Server = server;
      IsPtzEnabled = isPtzEnabled;
      PreRecordTime = new RecordTime(XmlPreRecordTime);
      PostRecordTime = new RecordTime(XmlPostRecordTime);
      RecordEventId = recEventId;

    }

    #region Properties

    // props
    public DisplayMode Mode { get; set; }

    public bool IsInTrialMode { get; set; }

    public string DeviceId { get; set; }

    public string PhysicalId { get; set; }

    public string Name { get; set; }

    public string Desc { get; set; }

    public long GlobalNumber { get; set; }

    public bool IsActive { get; set; }

    public bool IsPtzEnabled { get; set; }

    public bool IsChanged { get; set; }

    public ServerModel Server { get; set; }

    public DateTime ReplayBeginTime { get; set; }

    public DateTime ReplayEndTime { get; set; }
    
    public RecordTime PreRecordTime { get; set; }

    public RecordTime PostRecordTime { get; set; }

    public long RecordEventId { get; set; }

    List<Preset> _presets;

    /// <summary>
    /// Fetched on first access and then cached. When Enumerate returns null (failed login, failed
    /// request or exception), nothing is cached and the next access asks the server again.
    /// </summary>
    public List<Preset> Presets => _presets ?? (_presets = Preset.Enumerate(this));

    #endregion

    #region XmlSerializer

    public string GetIdString()
    {
      // Server id and device id are joined by "|", so cameras with the same device id on different
      // servers still get different strings.
      return Server.GetIdString() + "|" + DeviceId;
    }

    public XElement ToXmlElement()
    {
      // Writes server, identity, record times, PTZ flag and record event id, plus StateMonitored
      // fixed to true. Desc, IsActive, Mode and replay times are not written, so they do not
      // survive a Parse of this output.
      return new XElement(XmlRoot,
        Server.ToXmlElement(),
        new XElement(XmlName, Name),
        new XElement(XmlDeviceId, DeviceId),
        new XElement(XmlPhysicalId, PhysicalId),
        new XElement(XmlGlobalId, GlobalNumber),
        new XElement(XmlPreRecordTime, PreRecordTime),
        new XElement(XmlPostRecordTime, PostRecordTime),
        new XElement(XmlIsPtz, IsPtzEnabled),
        new XElement(XmlRecordEventId, RecordEventId),
        new XElement(XmlStateMonitored, true));
    }
    
    public XDocument ToXmlDocument()
    {
      return new XDocument(
        new XDeclaration("1.0", "utf-8", "yes"),
        ToXmlElement());
    }

    #endregion

    #region XmlDeserializer
    
    public static CameraModel Parse(XElement cameraXml)
    {
      Guard.ArgumentIsNotNull(cameraXml, nameof(cameraXml));

      return new CameraModel
      {
        Name = cameraXml.Element(XmlName)?.Value ?? string.Empty,
        DeviceId = cameraXml.Element(XmlDeviceId)?.Value ?? string.Empty,
        PhysicalId = cameraXml.Element(XmlPhysicalId)?.Value ?? string.Empty,
        GlobalNumber = int.TryParse(cameraXml.Element(XmlGlobalId)?.Value, out var globalNumber) ? globalNumber : 0,
        PreRecordTime = new RecordTime(cameraXml, XmlPreRecordTime),
        PostRecordTime = new RecordTime(cameraXml, XmlPostRecordTime),
        IsPtzEnabled = bool.TryParse(cameraXml.Element(XmlIsPtz)?.Value, out var isPtz) && isPtz,
        RecordEventId = long.TryParse(cameraXml.Element(XmlRecordEventId)?.Value, out var recordEventId) ? recordEventId : -1,
        Server = ServerModel.Parse(cameraXml.Element(XmlServer))
      };
    }

    public static CameraModel Parse(XDocument serverConfiguration)
    {
      // A null document gives null instead of throwing; otherwise the root element is parsed.
      return serverConfiguration != null ? Parse(serverConfiguration.Root) : null;
    }
    
    public static bool TryParse(XDocument xmlDeviceSpec, out CameraModel cameraModel)
    {
      cameraModel = null;

      try
      {
        cameraModel = Parse(xmlDeviceSpec);
      }
      catch (Exception ex)
      {
        // The failure is both traced and logged, then reported through the return value with
        // cameraModel left null.
        Trace.Write($"An exception was caught in CameraModel.TryParse: {ex.Message}");
        ElmebexVideo.WriteToLog(ex);
        return false;
      }
      return true;
    }

    public static bool Validate(XElement serverConfiguration, out string errorMessage)
    {
      errorMessage = string.Empty;
      try
      {
        // Parse(XElement) always builds a camera when it returns, so the result depends on whether
        // it throws; the exception message becomes errorMessage.
        return Parse(serverConfiguration) != null;
      }
      catch (Exception ex)
      {
        errorMessage = ex.Message;
        return false;
      }
    }

    #endregion

    #region Equality

    /// <summary>
    /// Checks camera's configurations equality
    /// </summary>
    /// <param name="xmlDeviceConfig1">XDocument that represents CameraConfig1</param>
    /// <param name="xmlDeviceConfig2">XDocument that represents CameraConfig2</param>
    public static bool Equals(XDocument xmlDeviceConfig1, XDocument xmlDeviceConfig2)
    {
      // Both documents must be present. If either is null the configurations count as different,
      // even when both are null.
      if (xmlDeviceConfig1 != null && xmlDeviceConfig2 != null)
      {
        var camera1 = Parse(xmlDeviceConfig1);
        var camera2 = Parse(xmlDeviceConfig2);

        return Equals(camera1, camera2);
      }

      return false;
    }

    public static bool Equals(CameraModel camera1, CameraModel camera2)
    {
      // Compares identity only: name, physical id, record times and PTZ flag are ignored, so a
      // renamed camera still compares equal.
      return camera1.DeviceId == camera2.DeviceId && ServerModel.Equals(camera1.Server, camera2.Server);
    }

    #endregion

    public CameraModel Clone()
    {
      // Copies by XML round trip, so Server is rebuilt by ServerModel.Parse and the record times
      // are re-read. IsInTrialMode is not in the XML and is copied by hand, and cached presets are
      // not carried over.
      var clone = Parse(ToXmlElement());
      clone.IsInTrialMode = IsInTrialMode;
      return clone;
    }
  }

  /// <summary>
  /// A PTZ preset of one camera, built from the server's preset list.
  /// </summary>
  public class Preset
  {
    public Preset(string id, string label, CameraModel camera)
    {
      Id = id;
      Label = label;
      Camera = camera;
    }

    public Preset(string id, string label, CameraModel camera, int index) : this(id, label, camera)
    {
      // Zero-based position of the preset in the server's reply.
      Index = index;
    }

    public string Id { get; }

    public string Label { get; }

    public CameraModel Camera { get; private set; }
    public int Index { get; private set; }

    /// <summary>
    /// Returns null on every failure path rather than an empty list: an unsuccessful login, an HTTP
    /// status outside 2xx, a nonzero Error field, or any exception, which is logged.
    /// </summary>
    public static List<Preset> Enumerate(CameraModel camera)
    {
      try
      {
        var apiWrapper = new ElmebexApiWrapper();
        if (apiWrapper.TestLogin(camera.Server, false) != ResultCode.ResultCode_Success)
          return null;

        var presetReply = camera.Server.ApiClient.GetPresets(camera.DeviceId);
        // Error arrives as a string. Null converts to 0 and counts as success, while non-numeric
        // text throws and ends in the catch.
        if (!presetReply.IsSuccessStatusCode || Convert.ToInt32(presetReply.Value.Error) != 0)
          return null;

        // Select supplies the zero-based position, so the third entry gets Index 2.
        return presetReply.Value.Reply.Select((preset, index) => new Preset(preset.Id, preset.Name, camera, index)).ToList();
      }
      catch (Exception ex)
      {
        ElmebexVideo.WriteToLog(ex);

        return null;
      }
    }

    public override string ToString()
    {
      // A blank or whitespace label falls back to the id for display.
      return string.IsNullOrWhiteSpace(Label) ? Id : Label;
    }

  }
}

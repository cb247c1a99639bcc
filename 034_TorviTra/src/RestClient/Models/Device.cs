/*
 * Plain data classes shaped like one device entry in the JSON list that GetCameras reads from
 * rest/v1/devices. JavaScriptSerializer fills them by matching property names, with DeviceReply as
 * the top-level type and the other classes as its nested objects.
 */
using System.Collections.Generic;

namespace TorviTra.RestClient.Models
{
  public class Credentials
  {
    public string User { get; set; }

    public string Password { get; set; }
  }

  public class Group
  {
    public string Id { get; set; }

    public string Name { get; set; }
  }

  /// <summary>
  /// Motion settings of the device, with the record-before and record-after values as integers.
  /// </summary>
  public class Motion
  {
    public string Type { get; set; }

    public string Mask { get; set; }

    public int RecordBeforeS { get; set; }

    public int RecordAfterS { get; set; }
  }

  public class Options
  {
    public bool IsControlEnabled { get; set; }

    public bool IsAudioEnabled { get; set; }

    public bool IsDualStreamingDisabled { get; set; }

    public string DewarpingParams { get; set; }

    public string PreferredServerId { get; set; }

    public string FailoverPriority { get; set; }

    public string BackupQuality { get; set; }

    public string BackupContentType { get; set; }

    public string BackupPolicy { get; set; }
  }

  public class Parameters
  {
    public string PtzCapabilities { get; set; }
  }

  /// <summary>
  /// Properties missing from the JSON keep their defaults, so nested objects such as Options,
  /// Schedule or Motion can be null.
  /// </summary>
  public class DeviceReply
  {
    public string Id { get; set; }

    public string PhysicalId { get; set; }

    public string Url { get; set; }

    public string TypeId { get; set; }

    public string Name { get; set; }

    public string Mac { get; set; }

    public string ServerId { get; set; }

    public bool IsManuallyAdded { get; set; }

    public string Vendor { get; set; }

    public string Model { get; set; }

    public Group Group { get; set; }

    public Credentials Credentials { get; set; }

    public Parameters Parameters { get; set; }

    public string LogicalId { get; set; }

    public Options Options { get; set; }

    public Schedule Schedule { get; set; }

    public Motion Motion { get; set; }

    public string Status { get; set; }

    public bool IsLicenseUsed { get; set; }

    public string BackupQuality { get; set; }

    public string Capabilities { get; set; }
  }

  /// <summary>
  /// Recording schedule: an enabled flag, its list of tasks and the archive day limits.
  /// </summary>
  public class Schedule
  {
    public bool IsEnabled { get; set; }

    public List<Task> Tasks { get; set; }

    public int MinArchiveDays { get; set; }

    public int MaxArchiveDays { get; set; }
  }

  /// <summary>
  /// Named Task, so inside this namespace the name refers to this class and not to
  /// System.Threading.Tasks.Task.
  /// </summary>
  public class Task
  {
    public int StartTime { get; set; }

    public int EndTime { get; set; }

    public string RecordingType { get; set; }

    public int DayOfWeek { get; set; }

    public string StreamQuality { get; set; }

    public int Fps { get; set; }

    public int BitrateKbps { get; set; }

    public string MetadataTypes { get; set; }
  }
}

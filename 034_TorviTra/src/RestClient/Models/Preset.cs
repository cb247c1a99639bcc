/*
 * The reply of the PTZ preset query. Preset.Enumerate treats a nonzero Error as failure and maps
 * the Reply entries to Preset objects.
 */
using System.Collections.Generic;

namespace TorviTra.RestClient.Models
{
  public class ElmebexPreset
  {
    public string Id { get; set; }
    public string Name { get; set; }
  }

  public class PresetReply
  {
    public string Error { get; set; }
    public string ErrorId { get; set; }
    public string ErrorString { get; set; }
    public List<ElmebexPreset> Reply { get; set; }
  }
}

/*
 * One recorded footage span, with start and duration kept as strings.
 */
namespace TorviTra.RestClient.Models
{
  public class FootageReply
  {
    public string StartTimeMs;

    public string DurationMs;
  }
}

/*
 * The reply of the PTZ move and goto-preset commands, with an untyped Reply payload.
 */
namespace TorviTra.RestClient.Models
{
  public class PtzReply
  {
    public string Error;

    public string ErrorString;

    public object Reply;
  }
}

/*
 * The login session reply. CreateSession keeps Token for bearer authentication of later requests.
 */
namespace TorviTra.RestClient.Models
{
  public class SessionReply
  {
    public string Username;

    public string Token;

    public string AgeS;

    public string ExpiresInS;
  }
}

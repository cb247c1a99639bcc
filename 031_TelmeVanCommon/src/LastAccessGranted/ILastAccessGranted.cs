/*
 * Shows the cardholder, by id and display name, last granted access.
 */
namespace TelmeVan.Common.LastAccessGranted
{
  public interface ILastAccessGranted
  {
    void ShowLastAccessGranted(long cardholderId, string cardholderDisplayName);
  }
}

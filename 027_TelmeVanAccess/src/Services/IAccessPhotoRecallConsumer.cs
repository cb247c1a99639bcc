/*
 * Receives photo recall updates as two strings, one of transactions and one of image paths.
 */
namespace TelmeVan.Access.Services
{
    public interface IAccessPhotoRecallConsumer
    {
        void HandlePhotoRecallUpdate(string jsonTransactions, string jsonImagePaths);
    }
}

/*
 * Photo recall event handler signature, plus a callback taking transactions and image paths as two
 * strings.
 */
namespace TelmeVan.Access.Eventing.PhotoRecall
{
    public delegate void AccessPhotoRecallEventHandler(object sender, AccessPhotoRecallEventArgs args);
    public delegate void AccessPhotoRecallHandler(string jsonTransactions, string jsonImagePaths);
}

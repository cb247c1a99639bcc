/*
 * Handler signature and listener contract for bunch command events, whose listeners receive the
 * compressed event form.
 */
namespace TelmeVan.Access.Eventing.BunchCommands
{
    public delegate void BunchCommandsEventHandler(object sender, BunchCommandsEventArgs args);

    public interface IBunchCommandsEventListener
    {
        void HandleEvent(BunchCommandsCompressedEvent e);
        string ID { get; }
    }
}

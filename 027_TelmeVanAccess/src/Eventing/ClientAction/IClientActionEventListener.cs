/*
 * Handler signature and listener contract for client action events; each listener also exposes a
 * string ID.
 */
namespace TelmeVan.Access.Eventing.ClientAction
{
    public delegate void ClientActionEventHandler(object sender, ClientActionEventArgs args);

    public interface IClientActionEventListener
    {
        void HandleEvent(ClientActionEvent e);
        string ID { get; }
    }
}

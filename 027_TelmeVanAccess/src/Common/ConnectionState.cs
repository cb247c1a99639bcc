/*
 * Panel connection state stored as a short, including an unknown state.
 */
namespace TelmeVan.Access.Common;

public enum ConnectionState : short
{
    PanelDisconnected = 0,
    PanelConnected = 1,
    PanelUnknown = 2
}

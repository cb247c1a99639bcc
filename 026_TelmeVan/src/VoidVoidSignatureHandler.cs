/*
 * Parameterless void delegate type for simple notification callbacks.
 */
namespace TelmeVan
{
    public delegate void VoidVoidSignatureHandler();
}

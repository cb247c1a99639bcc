/*
 * Delegate type for callbacks that take one string and return nothing.
 */
namespace TelmeVan
{
    public delegate void VoidStringSigntureHandler(string s);
}

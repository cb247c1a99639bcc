/*
 * Delegate type taking two strings in order and returning nothing.
 */
namespace TelmeVan
{
    public delegate void VoidStringStringSigntureHandler(string s1, string s2);
}

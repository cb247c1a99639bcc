/*
 * Delegate type taking a single bool argument and returning nothing.
 */
namespace TelmeVan
{
    public delegate void voidBoolSignatureDelegate(bool booLean);
}

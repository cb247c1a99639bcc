/*
 * Card number display formats and card number generation methods; None is zero.
 */
namespace TelmeVan.Utilities
{
    public enum CardDataNumberFormat
    {
        Decimal = 0,
        Hex = 0x1
    }

    public enum CardGenerationMethod
    {
        None = 0,
        Increment = 0x1,
        Decrement = 0x2,
        Random = 0x4
    }
}

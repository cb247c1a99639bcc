/*
 * Lists five kinds of enclosing character, from quotes to brackets and parentheses.
 */
namespace TelmeVan.Extensions
{
    public enum EncapsulationCharacter
    {
        SingleQuote = 0,
        DoubleQuote = 1,
        SquareBracket = 2,
        CurlyBracket = 3,
        Parenthesis = 4,
    }
}

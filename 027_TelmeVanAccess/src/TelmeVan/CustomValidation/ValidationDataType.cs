namespace TelmeVan.CustomValidation
{
    /// <summary>
    ///     The data type that we expect the user's inputted value to contain.
    /// </summary>
    public enum ValidationDataType
    {
        /// <summary>
        ///     A positive/negative number with 2 decimal places of precision or.
        /// </summary>
        Currency,

        /// <summary>
        ///     Any valid date in the current locale of the client.
        /// </summary>
        Date,

        /// <summary>
        ///     A positive/negative number with 14 decimal places of precision or.
        /// </summary>
        Double,

        /// <summary>
        ///     A positive/negative integral number with no decimal places of precision or. This is going to be interpreted as a
        ///     32 bit INT.
        /// </summary>
        Integer,

        /// <summary>
        ///     These are always valid to the parser, but they can still be validated against.
        /// </summary>
        String
    }
}

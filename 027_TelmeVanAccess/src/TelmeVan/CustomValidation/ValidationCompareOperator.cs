namespace TelmeVan.CustomValidation
{
    /// <summary>
    ///     The CompareOperator is used to determine how to compare the user-specified value with the final, computed value
    ///     from the evaluation of the TextPattern and other binding replacement operations.
    /// </summary>
    /// <remarks>
    ///     If GreaterThan, LessThan, GreaterThanEqual, LessThanEqual, or NotEqual are specified along with a DataType of
    ///     String, then
    ///     the validation will always fail because these operations cannot be performed on a string comparison.
    /// </remarks>
    public enum ValidationCompareOperator
    {
        /// <summary>
        ///     Only check if the string value can be converted to the designated type
        /// </summary>
        DataTypeCheck,

        /// <summary>
        ///     The two values must be equal
        /// </summary>
        Equal,

        /// <summary>
        ///     The inputted value must be greater than the validation value
        /// </summary>
        GreaterThan,

        /// <summary>
        ///     The inputted value must be greater than or equal to the designated validation value
        /// </summary>
        GreaterThanEqual,

        /// <summary>
        ///     The inputted value must be less that the validation value
        /// </summary>
        LessThan,

        /// <summary>
        ///     The inputted value must be less that or equal to the validation value
        /// </summary>
        LessThanEqual,

        /// <summary>
        ///     The two values should not be equal
        /// </summary>
        NotEqual
    }
}

namespace TelmeVan.CustomValidation
{
    /// <summary>
    ///     The type of display format to use when printing out the error messages to the user.
    /// </summary>
    public enum ValidationSummaryDisplayMode
    {
        /// <summary>Display in each-error-on-its-on-line mode </summary>
        List,

        /// <summary>Same as List, just displayed with HTML bullets at each error </summary>
        BulletList,

        /// <summary>Write the list out all on a single line </summary>
        SingleParagraph,

        /// <summary>
        ///     Similar to the BulletList display, but ignore any custom formatting tags that are present.
        /// </summary>
        Simple
    }
}

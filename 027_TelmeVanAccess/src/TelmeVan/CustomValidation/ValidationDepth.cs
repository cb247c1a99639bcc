namespace TelmeVan.CustomValidation
{
    /// <summary>
    ///     The depth of the validation that should be completed. Embedded controls can be excluded using this property.
    /// </summary>
    public enum ValidationDepth
    {
        /// <summary>
        ///     Ignore any child controls that may exit beneath this component
        /// </summary>
        ContainerOnly,

        /// <summary>
        ///     Find any validation components that exist under this container and ensure that they are validated also
        /// </summary>
        All
    }
}

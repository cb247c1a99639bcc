namespace TelmeVan.BusinessObject.Utilities.Masking
{
    /// <summary>How a designer control masks the value it shows.</summary>
    public enum MaskType
    {
        None,
        NoMask = None
    }
}

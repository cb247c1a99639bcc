namespace TelmeVan.Data
{
    /// <summary>The value that stands for NULL in an entity's id fields (DataConstants' -1).</summary>
    public static class DataEntities
    {
        public const int nullValue = DataConstants.NullInt;
    }
}

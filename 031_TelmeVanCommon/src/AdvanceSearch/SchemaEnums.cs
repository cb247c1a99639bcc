namespace TelmeVan.Common.AdvanceSearch
{
    /// <summary>The role of a CardHolders table in the advanced search.</summary>
    public enum TableType
    {
        Unknown,
        Base,
        Related,
        Lookup,
        BadgeType,
        Extended,
        Keys,
        Other,
    }

    /// <summary>The role of a column in its table.</summary>
    public enum FieldType
    {
        Unknown,
        Data,
        ForeignKey,
        PrimaryKey,
    }

    /// <summary>The search data type of a column, from its SQL type.</summary>
    public enum DataType
    {
        Unknown,
        Boolean,
        Date,
        Image,
        Numeric,
        String,
    }
}

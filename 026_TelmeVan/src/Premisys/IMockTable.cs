namespace TelmeVan.Premisys
{
    /// <summary>
    /// Same shape as TelmeVan.Cardholders.IMockTable, but a distinct type.
    /// </summary>
    public interface IMockTable
    {
        void SubmitChanges();
    }
}

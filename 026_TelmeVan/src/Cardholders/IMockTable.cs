/*
 * Declares one SubmitChanges operation for table objects to implement.
 */
namespace TelmeVan.Cardholders
{
    public interface IMockTable
    {
        void SubmitChanges();
    }
}

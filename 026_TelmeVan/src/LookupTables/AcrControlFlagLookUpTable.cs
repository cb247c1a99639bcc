/*
 * Holds one lookup row whose id, name and description go to the IDNameDescriptionLookupTable base
 * constructor, and adds a visibility flag and a display order that only the constructor sets.
 */
namespace TelmeVan.LookupTables
{
    public class AcrControlFlagLookUpTable : IDNameDescriptionLookupTable
    {
        public AcrControlFlagLookUpTable(
            int id,
            string name,
            string description,
            bool isVisible,
            int displayOrder)
            :
            base(
                id,
                name,
                description)
        {
            IsVisible = isVisible;
            DisplayOrder = displayOrder;
        }

        public bool IsVisible { get; private set; }
        public int DisplayOrder { get; private set; }
    }
}

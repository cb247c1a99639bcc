/*
 * Extends the id, name and description lookup row with an abbreviation and an int value. The
 * constructor's userDefined argument is stored in the property UsrDefined.
 */
namespace TelmeVan.LookupTables
{
    public class DayFlagLookUpTable : IDNameDescriptionLookupTable
    {
        public DayFlagLookUpTable(
            int id, 
            string name, 
            string description, 
            string abbrev, 
            int userDefined) :
            
            base(
                    id, 
                    name,
                    description)
        {
            Abbrev = abbrev;
            UsrDefined = userDefined;
        }

        public string Abbrev { get; private set; }
        public int UsrDefined { get; private set; }
    }
}

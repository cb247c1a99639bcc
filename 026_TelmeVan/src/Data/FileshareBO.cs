using System.Linq;
using TelmeVan.Premisys;

namespace TelmeVan.BusinessObject.Fileshare
{
    /// <summary>The file shares of the system database, each with its type and directory.</summary>
    public static class FileshareBO
    {
        public static Premisys.Fileshare[] GetFileshares()
        {
            using (var db = PremisysDataContextWrapper.DataContext)
                return db.Fileshares.ToArray();
        }
    }
}

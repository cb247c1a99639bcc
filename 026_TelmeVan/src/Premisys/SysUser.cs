using System.Data.Linq.Mapping;
using System.Linq;

namespace TelmeVan.Premisys
{
    /// <summary>A user's row as the client reads it: by name, with the user's screen design.</summary>
    public partial class SysUser
    {
        [Column] public int? ScreenDesign_ID { get; set; }

        /// <summary>The user of the name, or null.</summary>
        public static SysUser Read(string name)
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                return db.SysUsers.FirstOrDefault(u => u.Name == name);
            }
        }
    }
}

using System;
using System.Linq;

namespace TelmeVan.Premisys
{
    /// <summary>Named values of the system database (dbo.ConfigValues), read and written by name.</summary>
    public partial class ConfigValue
    {
        /// <summary>The stored text, or defaultValue when the name has no row.</summary>
        public static string ReadValue(string name, string defaultValue)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                var row = db.ConfigValues.FirstOrDefault(c => c.item_name == name);
                return row == null ? defaultValue : row.item_value;
            }
        }

        /// <summary>Stores the value's text under the name, adding the row when it is new.</summary>
        public static void WriteValue(string name, object value)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                var row = db.ConfigValues.FirstOrDefault(c => c.item_name == name);
                if (row == null)
                {
                    row = new ConfigValue { item_name = name };
                    db.ConfigValues.InsertOnSubmit(row);
                }
                row.item_value = Convert.ToString(value);
                db.SubmitChanges();
            }
        }

        public static bool ReadConfigValueBool(string name, bool defaultValue)
        {
            bool result;
            return bool.TryParse(ReadValue(name, null), out result) ? result : defaultValue;
        }

        public static int ReadConfigValueInt(string name, int defaultValue)
        {
            int result;
            return int.TryParse(ReadValue(name, null), out result) ? result : defaultValue;
        }

        public static long ReadConfigValueLong(string name, long defaultValue)
        {
            long result;
            return long.TryParse(ReadValue(name, null), out result) ? result : defaultValue;
        }
    }
}

/*
 * Holds one system role row: its id, a category id, an optional parent role id, a product id, a
 * name and a description, all set once by the constructor.
 */
using System.ComponentModel;
using Newtonsoft.Json;

namespace TelmeVan.LookupTables {
    public class SysRoleTable {
        public SysRoleTable(int sysRoleId, int sysRoleCategoryId, int? parentRoleId, int productId, string name, string description) {
            SysRoleId           = sysRoleId;
            SysRoleCategoryId   = sysRoleCategoryId;
            ParentRoleId        = parentRoleId;
            ProductId           = productId;
            Name                = name;
            Description         = description;
        }

        public int SysRoleId {
            get;
            private set;
        }

        public int SysRoleCategoryId {
            get;
            private set;
        }
        
        /// <summary>
        /// Nullable, so a role may be stored without a parent id; any value is kept as given and is
        /// not checked against any SysRoleId.
        /// </summary>
        public int? ParentRoleId {
            get;
            private set;
        }

        public int ProductId {
            get;
            private set;
        }

        public string Name {
            get;
            private set;
        }

        public string Description {
            get;
            private set;
        }
    }
}

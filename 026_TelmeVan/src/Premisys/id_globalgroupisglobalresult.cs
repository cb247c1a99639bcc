/*
 * Holds the single nullable Bit column IsGlobalGroup from a LINQ to SQL query result. The field is
 * filled directly through its Storage name.
 */
using System;
using System.Data;
using System.Linq.Expressions;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
    public class ID_GlobalGroupIsGlobalResult
    {
        private System.Nullable<bool> _IsGlobalGroup;

        public ID_GlobalGroupIsGlobalResult()
        {
        }

        /// <summary>
        /// The value has three states. A caller testing == true treats null the same as false.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_IsGlobalGroup", DbType = "Bit")]
        public System.Nullable<bool> IsGlobalGroup
        {
            get
            {
                return this._IsGlobalGroup;
            }
            set
            {
                if ((this._IsGlobalGroup != value))
                {
                    this._IsGlobalGroup = value;
                }
            }
        }
    }
}

/*
 * Table description built from the shared ID, name and description, plus a list of column
 * descriptions that starts empty.
 */
using System.Collections.Generic;

namespace TelmeVan.Common.DataContracts
{
    [System.Runtime.Serialization.DataContract]
    public class IDDataTable : IDBaseObject
    {
        [System.Runtime.Serialization.DataMember]
        public List<IDDataColumn> Columns { get; set; }
        public IDDataTable()
        {
            Columns = new List<IDDataColumn>();
        }
    }
}

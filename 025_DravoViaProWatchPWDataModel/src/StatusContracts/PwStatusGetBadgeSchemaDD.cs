/*
 * Extends PwStatus with a column name and the list of strings offered for it as drop-down values;
 * both fields are serialized members.
 */
namespace DravoVia.ProWatch.PWDataModel.StatusContracts
{
    #region Usings

    using System.Collections.Generic;
    using System.Runtime.Serialization;

    #endregion

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]

    // ReSharper disable once InconsistentNaming
    public class PwStatusGetBadgeSchemaDD : PwStatus
    {
        [DataMember]
        public string columnName;

        [DataMember]
        public List<string> DropDownValues;
    }
}

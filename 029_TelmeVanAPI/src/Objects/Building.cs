using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    /// <summary>
    /// Plain holder whose members are all set by callers. CurrentMode is an int with no validation.
    /// </summary>
    [DataContract]
    public class Building
    {
        #region Constructors

        #endregion

        #region Properties
        [DataMember]
        public string Name { get; set; }
        [DataMember]
        public short BuildingId { get; set; }
        [DataMember]
        public int CurrentMode { get; set; }
        #endregion    
    }
}

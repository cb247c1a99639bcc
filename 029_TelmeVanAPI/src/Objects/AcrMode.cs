/*
 * Looks up an ACR mode id in LookupTable.AcrModes and exposes the mode's id, name and description
 * as a serializable value.
 */
using TelmeVan.LookupTables;
using System.Linq;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class AcrMode
    {
        #region Title Constructors

        public AcrMode(short acrModeId)
        {            
            IDNameDescriptionLookupTable selectedMode = LookupTable.AcrModes.FirstOrDefault(m => m.ID == acrModeId);

            // If the id is unknown, nothing is assigned. AcrModeId then stays 0, not the id passed
            // in, and Name and Description stay null.
            if (selectedMode != null)
            {
                this.AcrModeId = acrModeId;
                this.Name = selectedMode.Name;
                this.Description = selectedMode.Description;
            }
        }
                

        #endregion

        #region Properties

        [DataMember]
        public short AcrModeId { get; private set; }
        [DataMember]
        public string Name { get; private set; }
        [DataMember]
        public string Description { get; private set; }

        #endregion
    }
}

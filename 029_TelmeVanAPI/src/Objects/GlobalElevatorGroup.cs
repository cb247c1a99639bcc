/*
 * Exposes a global group of elevators as a data-contract object with no properties of its own;
 * ReadProperties just casts _accessUiItem to Premisys.GlobalGroup.
 */
using TelmeVan.API.Enums;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class GlobalElevatorGroup : ApiBaseObject
    {
        public GlobalElevatorGroup(Premisys.GlobalGroup elevatorGroup) : base(elevatorGroup)
        {            
        }

        protected override void ReadProperties()
        {
            var elevatorGlobalGroup = (Premisys.GlobalGroup)_accessUiItem;
        }
    }
}

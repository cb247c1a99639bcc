/*
 * Exposes a global group of doors as a data-contract object with no properties of its own;
 * ReadProperties just casts _accessUiItem to Premisys.GlobalGroup.
 */
using TelmeVan.API.Enums;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class GlobalDoorGroup : ApiBaseObject
    {
        public GlobalDoorGroup(Premisys.GlobalGroup doorGroup) : base(doorGroup)
        {            
        }

        protected override void ReadProperties()
        {
            var doorGlobalGroup = (Premisys.GlobalGroup)_accessUiItem;
        }
    }
}

/*
 * Exposes a global group of control points as a data-contract object with no properties of its
 * own; ReadProperties just casts _accessUiItem to Premisys.GlobalGroup.
 */
using TelmeVan.API.Enums;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class GlobalControlPointGroup : ApiBaseObject
    {
        public GlobalControlPointGroup(Premisys.GlobalGroup controlPointGroup) : base(controlPointGroup)
        {            
        }

        protected override void ReadProperties()
        {
            var cpGlobalGroup = (Premisys.GlobalGroup)_accessUiItem;
        }
    }
}

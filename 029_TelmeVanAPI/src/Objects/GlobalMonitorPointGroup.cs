/*
 * Exposes a global group of monitor points as a data-contract object with no properties of its
 * own; ReadProperties just casts _accessUiItem to Premisys.GlobalGroup.
 */
using TelmeVan.API.Enums;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class GlobalMonitorPointGroup : ApiBaseObject
    {
        public GlobalMonitorPointGroup(Premisys.GlobalGroup monitorPointGroup) : base(monitorPointGroup)
        {            
        }

        protected override void ReadProperties()
        {
            var monitorPointGlobalGroup = (Premisys.GlobalGroup)_accessUiItem;
        }
    }
}

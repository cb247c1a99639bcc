/*
 * Wraps a Premisys.GlobalGroup. ReadProperties casts the item but copies nothing, so only the base
 * Id, Node and PossibleActions are serialized.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class GlobalAlarmPointGroup : ApiBaseObject
    {
        #region Constructor
        public GlobalAlarmPointGroup(Premisys.GlobalGroup alarmPointGroup) : base(alarmPointGroup) { }
        #endregion

        protected override void ReadProperties()
        {
            Premisys.GlobalGroup alarmPointGroup = (Premisys.GlobalGroup)this._accessUiItem;
        }
    }
}

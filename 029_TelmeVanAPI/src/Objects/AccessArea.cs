/*
 * Wraps a Premisys.AccessArea for serialization. The base constructor stores the item and calls
 * ReadProperties, which copies the area's mode and occupancy settings into read-only properties.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class AccessArea : ApiBaseObject
    {
        #region Constructor
        public AccessArea(Premisys.AccessArea accessArea) : base(accessArea) { }
        #endregion

        protected override void ReadProperties()
        {
            Premisys.AccessArea accessArea = (Premisys.AccessArea)this._accessUiItem;
            // A missing AccessAreaMode_ID becomes 0 before the cast, so a null mode reads as
            // (AreaMode)0. The enum cast does not check that the number is a defined member.
            this.AreaMode = (Enums.AreaMode)(accessArea.AccessAreaMode_ID.HasValue ? accessArea.AccessAreaMode_ID.Value : 0);
            // The occupancy values are copied as nullable numbers with no conversion, so a null
            // stays null.
            this.MultiOccupancyRequired = accessArea.Multi_Occupancy;
            this.OccupancyControlEnabled = accessArea.Occupancy_Control_Enable;
            this.OccupancyMax = accessArea.Occupancy_Max;
            this.OccupancyUp = accessArea.Occupancy_Up;
            this.OccupancyDown = accessArea.Occupancy_Down;
        }

        #region Properties

        [DataMember]
        public API.Enums.AreaMode AreaMode { get; private set; }
        [DataMember]
        public short? MultiOccupancyRequired { get; private set; }
        [DataMember]
        public short? OccupancyControlEnabled { get; private set; }
        [DataMember]
        public int? OccupancyMax { get; private set; }
        [DataMember]
        public int? OccupancyUp { get; private set; }
        [DataMember]
        public int? OccupancyDown { get; private set; }

        #endregion
    }
}

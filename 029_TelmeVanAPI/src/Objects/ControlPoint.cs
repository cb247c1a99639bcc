/*
 * Wraps a Premisys.ControlPoint and exposes its controller id, Mercury index, default pulse and
 * output id.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class ControlPoint : ApiBaseObject
    {
        #region Constructor
        public ControlPoint(Premisys.ControlPoint controlPoint) : base(controlPoint) { }
        #endregion

        protected override void ReadProperties()
        {
            Premisys.ControlPoint controlPoint = (Premisys.ControlPoint)this._accessUiItem;
            // SCP_ID and Mercury_ControlPoint_Index are read with .Value, so both must be present.
            // If either is null, Nullable<T>.Value throws InvalidOperationException inside the
            // base constructor.
            this.ControllerId = controlPoint.SCP_ID.Value;
            this.MercuryIndex = controlPoint.Mercury_ControlPoint_Index.Value;
            this.DefaultPulse = controlPoint.DefaultPulse;
            this.OutputId = controlPoint.Output_ID;
        }
        #region Properties

        [DataMember]
        public short ControllerId { get; private set; }
        [DataMember]
        public short MercuryIndex { get; private set; }
        [DataMember]
        public short? DefaultPulse { get; private set; }
        [DataMember]
        public short? OutputId { get; private set; }
        #endregion
    }
}

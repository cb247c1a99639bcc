/*
 * Wraps a Premisys.Cabinet. ReadProperties, run from the base constructor, copies the node, SCP,
 * ACR and floor ids, resolves the front and back default modes through AcrMode, and keeps the
 * cabinet's monitor point dictionary. The two index helpers then scan that dictionary for the
 * lowest and highest Mercury monitor point index.
 */
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class Cabinet : ApiBaseObject
    {
        #region Constructor
        public Cabinet(Premisys.Cabinet cabinet) : base(cabinet) { }
        #endregion

        protected override void ReadProperties()
        {
            Premisys.Cabinet cabinet = (Premisys.Cabinet)this._accessUiItem;
            this.Name = cabinet.Name;
            this.NodeId = cabinet.NodeId;
            this.ScpId = cabinet.ScpId;
            this.FrontAcrId = cabinet.FrontAcrId;
            this.FrontFloorId = cabinet.FrontFloorId;
            this.BackAcrId = cabinet.BackAcrId;
            this.BackFloorId = cabinet.BackFloorId;            
            // A mode object is built only when the id is present. Otherwise FrontDefaultMode or
            // BackDefaultMode stays null.
            if (cabinet.FrontDefaultMode.HasValue)
                this.FrontDefaultMode = new AcrMode(cabinet.FrontDefaultMode.Value);
            if (cabinet.BackDefaultMode.HasValue)
                this.BackDefaultMode = new AcrMode(cabinet.BackDefaultMode.Value);
            // MonitorPointDictionary is assigned only here. On a Cabinet built from a null item it
            // stays null, and both index helpers throw when they read its Values.
            this.MonitorPointDictionary = cabinet.MonitorPointDictionary;
        }

        /// <summary>
        /// Points without a Mercury index are skipped, and -1 is returned when no point has one.
        /// For indexes 4, 9 and 2, this method returns 2 and the maximum helper returns 9.
        /// </summary>
        public short GetMinMonitorPointMercuryIndex()
        {
            List<short> returnIndexes = this.MonitorPointDictionary.Values.Where(s => s.Mercury_MonitorPoint_Index.HasValue).Select(s => s.Mercury_MonitorPoint_Index.Value).ToList();
            if (!returnIndexes.Any())
                return -1;
            return returnIndexes.Min();
        }

        /// <summary>
        /// Uses the same filter as the minimum helper, so the two helpers return -1 in the same
        /// cases.
        /// </summary>
        public short GetMaxMonitorPointMercuryIndex()
        {
            List<short> returnIndexes = this.MonitorPointDictionary.Values.Where(s => s.Mercury_MonitorPoint_Index.HasValue).Select(s => s.Mercury_MonitorPoint_Index.Value).ToList();
            if (!returnIndexes.Any())
                return -1;
            return returnIndexes.Max();
        }

        #region Properties

        [DataMember]
        public Dictionary<Premisys.Cabinet.RackMonoitorPointLocation, Premisys.MonitorPoint> MonitorPointDictionary { get; private set; }
        [DataMember]
        public string Name { get; private set; }
        [DataMember]
        public short NodeId { get; private set; }
        [DataMember]
        public short ScpId { get; private set; }
        [DataMember]
        public short FrontAcrId { get; private set; }
        [DataMember]
        public short BackAcrId { get; private set; }
        [DataMember]
        public short FrontFloorId { get; private set; }
        [DataMember]
        public short BackFloorId { get; private set; }        
        [DataMember]
        public AcrMode FrontDefaultMode { get; private set; }
        [DataMember]
        public AcrMode BackDefaultMode { get; private set; }
        #endregion
    }
}

/*
 * A photo recall configuration as a tree node. The overridden identity properties report fixed
 * namespace, parent and UI IDs whatever is assigned to them. The parameterless constructor only
 * creates empty lists. The second constructor copies ID, name and description from a generic node,
 * then flattens a PhotoRecallConfig into plain ID lists and additional-information records.
 */
using TelmeVan.Premisys;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace TelmeVan.Common.DataContracts
{
    [DataContract]
    public class IDPhotoRecallConfiguration : IDNodeObject
    {
        private const string CONST_UIID = "TelmeVan.AccessUI.PhotoRecallConfiguration";
        private const string CONST_ParentUIID = "TelmeVan.AccessUI.PhotoRecallCollection";
        private const short CONST_ParentID = 0;
        private const short CONST_NameSpaceID = 100;
        private const short CONST_ParentNameSpaceID = 99;

        [DataMember]
        public int LayoutID { get; set; }

        [DataMember]
        public int CardHolderFilterID { get; set; }

        [DataMember]
        public List<short> HardwareFilter { get; set; }

        [DataMember]
        public List<IDAdditionalInformation> AdditionalInfo { get; set; }

        [DataMember]
        public List<short> TransactionTypes { get; set; }

        /// <summary>
        /// Each getter returns its constant while the setter still writes the base property. After
        /// a set, this type therefore keeps reading the constant even though the base value has
        /// changed.
        /// </summary>
        public override short? ParentID { get => CONST_ParentID; set => base.ParentID = value; }

        public override short NamespaceID { get => CONST_NameSpaceID; set => base.NamespaceID = value; }

        public override short? ParentNamespaceID { get => CONST_ParentNameSpaceID; set => base.ParentNamespaceID = value; }

        public override string UI_ID { get => CONST_UIID; set => base.UI_ID = value; }

        public override string Parent_UI_ID { get => CONST_ParentUIID; set => base.Parent_UI_ID = value; }

        /// <summary>
        /// SubTypeID always reads as 0 here, so the assignments to it in both constructors only
        /// reach the base property.
        /// </summary>
        public override short? SubTypeID { get => 0; set => base.SubTypeID = value; }

        public IDPhotoRecallConfiguration()
        {
            SubTypeID = 0;
            HardwareFilter = new List<short>();
            AdditionalInfo = new List<IDAdditionalInformation>();
            TransactionTypes = new List<short>();
        }

        public IDPhotoRecallConfiguration(IDNodeObject idNode, TelmeVan.Premisys.PhotoRecallConfig prCfg)
        {
            // Only these three values come from idNode. Namespace, parent and UI IDs come from the
            // overrides above.
            ID = idNode.ID;
            Name = idNode.Name;
            Description = idNode.Description;
            SubTypeID = 0;
            HardwareFilter = new List<short>();
            AdditionalInfo = new List<IDAdditionalInformation>();
            TransactionTypes = new List<short>();

            LayoutID = prCfg.Layout_ID;
            CardHolderFilterID = prCfg.CardHolderFilter_ID;

            foreach (PhotoRecallHardwareFilter hf in prCfg.PhotoRecallHardwareFilters)
            {
                // Only the ACR_ID of each hardware filter is kept.
                HardwareFilter.Add(hf.ACR_ID);
            }
            foreach (PhotoRecallAdditionalInfo addInfo in prCfg.PhotoRecallAdditionalInfos)
            {
                // The record's ID is filled from PhotoRecallConfig_ID, not from an ID of the
                // additional-info row itself.
                AdditionalInfo.Add(new IDAdditionalInformation { ID = addInfo.PhotoRecallConfig_ID, TableName = addInfo.TableName, ColumnName = addInfo.ColumnName });
            }
            foreach (PhotoRecallTransType pt in prCfg.PhotoRecallTransTypes)
            {
                TransactionTypes.Add(pt.TransactionType_ID);
            }
        }
    }
}

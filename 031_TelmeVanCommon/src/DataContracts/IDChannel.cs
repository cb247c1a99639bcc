/*
 * Channel node of the access hierarchy: it belongs to a site by SiteID and holds the SCP panels
 * attached to it. Its namespace, parent namespace, UI ID and parent UI ID come from fixed
 * constants, so every channel reports the same four values.
 */
using System;
using System.Collections.Generic;

namespace TelmeVan.Common.DataContracts
{
    using System.Runtime.Serialization;

    [DataContract]
    public class IDChannel : IDNodeObject
    {
        private const string CONST_UIID = "TelmeVan.AccessUI.Channel";
        private const string CONST_ParentUIID = "TelmeVan.AccessUI.ChannelCollection";
        private const Int16 CONST_NameSpaceID = 3;
        private const Int16 CONST_ParentNameSpaceID = 2;

        [DataMember]
        public int SiteID { get; set; }

        [DataMember]
        public List<IDSCPPanel> SCPPanels { get; set; }

        /// <summary>
        /// The getter always returns the constant. The setter passes the value to the base
        /// property, which this getter never reads back, so an assigned value does not change what
        /// NamespaceID reports through an IDChannel.
        /// </summary>
        public override Int16 NamespaceID
        {
            get
            {
                return CONST_NameSpaceID;
            }
            set
            {
                base.NamespaceID = value;
            }

        }

        public override Int16? ParentNamespaceID
        {
            get
            {
                return CONST_ParentNameSpaceID;
            }
            set
            {
                base.ParentNamespaceID = value;
            }

        }


        public override string UI_ID
        {
            get
            {
                return CONST_UIID;
            }
            set
            {
                base.UI_ID = value;
            }
        }
        public override string Parent_UI_ID
        {
            get
            {
                return CONST_ParentUIID;
            }
            set
            {
                base.Parent_UI_ID = value;
            }
        }

        public IDChannel()
        {
            SCPPanels = new List<IDSCPPanel>();
        }
    }
}

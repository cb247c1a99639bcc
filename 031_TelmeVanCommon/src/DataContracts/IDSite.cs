/*
 * Site node at the top of the hierarchy shown here: a site holds channels, each channel holds SCP
 * panels, and each panel holds doors and elevators. Besides the constant namespace and UI
 * identifiers that every node type uses, a site also overrides ParentID, so ParentID is fixed too.
 */
using System;
using System.Collections.Generic;

namespace TelmeVan.Common.DataContracts
{
    using System.Runtime.Serialization;

    [DataContract]
    public class IDSite : IDNodeObject
    {
        private const string CONST_UIID = "TelmeVan.AccessUI.Site";
        private const string CONST_ParentUIID = "TelmeVan.AccessUI.SiteCollection";
        private const Int16 CONST_ParentID = 0;
        private const Int16 CONST_NameSpaceID = 1;
        private const Int16 CONST_ParentNameSpaceID = 0;

        [DataMember]
        public List<IDChannel> Channels { get; set; }

        /// <summary>
        /// The getter returns the constant 0 whatever was assigned, so every site reports the same
        /// ParentID. The setter still passes the value to base.ParentID.
        /// </summary>
        public override Int16? ParentID
        {
            get
            {
                return CONST_ParentID;
            }
            set
            {
                base.ParentID = value;
            }
        }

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

        /// <summary>
        /// Starts Channels empty. A deserialized site without a channel list keeps it null, because
        /// the serializer skips constructors.
        /// </summary>
        public IDSite()
        {
            Channels = new List<IDChannel>();
        }
    }
}

/*
 * Time zone node that holds a mode value and a list of intervals. As with the site node, its
 * ParentID is pinned to a constant alongside the constant namespace and UI identifiers. These five
 * properties therefore read the same for every time zone, regardless of what is assigned to them.
 */
using System;
using System.Collections.Generic;

namespace TelmeVan.Common.DataContracts
{
    using System.Runtime.Serialization;

    [DataContract]
    public class IDTimeZone : IDNodeObject
    {
        private const string CONST_UIID = "TelmeVan.AccessUI.TimeZone";
        private const string CONST_ParentUIID = "TelmeVan.AccessUI.TimeZoneCollection";
        private const Int16 CONST_ParentID = 0;
        private const Int16 CONST_NameSpaceID = 9;
        private const Int16 CONST_ParentNameSpaceID = 8;
        [DataMember]
        public IDTimeZoneMode TimeZoneMode { get; set; }
        [DataMember]
        public List<IDTimeZoneInterval> Intervals { get; set; }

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

        /// <summary>
        /// Declared with the short keyword, which is the same type as the Int16 used by the other
        /// overrides.
        /// </summary>
        public override short NamespaceID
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
        /// Creates an empty Intervals list, and TimeZoneMode keeps its default. A deserialized
        /// object lacking intervals keeps Intervals null, because the serializer does not call this
        /// constructor.
        /// </summary>
        public IDTimeZone()
        {
            Intervals = new List<IDTimeZoneInterval>();
        }
    }
}

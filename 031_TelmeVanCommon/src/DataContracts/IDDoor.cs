/*
 * Door node that reports fixed namespace and UI identifiers through overridden properties. The
 * setters hand values to the base class, while the getters keep returning this type's constants.
 */
using System;

namespace TelmeVan.Common.DataContracts
{
    using System.Runtime.Serialization;

    [DataContract]
    public class IDDoor : IDNodeObject
    {
        private const string CONST_UIID = "TelmeVan.AccessUI.Door";
        private const string CONST_ParentUIID = "TelmeVan.AccessUI.DoorCollection";
        /// <summary>
        /// This constant is public, unlike the others in this class, so other code can refer to the
        /// door namespace value as IDDoor.CONST_NameSpaceID without an instance.
        /// </summary>
        public const Int16 CONST_NameSpaceID = 70;
        private const Int16 CONST_ParentNameSpaceID = 69;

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


        /// <summary>
        /// Reads return the Door UI ID even after a set, because the setter writes only to the base
        /// property.
        /// </summary>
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
    }
}

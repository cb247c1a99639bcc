/*
 * Elevator node following the same pattern as the door node: its overridden namespace and UI ID
 * properties return fixed constants, and their setters forward assignments to the base class.
 */
using System;

namespace TelmeVan.Common.DataContracts
{
    using System.Runtime.Serialization;

    [DataContract]
    public class IDElevator : IDNodeObject
    {
        private const string CONST_UIID = "TelmeVan.AccessUI.Elevator";
        private const string CONST_ParentUIID = "TelmeVan.AccessUI.ElevatorCollection";
        private const Int16 CONST_NameSpaceID = 72;
        private const Int16 CONST_ParentNameSpaceID = 71;

        /// <summary>
        /// Read through an IDElevator, this yields the constant every time. An assigned value is
        /// handed to base.NamespaceID, which this getter ignores.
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
        /// <summary>
        /// Parent_UI_ID likewise stays the ElevatorCollection string whatever is assigned to it.
        /// </summary>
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

/*
 * SCP panel node that sits below a channel in the hierarchy: it holds lists of doors and
 * elevators, plus a Racks list typed as elevators. Like the other node types, it reports constant
 * namespace and UI identifiers through overrides whose setters only forward to the base class.
 */
using System;
using System.Collections.Generic;

namespace TelmeVan.Common.DataContracts
{
    using System.Runtime.Serialization;

    [DataContract]
    public class IDSCPPanel : IDNodeObject
    {
        private const string CONST_UIID = "TelmeVan.AccessUI.SCP";
        private const string CONST_ParentUIID = "TelmeVan.AccessUI.SCPCollection";
        private const Int16 CONST_NameSpaceID = 5;
        private const Int16 CONST_ParentNameSpaceID = 4;

        [DataMember]
        public List<IDDoor> Doors { get; set; }

        [DataMember]
        public List<IDElevator> Elevators { get; set; }

        [DataMember]
        public List<IDElevator> Racks { get; set; }

        /// <summary>
        /// Returns the panel constant no matter what was assigned.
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

        /// <summary>
        /// Creates empty Doors and Elevators lists so a newly built panel can be filled directly.
        /// Deserialization bypasses this constructor, so lists absent from a payload come back
        /// null.
        /// </summary>
        public IDSCPPanel()
        {
            Doors = new List<IDDoor>();
            Elevators = new List<IDElevator>();
        }
    }
}

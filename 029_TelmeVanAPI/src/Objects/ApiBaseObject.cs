/*
 * Base class for the serializable wrappers around Premisys UI items. The constructor stores the
 * item, wraps its Node and then calls the subclass's ReadProperties, so subclass constructors only
 * pass the item through. PossibleActions is rebuilt on each read from Node.NamespaceId through the
 * private predicates below, and a fixed set of cabinet actions is added for Rack nodes.
 * _accessUiItem and Node are the state that subclasses and the predicates share.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public abstract class ApiBaseObject
    {
        /// <summary>
        /// The wrapped source item. It is set only by the constructor, and only when non-null. Each
        /// subclass casts it to its own Premisys type inside ReadProperties.
        /// </summary>
        protected Premisys.AccessUIBase _accessUiItem;

        /// <summary>
        /// Called once, from the base constructor, after _accessUiItem and Node are set and before
        /// any derived constructor body runs. It is never called when the source item is null.
        /// </summary>
        protected abstract void ReadProperties();        

        #region Constructor

        public ApiBaseObject(Premisys.AccessUIBase accessUIItem)
        {
            // Node stays null when the item or its Node is null. PossibleActions then returns an
            // empty list.
            this.Node = null;
            // For a null item, ReadProperties is skipped, every subclass property keeps its
            // default value and Id is set to -1.
            if (accessUIItem != null)
            {
                this._accessUiItem = accessUIItem;

                if (accessUIItem.Node != null)
                    this.Node = new Node(accessUIItem.Node);

                // This call must come after _accessUiItem is assigned, because every
                // ReadProperties override casts that field and reads members from it. Called
                // earlier, the cast would yield null and the first member access would throw
                // NullReferenceException.
                this.ReadProperties();
            }
            else
                Id = -1;
        }
                

        #endregion

        #region Properties
        /// <summary>
        /// The base constructor assigns Id only in the null-item case (-1). None of the
        /// ReadProperties overrides shown sets it.
        /// </summary>
        [DataMember]
        public Int16 Id { get; set; }
        [DataMember]
        public Node Node { get; set; }

        /// <summary>
        /// A new list is built on every get, so a caller that changes the returned list does not
        /// affect the object. Entries follow the order of the checks. For example, a Node in the
        /// ACR namespace yields ACRModeControl, ForcedOpenMask, HeldOpenMask, ACRUnlock,
        /// ReaderLEDMode and AbortWaitForDoorOpenState, and an AccessArea node yields
        /// AntipassBackFreeAll and AccessAreaControl.
        /// </summary>
        [DataMember]
        public List<API.Enums.ActionType> PossibleActions
        {
            get
            {
                List<TelmeVan.API.Enums.ActionType> posssibleActions = new List<TelmeVan.API.Enums.ActionType>();
                // This guard is needed because every predicate below dereferences Node.
                if (this.Node != null)
                {
                    if (this.HasActionDeleteAllActions)
                        posssibleActions.Add(API.Enums.ActionType.DeleteAllActions);
                    if (this.HasActionMonitorPointMask)
                        posssibleActions.Add(API.Enums.ActionType.MonitorPointMask);
                    if (this.HasActionControlPointControl)
                        posssibleActions.Add(API.Enums.ActionType.ControlPointControl);
                    if (this.HasActionACRModeControl)
                        posssibleActions.Add(API.Enums.ActionType.ACRModeControl);
                    if (this.HasActionForcedOpenMask)
                        posssibleActions.Add(API.Enums.ActionType.ForcedOpenMask);
                    if (this.HasActionHeldOpenMask)
                        posssibleActions.Add(API.Enums.ActionType.HeldOpenMask);
                    if (this.HasActionACRUnlock)
                        posssibleActions.Add(API.Enums.ActionType.ACRUnlock);
                    if (this.HasActionProcedure)
                        posssibleActions.Add(API.Enums.ActionType.Procedure);
                    if (this.HasActionTriggerVar)
                        posssibleActions.Add(API.Enums.ActionType.TriggerVar);
                    if (this.HasActionTimeZoneCmd)
                        posssibleActions.Add(API.Enums.ActionType.TimeZoneCmd);
                    if (this.HasActionReaderLEDMode)
                        posssibleActions.Add(API.Enums.ActionType.ReaderLEDMode);
                    if (this.HasActionAntipassBackFreeAll)
                        posssibleActions.Add(API.Enums.ActionType.AntipassBackFreeAll);
                    if (this.HasActionModemDialString)
                        posssibleActions.Add(API.Enums.ActionType.ModemDialString);
                    if (this.HasActionRawHexOutput)
                        posssibleActions.Add(API.Enums.ActionType.RawHexOutput);
                    if (this.HasActionMonitorPointGroupSet)
                        posssibleActions.Add(API.Enums.ActionType.MonitorPointGroupSet);
                    if (this.HasActionMonitorPointGroupTestMask)
                        posssibleActions.Add(API.Enums.ActionType.MonitorPointGroupTestMask);
                    if (this.HasActionMonitorPointGroupTestActive)
                        posssibleActions.Add(API.Enums.ActionType.MonitorPointGroupTestActive);
                    if (this.HasActionAccessAreaControl)
                        posssibleActions.Add(API.Enums.ActionType.AccessAreaControl);
                    if (this.HasActionAbortWaitForDoorOpenState)
                        posssibleActions.Add(API.Enums.ActionType.AbortWaitForDoorOpenState);
                    if (this.HasActionTemporaryReaderLEDControl)
                        posssibleActions.Add(API.Enums.ActionType.TemporaryReaderLEDControl);
                    if (this.HasActionLCDTextOutput)
                        posssibleActions.Add(API.Enums.ActionType.LCDTextOutput);
                    if (this.HasActionAlternatePortModemDialString)
                        posssibleActions.Add(API.Enums.ActionType.AlternatePortModemDialString);
                    if (this.HasActionDelay)
                        posssibleActions.Add(API.Enums.ActionType.Delay);
                    // A Rack node matches none of the predicates, so its list holds exactly these
                    // eight cabinet action types, added with no further test.
                    if (this.IsRack)
                    {
                        posssibleActions.Add(API.Enums.ActionType.CabinetLEDControl);
                        posssibleActions.Add(API.Enums.ActionType.CabinetBuzzerControl);
                        posssibleActions.Add(API.Enums.ActionType.CabinetLockRelayControl);
                        posssibleActions.Add(API.Enums.ActionType.CabinetPowerControl);
                        posssibleActions.Add(API.Enums.ActionType.CabinetConfiguration);
                        posssibleActions.Add(API.Enums.ActionType.EnableCabinetDTR);
                        posssibleActions.Add(API.Enums.ActionType.EnableCabinetNoIAC);
                        posssibleActions.Add(API.Enums.ActionType.EnableCabinetIgnoreDoor);
                    }
                }
                // The method returns an empty list, not null, when Node is null or no check
                // matches.
                return posssibleActions;
            }
        }
        #endregion

        #region Possible (but not certain) Actions
        /// <summary>
        /// Each predicate compares Node.NamespaceId with an int-cast Namespace member. Each one may
        /// be read only when Node is non-null. The predicates that return a constant false keep
        /// their action types out of every list.
        /// </summary>
        private bool HasActionDeleteAllActions { get { return false; } } // possible on all.. but not sure why.   There isn't really an action of this type in the shared library
        private bool HasActionMonitorPointMask { get { return this.Node.NamespaceId == (int)TelmeVan.Namespace.MonitorPoint || this.Node.NamespaceId == (int)TelmeVan.Namespace.RackMonitorPoint; } }
        private bool HasActionControlPointControl { get { return this.Node.NamespaceId == (int)TelmeVan.Namespace.ControlPoint || this.Node.NamespaceId == (int)TelmeVan.Namespace.RackControlPoint; } }
        /// <summary>
        /// Covers the ACR namespaces except ElevatorFloorGroupACR. HasActionACRUnlock below
        /// includes that namespace as well.
        /// </summary>
        private bool HasActionACRModeControl { get { return this.Node.NamespaceId == (int)TelmeVan.Namespace.ACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.FloorGroupACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.CardholderGroupFloorGroupACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.AccessGroupFloorGroupACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.FloorACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.ArmDisarmACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.AccessAreaDetectorPointACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.ElevatorACR; } }
        /// <summary>
        /// Only plain ACR and CardholderGroupFloorGroupACR qualify. HasActionHeldOpenMask uses the
        /// same two.
        /// </summary>
        private bool HasActionForcedOpenMask { get { return this.Node.NamespaceId == (int)TelmeVan.Namespace.ACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.CardholderGroupFloorGroupACR; } }
        private bool HasActionHeldOpenMask { get { return this.Node.NamespaceId == (int)TelmeVan.Namespace.ACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.CardholderGroupFloorGroupACR; } }
        private bool HasActionACRUnlock { get { return this.Node.NamespaceId == (int)TelmeVan.Namespace.ACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.FloorGroupACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.CardholderGroupFloorGroupACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.AccessGroupFloorGroupACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.ElevatorFloorGroupACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.FloorACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.ArmDisarmACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.AccessAreaDetectorPointACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.ElevatorACR; } }
        private bool HasActionProcedure { get { return this.Node.NamespaceId == (int)TelmeVan.Namespace.Procedure || this.Node.NamespaceId == (int)TelmeVan.Namespace.RandomWeightedProcedure; } }
        private bool HasActionTriggerVar { get { return this.Node.NamespaceId == (int)TelmeVan.Namespace.TriggerVar; } }
        private bool HasActionTimeZoneCmd { get { return this.Node.NamespaceId == (int)TelmeVan.Namespace.TimeZone; } }
        /// <summary>
        /// Uses the same four ACR namespaces as HasActionAbortWaitForDoorOpenState.
        /// </summary>
        private bool HasActionReaderLEDMode { get { return this.Node.NamespaceId == (int)TelmeVan.Namespace.ACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.FloorGroupACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.CardholderGroupFloorGroupACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.AccessGroupFloorGroupACR; } }
        private bool HasActionAntipassBackFreeAll { get { return this.Node.NamespaceId == (int)TelmeVan.Namespace.AccessArea; } }
        private bool HasActionModemDialString { get { return false; } } // possible, but not sure why or supported                
        private bool HasActionRawHexOutput { get { return false; } } // possible, but not sure why or supported
        /// <summary>
        /// Matches the three monitor point group namespaces: plain, rack and global.
        /// </summary>
        private bool HasActionMonitorPointGroupSet { get { return this.Node.NamespaceId == (int)TelmeVan.Namespace.MonitorPointGroup || this.Node.NamespaceId == (int)TelmeVan.Namespace.RackMonitorPointGroup || this.Node.NamespaceId == (int)TelmeVan.Namespace.GlobalMonitorPointGroup; } }
        private bool HasActionMonitorPointGroupTestMask { get { return false; } } // possible, but not sure why or supported
        private bool HasActionMonitorPointGroupTestActive { get { return false; } } // possible, but not sure why or supported
        private bool HasActionAccessAreaControl { get { return this.Node.NamespaceId == (int)TelmeVan.Namespace.AccessArea; } }
        private bool HasActionAbortWaitForDoorOpenState { get { return this.Node.NamespaceId == (int)TelmeVan.Namespace.ACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.FloorGroupACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.CardholderGroupFloorGroupACR || this.Node.NamespaceId == (int)TelmeVan.Namespace.AccessGroupFloorGroupACR; } }
        private bool HasActionTemporaryReaderLEDControl { get { return false; } } // possible, but not sure why or supported
        private bool HasActionLCDTextOutput { get { return false; } } // possible, but not sure why or supported
        private bool HasActionAlternatePortModemDialString { get { return false; } } // possible, but not sure why or supported
        private bool HasActionDelay { get { return false; } } // possible, but not sure why or supported
        
        /// <summary>
        /// A Rack node is the only case that adds the cabinet actions in PossibleActions.
        /// </summary>
        private bool IsRack { get {return this.Node.NamespaceId == (int)TelmeVan.Namespace.Rack; } }
        #endregion
    }
}

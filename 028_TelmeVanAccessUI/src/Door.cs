/*
 * Represents one door as an access control reader and adds two stored values: the associated time
 * zone and the first-card-unlock flag. Both are loaded through AccessControlReader lookups keyed
 * by AcrId and ScpId after base construction or Read. Update writes them back to the
 * AccessControlReaders row and logs each change to the server log. Delete clears system-generated
 * objects and indicator icon links before the base delete. The properties and actions dialogs are
 * created here, and the door-tab variant saves on OK and routes failures to the application
 * exception handler.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Exceptions;
using TelmeVan.AccessUI.IndicatorIcons;
using TelmeVan.AccessUI.Objects.SystemGenerated;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Logging;
using TelmeVan.Premisys.Model;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Data and actions for a door.
    /// </summary>
    public class Door : ACR
    {
        public enum DoorActionTransCode : short
        {
            MomentaryUnlock = 1,  // Momentary unlock strike - Async command
            Unlock = 2,           // Unlock strike - Async command
            Lock = 3,             // Lock strike - Async command
            Lockout = 4,          // Lockout strike - Async command
        }

        /// <summary>
        /// Returns the shared SystemGeneratedManager singleton on every access; Update goes through
        /// this property, while Delete calls the manager's static DeleteSysObjects directly.
        /// </summary>
        private SystemGeneratedManager TriggersManager
        {
            get { return SystemGeneratedManager.Instance; }
        }

        /// <summary>
        /// Null means no time zone has been loaded or set. Each constructor runs its lookups only
        /// while this is still null, so a value already set during base construction is kept.
        /// </summary>
        private short? _associatedTimeZoneID;

        public short? AssociatedTimeZoneID
        {
            get => _associatedTimeZoneID;
            set => _associatedTimeZoneID = value;
        }
        public bool IsFirstCardUnlock { get; set; }

        public Door() : base() { }

        public Door(LinkNode linkNode) : base (linkNode) { }

        public Door(int databaseId) : this(databaseId, null) { }

        public Door(int databaseId, object parent) : base(databaseId, parent)
        {
            if (!AssociatedTimeZoneID.HasValue)
            {
                AssociatedTimeZoneID = AccessControlReader.FindDoorTimeZoneID(this.AcrId, this.ScpId);
                // The flag is loaded only inside the same null check, so if a time zone was
                // already present, IsFirstCardUnlock keeps whatever value it had.
                IsFirstCardUnlock = AccessControlReader.FindUseFirstCardDoorUnlock(this.AcrId, this.ScpId);
            }
        }

        public Door(int databaseId, int mercuryIndex, object parent) : base(databaseId, mercuryIndex, parent)
        {
            if (!AssociatedTimeZoneID.HasValue)
            {
                AssociatedTimeZoneID = AccessControlReader.FindDoorTimeZoneID(this.AcrId, this.ScpId);
                IsFirstCardUnlock = AccessControlReader.FindUseFirstCardDoorUnlock(this.AcrId, this.ScpId);
            }
        }

        public Door(int databaseId, int scpId, int mercuryIndex, int readerConfigurationId, int pairedAcrId, int readerSioId, int readerId, int strikeSioId, int strikeOutputId, int strikeMinimumTime, int strikeMaximumTime, int strikeModeId, int doorSioId, int doorInputId, int doorHoldOpenTime, int rex0SioId, int rex0InputId, int rex1SioId, int rex1InputId, int alternateReaderSioId, int alternateReaderId, int alternateReaderConfigurationId, int cardDataFormatFlag, int antiPassbackModeId, int antiPassbackAreaInId, int antiPassbackAreaToId, int acrControlFlags, int offlineModeId, int defaultModeId, int ledModeId, int preHeldOpenAlarm, int antiPassbackDelay, int adaDoorStrikeTime, int adaDoorHoldOpenTime, int rexTimeZoneMask, int rexTimeZoneLast, int readerFlags, object parent) : base(databaseId,  scpId,  mercuryIndex,  readerConfigurationId,  pairedAcrId,  readerSioId,  readerId,  strikeSioId,  strikeOutputId,  strikeMinimumTime,  strikeMaximumTime,  strikeModeId,  doorSioId,  doorInputId,  doorHoldOpenTime,  rex0SioId,  rex0InputId,  rex1SioId,  rex1InputId,  alternateReaderSioId,  alternateReaderId,  alternateReaderConfigurationId,  cardDataFormatFlag,  antiPassbackModeId,  antiPassbackAreaInId,  antiPassbackAreaToId,  acrControlFlags,  offlineModeId,  defaultModeId,  ledModeId,  preHeldOpenAlarm,  antiPassbackDelay,  adaDoorStrikeTime,  adaDoorHoldOpenTime, rexTimeZoneMask, rexTimeZoneLast, readerFlags,  parent)
        {
            if (!AssociatedTimeZoneID.HasValue)
            {
                // The time-zone lookup here takes the databaseId and scpId arguments, while the
                // flag lookup reads the AcrId and ScpId properties.
                AssociatedTimeZoneID = AccessControlReader.FindDoorTimeZoneID(databaseId, scpId);
                IsFirstCardUnlock = AccessControlReader.FindUseFirstCardDoorUnlock(this.AcrId, this.ScpId);
            }
        }

        /// <summary>
        /// Passes the current inherited isEditMode to the dialog and then sets it to true, so only
        /// a dialog opened while the flag is false is built in non-edit mode; every later dialog is
        /// in edit mode.
        /// </summary>
        public override PropertiesBase GetPropertiesDialog()
        {
            var dialog = new DoorProperties(this, isEditMode);
            isEditMode = true;

            return dialog;
        }

        /// <summary>
        /// Unlike the parameterless overload, this one leaves isEditMode unchanged. When asked, it
        /// switches the dialog to its door tab before returning it.
        /// </summary>
        public PropertiesBase GetPropertiesDialog(bool isDoorTabSelect)
        {
            var dialog = new DoorProperties(this, isEditMode);

            if (isDoorTabSelect)
                dialog.SelectDoorTab();

            return dialog;
        }

        public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
        {
            return new DoorActions(this, methods);
        }

        [Localizable(false)]
        public override void UpdateNameBasedOnIoBoard(string sioName, int pointIndex)
        {
            // The zero-based point index is shown one-based: pointIndex 0 gives "<sioName> Door
            // 1". The link node, if any, is renamed to match.
            Name = string.Format("{0} Door {1}", sioName, (pointIndex + 1).ToString());

            if (Link != null)
            {
                Link.Name = Name;
            }
        }

        public override bool UserHasComponentPermission(TelmeVan.Common.Security.AccessPermissionType permissionType)
        {
            // Starts at true and ANDs in a single check, so the result equals the door permission
            // helper's answer for this node (called with false as its third argument).
            bool permission = true;

            permission &= TelmeVan.AccessUI.Security.SecurityPermissionHelper.UserHasComponentPermissionForDoor(_nodeId, permissionType, false);

            return permission;
        }

        public override void Update()
        {
            // System-generated objects are refreshed first, then the base reader data, and only
            // then the time zone and first-card flag columns on the matching reader row.
            TriggersManager.UpdateSysObjects(this);

            base.Update();

            using (PremisysDataContext premisysDB = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // First throws if no AccessControlReaders row matches both AcrId and ScpId, so the
                // reader row must already exist.
                var securityOpertaion = premisysDB.AccessControlReaders.First(acr => acr.ACR_ID == AcrId && acr.SCP_ID == ScpId);

                // A message is built only when the stored and new time zone differ. Stored 3 and
                // new 3 give null, so nothing is logged. Stored null and new 5 give the
                // "associated" message. A new value of null makes the >= 0 test false, so the
                // "unassigned" text is chosen; a negative value gives the same text.
                var alarmLogMessage = (securityOpertaion.AssociatedTimeZoneID == null ?
                    null : (int?)securityOpertaion.AssociatedTimeZoneID) == (AssociatedTimeZoneID == null ? null : (int?)AssociatedTimeZoneID)
                            ? null
                            : ((AssociatedTimeZoneID == null ?
                                null : (int?)AssociatedTimeZoneID) >= 0
                                    ? string.Format("The timezone with ID={0} is associated with the {1} door (door NodeID={2})", AssociatedTimeZoneID, Name,
                                        Node_ID)
                                    : string.Format("The timezone is unassigned from the {0} door (door NodeID={1})", Name, Node_ID));

                if (alarmLogMessage != null)
                {
                    AppContext.One.Logger.ServerLog(alarmLogMessage, Category.Schedule);
                }

                // Written whether or not it changed; SubmitChanges sends only columns that
                // actually differ.
                securityOpertaion.AssociatedTimeZoneID = AssociatedTimeZoneID;

                var ldOld = securityOpertaion.IsFirstCardUnlock;
                var ldNew = IsFirstCardUnlock;
                // Only the fact of the change is logged, not the old or new value.
                var updFLag = ldOld != ldNew ? string.Format(
                    "The FirstCardUnlock field is changed for the {0} door (door NodeID={1})",
                    Name, Node_ID) : null;

                if (updFLag != null)
                {
                    AppContext.One.Logger.ServerLog(updFLag, Category.Schedule);
                }

                securityOpertaion.IsFirstCardUnlock = IsFirstCardUnlock;

                // A single SubmitChanges writes both the time zone and the flag. The "door is
                // updated" log below runs after the context is disposed.
                premisysDB.SubmitChanges();
            }

            AppContext.One.Logger.ServerLog(string.Format("The {0} door is updated. NodeID: {1}", Name, Node_ID), Category.Schedule);
        }

        [Localizable(false)]
        public override void Delete()
        {
            // System objects and icon links for this node are removed before base.Delete. Name and
            // Node_ID are still read afterwards for the log message.
            SystemGeneratedManager.DeleteSysObjects(this);

            IndicatorIcon.DeleteIndicatorIconLinks((int)HardwareIcon.GetIconSet.DoorIcons, Node_ID);

            base.Delete();
            
            AppContext.One.Logger.ServerLog(string.Format("The {0} door is deleted. NodeID: {1}", Name, Node_ID), Category.Schedule);
        }

        public override void Read()
        {
            base.Read();

            // Unlike the constructors, Read reloads both values unconditionally, replacing any
            // unsaved edits.
            AssociatedTimeZoneID = AccessControlReader.FindDoorTimeZoneID(this.AcrId, this.ScpId);
            IsFirstCardUnlock = AccessControlReader.FindUseFirstCardDoorUnlock(this.AcrId, this.ScpId);
        }

        public override int MenuMask
        {
            // Keeps every base menu bit and adds the trigger and report bits.
            get { return base.MenuMask | (int)MenuMaskValues.TriggerVisible | (int)MenuMaskValues.ReportVisible; }
        }

        /// <summary>
        /// Opens the properties dialog on its door tab. OK saves through Update. Cancel marks
        /// security data dirty and rethrows any data-layer exception the dialog recorded. Any other
        /// result is returned with no save. Because result is set before Update runs, an Update
        /// failure that the handler absorbs (Handle returns false) still returns OK.
        /// </summary>
        public virtual DialogResult PropertiesDialogDoorTabSelected(ImageList masterList)
        {
            DialogResult result = DialogResult.Cancel;

            try
            {
                using (PropertiesBase dlg = GetPropertiesDialog(true))
                {
                    dlg.MasterImageList = masterList;
                    result = dlg.ShowDialog();

                    if (result == DialogResult.OK)
                    {
                        Update();
                    }
                    else if (result == DialogResult.Cancel)
                    {
                        // The user could have made some changes to the security levels for the node,
                        // so mark them as being dirty so we can read them from the DB again.
                        SecurityIsDirty = true;
                        // And just in case an exception occurred while using the dialog that was thrown
                        // from the data layer, we'll want to rethrow it so the main form will be able
                        // to handle it.
                        if (dlg.DataExceptionOccurred)
                            throw dlg.DataException;
                    }
                }
            }
            catch (IDDataException dataException) // If thrown from data layer, it has been logged and should be handled by the presentation layer.
            {
                if (AppContext.One.ExHandler.Handle(dataException))
                    throw; // exit or rethrow
            }
            catch (MissingFeatureException)
            {
                // Rethrown untouched, bypassing the exception handler; it must stay above the
                // general catch, which would otherwise wrap it.
                throw;
            }
            catch (Exception e) // Presentation layer exceptions should be logged and handled here.
            {
                e.WriteToTrace();
                // Other failures are traced and wrapped with this object's type name; they are
                // rethrown only when the handler returns true.
                AccessUIException ex = new AccessUIException("Error occurred on Properties dialog for " + this.GetType().ToString(), e);
                if (AppContext.One.ExHandler.Handle(ex))
                    throw ex;
            }

            return result;
        }
    }
}

using System.Collections.Generic;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Actions;
using TelmeVan.AccessUI.Properties;
using TelmeVan.AccessUI.PropertiesDialogs;

namespace TelmeVan.AccessUI
{
    using Resources = TelmeVan.AccessUI.Properties.Resources;
    public abstract class LinkedEngageLock : EngageLock
    {
        /// <summary>
        /// Set only by the isOldItem constructors; it is false for all others.
        /// </summary>
        private readonly bool _isOldItem;

        /// <summary>
        /// Standard constructor.
        /// </summary>
        /// <param name="id">The linked engage lock id</param>
        /// <param name="nameSpaceId">The NameSpace Id of the linked engage lock</param>
        protected LinkedEngageLock(int id, short nameSpaceId)
            : base(id)
        {
            NameSpaceID = nameSpaceId;
        }

        /// <summary>
        /// An additional constructor to account for the old NDE items.
        /// </summary>
        /// <param name="id">The linked engage lock id</param>
        /// <param name="nameSpaceId">The NameSpace Id of the linked engage lock</param>
        /// <param name="isOldItem">Specifies whether or not the lock is an old engage lock</param>
        protected LinkedEngageLock(int id, short nameSpaceId, bool isOldItem)
            : base(id)
        {
            NameSpaceID = nameSpaceId;
            _isOldItem = isOldItem;
        }

        /// <summary>
        /// Standard constructor.
        /// </summary>
        protected LinkedEngageLock(int id, short nameSpaceId, object parent)
            : base(id, parent)
        {
            NameSpaceID = nameSpaceId;
        }

        /// <summary>
        /// Standard constructor.
        /// </summary>
        /// <param name="linkNode">The link node</param>
        /// <param name="nameSpaceId">The NameSpace Id of the linked engage lock</param>
        protected LinkedEngageLock(LinkNode linkNode, short nameSpaceId)
            : base (linkNode)
        {
            NameSpaceID = nameSpaceId;
        }

        /// <summary>
        /// Deletes the current lock.
        /// If this is an old linked engage lock, we just unlink the lock and convert
        /// back to an "engage lock" - the ACR will be deleted later in a batch update.
        /// </summary>
        public override void Delete()
        {
            // Old devices are only unlinked and turned back into plain engage locks. Their ACR is
            // removed later in a batch rather than here.
            if (_isOldItem)
            {
                // This is an "old" device, so we want to unlink and convert it back to an engage lock
                // - the ACR will be deleted later in a batch update.
                UnlinkAndConvert();
            }
            else
            {
                // This is a "new" device, so we do all normal operations
                short gatewayId = GetLinkedGatewayId();
                // The gateway is told to unlink the device before the local associations and
                // record are removed.
                Gateway.SendUnlinkDeviceCommand(GetGatewayIpAdress(gatewayId), DeviceId);
                DeleteAssociations();
                base.Delete();
            }
        }

        /// <summary>
        /// Reading this property can have side effects: it may show a message box and call
        /// UnlinkAndConvert.
        /// </summary>
        public override int MenuMask
        {
            // Returns the normal menu mask as long as we're not in the middle
            // of linking or unlinking a device.

            get
            {
                // A gateway ID of -1 means the lock is not linked, so it gets no menu.
                short gatewayId = GetLinkedGatewayId();
                if (gatewayId != -1)
                {
                    string gatewayIpAddress = GetGatewayIpAdress(gatewayId);
                    bool isProcessing = !Gateway.IsLinkCommandBatchFinished(gatewayIpAddress);
                    if (!isProcessing) // no linking process is in progress
                    {
                        // Check the batch for any unsuccessfully linked devices
                        List<string> unsuccessfulList = Gateway.GetUnsuccessfulLinkRequestDeviceIdList(gatewayIpAddress);
                        // A device whose link attempt failed is converted back, the user is
                        // warned, and no menu is offered.
                        if (unsuccessfulList.Contains(DeviceId))
                        {
                            UnlinkAndConvert();
                            MessageBox.Show(Resources.Failed_to_link_this_device, Resources.Linking_Device_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            
                            return 0;
                        }

                        // The normal menu for a linked lock is returned only when no link batch is
                        // running and this device did not fail.
                        return 0x0206;
                    }
                    
                    // While a link batch is still running, each read of the menu warns the user
                    // and returns no menu.
                    MessageBox.Show(Resources.Previous_process_of_linking_locks_is_still_in_progress_ + "\n\n" + Resources.Please_wait_for_the_previous_linking_process_to_finish_, Resources.Linking_In_Progress, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return 0;
                }
                return 0;
            }
        }
   }

    public class LinkedEngageLockNde : LinkedEngageLock
    {
        /// <summary>
        /// Each subclass fixes the namespace for its lock hardware; this one uses 182.
        /// </summary>
        public LinkedEngageLockNde(int id) : base(id, 182) { }
        public LinkedEngageLockNde(int id, bool isOldItem) : base(id, 182, isOldItem) { }
        public LinkedEngageLockNde(int id, object parent) : base(id, 182, parent) { }
        public LinkedEngageLockNde(LinkNode linkNode) : base(linkNode, 182) { }
    }

    public class LinkedEngageLockSc : LinkedEngageLock
    {
        public LinkedEngageLockSc(int id) : base(id, 184) { }
        /// <summary>
        /// Passing isOldItem marks the lock as old, so Delete unlinks and converts it instead of
        /// deleting it.
        /// </summary>
        public LinkedEngageLockSc(int id, bool isOldItem) : base(id, 184, isOldItem) { }
        public LinkedEngageLockSc(int id, object parent) : base(id, 184, parent) { }
        public LinkedEngageLockSc(LinkNode linkNode) : base(linkNode, 184) { }
    }

    public class LinkedEngageLockLe : LinkedEngageLock
    {
        public LinkedEngageLockLe(int id) : base(id, 186) { }
        public LinkedEngageLockLe(int id, bool isOldItem) : base(id, 186, isOldItem) { }
        public LinkedEngageLockLe(int id, object parent) : base(id, 186, parent) { }
        public LinkedEngageLockLe(LinkNode linkNode) : base(linkNode, 186) { }
    }

    public class LinkedEngageLockRmru : LinkedEngageLock
    {
        /// <summary>
        /// Uses namespace 210; otherwise the same as the other lock subclasses.
        /// </summary>
        public LinkedEngageLockRmru(int id) : base(id, 210) { }
        public LinkedEngageLockRmru(int id, bool isOldItem) : base(id, 210, isOldItem) { }
        public LinkedEngageLockRmru(int id, object parent) : base(id, 210, parent) { }
        public LinkedEngageLockRmru(LinkNode linkNode) : base(linkNode, 210) { }
    }

    public class LinkedEngageLockCte : LinkedEngageLock
    {
        public LinkedEngageLockCte(int id) : base(id, 212) { }
        public LinkedEngageLockCte(int id, bool isOldItem) : base(id, 212, isOldItem) { }
        public LinkedEngageLockCte(int id, object parent) : base(id, 212, parent) { }
        public LinkedEngageLockCte(LinkNode linkNode) : base(linkNode, 212) { }
    }
}

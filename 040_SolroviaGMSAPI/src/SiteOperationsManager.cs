/*
 * Exposes key-holder, staff and site operations as static methods that hand their arguments
 * straight to another component and return its result unchanged. All but one call the object
 * returned by GMS_Gate.GetInstance(), fetched anew on each call; GetStaffInfo reads through
 * StaffSearch instead. The class keeps no fields, so it imposes no call order, and any shared
 * state lives in those components. SiteRef arguments are split into their SiteID and AreaID before
 * forwarding.
 */
using System;
using Solrovia.GMS_API.Data;
using Solrovia.GMS_API.Data.OperationResults;
using Solrovia.GMS_API.Database.Alarm;
using Solrovia.GMS_API.Live.Status;
using Solrovia.GMS_API.Live.Hardware;
using Solrovia.GMS_API.Log;
using Solrovia.GMS_API.Database.Schedules;
using Solrovia.GMS_API.Database.Inputs;
using Solrovia.GMS_API.Database.Area;
using Solrovia.GMS_API.Database.Areas;
using Solrovia.GMS_API.Database.Firmware;
using Solrovia.GMS_API.SiteComm;
using Solrovia.GMS_API.Database.Holidays;
using Solrovia.GMS_API.Database.Outputs;
using Solrovia.GMS_API.Database.Common;
using Solrovia.GMS_API.SiteComm.RawCommands;
using Solrovia.GMS_API.Database.Staff;
using Solrovia.GMS_API.Database.KeyHolder;
using Solrovia.GMS_API.Database.Readers;
using Solrovia.GMS_API.Database.DoorGroup;
using Solrovia.GMS_API.Database.Cctv;
using Solrovia.GMS_API.Web2GMS;

namespace Solrovia.GMS_API
{
    /// <summary>
    /// Has no instance members, so callers use it only through its static methods.
    /// </summary>
    public class SiteOperationsManager
    {
        public static KeyHolderInfo GetKeyHolderInfo(KeyHolderUniqueID keyholderId)
        {
            return Web2GMS.GMS_Gate.GetInstance().GetKeyHolderInfo(keyholderId);
        }
        public static eKeyHolderOperationResult ModifyKeyHolderInfo(KeyHolderInfo newInfo, SourceOfAction soa)
        {
            return Web2GMS.GMS_Gate.GetInstance().ModifyKeyHolder(newInfo, soa);
        }
        public static eKeyHolderOperationResult DeleteKeyHolder(KeyHolderUniqueID keyholderId, SourceOfAction soa)
        {
            return Web2GMS.GMS_Gate.GetInstance().DeleteKeyHolder(keyholderId, soa);
        }

        /// <summary>
        /// Unlike its neighbours, this lookup goes to StaffSearch rather than the gate.
        /// </summary>
        public static StaffInfo GetStaffInfo(UInt16 staffID, SourceOfAction soa)
        {
            return StaffSearch.GetStaffInfo(staffID);
        }

        public static eStaffOperationResult ModifyStaffMember(StaffInfo newInfo, SourceOfAction soa)
        {
            return Web2GMS.GMS_Gate.GetInstance().ModifyStaffMember(newInfo, soa);
        }

        /// <summary>
        /// Returns whatever UInt16 the gate produces for the new entry, unchanged.
        /// </summary>
        public static UInt16 AddStaffMember(StaffInfo Info, SourceOfAction soa)
        { 
            return Web2GMS.GMS_Gate.GetInstance().AddStaffMember(Info, soa);
        }

        public static StaffUsedIn StaffMemberUsed(UInt16 StaffID)
        {
            return Web2GMS.GMS_Gate.GetInstance().StaffMemberUsed(StaffID);
        }

        /// <summary>
        /// bDeleteWhereUsed is passed on as given; this method adds no check of its own, such as a
        /// prior StaffMemberUsed call.
        /// </summary>
        public static eStaffOperationResult DeleteStaffMember(UInt16 staffID, bool bDeleteWhereUsed, SourceOfAction soa)
        {
            return Web2GMS.GMS_Gate.GetInstance().DeleteStaffMember(staffID, bDeleteWhereUsed, soa);
        }

        /// <summary>
        /// Only the SiteID and AreaID parts of the SiteRef reach the gate.
        /// </summary>
        public static string GetSiteMode(SiteRef siteId)
        {
            return GMS_Gate.GetInstance().GetSiteMode(siteId.SiteID, siteId.AreaID);
        }

        /// <summary>
        /// The shortcut is named by string and sent unchanged with the site's two IDs; the gate's
        /// bool is returned as is.
        /// </summary>
        public static bool ExecSitemapCmdShortcut(SiteRef site, string shortcutName, SourceOfAction soa)
        {
            return GMS_Gate.GetInstance().ExecuteSiteMapShortcutCmd(site.SiteID, site.AreaID, shortcutName, soa);
        }

        public static bool ExecSystemTask(string sysTaskName, SourceOfAction soa)
        {
            return GMS_Gate.GetInstance().ExecuteSystemTask(sysTaskName, soa);
        }

        /// <summary>
        /// The event ID is forwarded unchanged along with the source of action.
        /// </summary>
        public static bool NoActionEvent(uint eventId, SourceOfAction soa)
        {
            return GMS_Gate.GetInstance().NoActionEvent(eventId, soa);
        }
        
    }
}

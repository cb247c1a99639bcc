/*
 * Re-sends time zone control commands to one or more SCPs, based on the time zone rows stored for
 * them in the system database. Each public Execute overload wraps a private RefreshTimeZones in a
 * try/catch that traces any exception and returns false. The single-SCP path issues one command
 * per distinct Mercury time zone index. The list path gathers distinct TimeZone_ID values across
 * all the given SCPs and sends them in one batch call. HandleCommandResult completes asynchronous
 * results and routes their errors to the application exception handler.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.BusinessObject;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Premisys.BusinessObject.Ext;

namespace TelmeVan.AccessUI.CustomCommand.TimeZone
{
    /// <summary>
    /// This custom command refresh all the Time Zone for given scp
    /// </summary>
    public class CommandTimeZoneRefresh : CustomCommandBase
    {
        /// <summary>
        /// Execute the Time Zone Refresh for the given SCP
        /// </summary>
        /// <param name="scpId">SCP ID</param>
        /// <returns>return True if success otherwise false</returns>
        [Localizable(false)]
        public bool Execute(short scpId)
        {
            bool ret = false;
            try
            {
                ret = RefreshTimeZones(scpId);
            }
            catch (Exception ex)
            {
                TelmeVan.Extensions.ExceptionExtensions.WriteToTrace(ex);
            }
            return ret;
        }

        private bool RefreshTimeZones(short scpId)
        {
            using (var primDataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Distinct collapses duplicates: rows with indices 5, 5 and 7 send two commands,
                // one for 5 and one for 7. A row with a null index makes Value throw, which
                // Execute turns into false.
                var associatedTimezones = primDataContext.SCPTimeZones.Where(st => st.SCP_ID.HasValue && st.SCP_ID == scpId).Select(st1 => st1.Mercury_TimeZone_Index.Value).Distinct().ToList();
                associatedTimezones.ForEach(tz =>
                    Asi.TimeZoneControlCommand(scpId, tz, (short)StatusRequest.OnOffNormal, ResultHandler)
                );
            }

            // Returns true whenever no exception occurs, including when the SCP has no time zone
            // rows and nothing was sent.
            return true;
        }

        /// <summary>
        /// Execute the Time Zone Refresh for the list of SCP
        /// </summary>
        /// <param name="scpIds">SCP ID(s)</param>
        /// <returns>return True if success otherwise false</returns>
        [Localizable(false)]
        public bool Execute(List<short> scpIds)
        {
            bool ret = false;
            try
            {
                ret = RefreshTimeZones(scpIds);
            }
            catch (Exception ex)
            {
                TelmeVan.Extensions.ExceptionExtensions.WriteToTrace(ex);
            }
            return ret;
        }

        private bool RefreshTimeZones(List<short> scpIds)
        {
            List<short> idsOfTimeZonesToRefresh;

            using (var primDataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // This query selects TimeZone_ID rather than the Mercury index used by the
                // single-SCP path, and the context is disposed before any command is sent.
                idsOfTimeZonesToRefresh = primDataContext.SCPTimeZones.Where(st => st.SCP_ID.HasValue && scpIds.Contains(st.SCP_ID.Value)).Select(st1 => st1.TimeZone_ID.Value).Distinct().ToList();
            }

            // The result is whatever the batch call returns; an empty id list is still passed on.
            return Asi.TimeZoneControlCommand(idsOfTimeZonesToRefresh, (short)StatusRequest.OnOffNormal, ResultHandler);
        }

        protected override void HandleCommandResult(IAsyncResult cmdResult)
        {
            try
            {
                // The async state must be a MercuryCmdManagerAsyncState. A failed cast or an
                // exception from EndInvoke goes to the application exception handler instead of
                // escaping the callback.
                MercuryCmdManagerAsyncState resultData = (MercuryCmdManagerAsyncState)cmdResult.AsyncState;
                resultData.EndInvoke(cmdResult);
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
            }
        }
    }
}

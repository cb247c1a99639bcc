/*
 * Sends a refresh command for every time zone linked to a given set of controllers. Execute wraps
 * RefreshTimeZones, which reads the distinct time zone IDs for those controller IDs from the
 * system database and hands them to Asi.TimeZoneControlCommand with ResultHandler as the callback.
 * The asynchronous reply then arrives in HandleCommandResult, which ends the call.
 */
namespace TelmeVan.AccessUI.CustomCommand.AlarmAcknowledge
{
    using System;
    using AppContext = TelmeVan.AppContext;
    using System.Collections.Generic;
    using System.Linq;
    using TelmeVan.Access.Common;
    using TelmeVan.Premisys;

    public class CommandTimeZoneRefresh : CustomCommandBase
    {        
        public bool Execute(List<short> scpIds)
        {
            bool executeResult = false;
            // Any exception from the query or the command send is traced and turns into a false
            // result instead of propagating to the caller.
            try
            {
                executeResult = RefreshTimeZones(scpIds);
            }
            catch (Exception ex)
            {
                System.Diagnostics.Trace.WriteLine("Source:" + ex.Source + ", Description:" + ex.Message);
            }

            return executeResult;
        }

        bool RefreshTimeZones(List<short> scpIds)
        {
            List<short> timeZones = null; 
            // The context is disposed before the command is sent, so ToList runs the query inside
            // the using block.
            using (var dcDatabase = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Rows with no controller ID are skipped, and Distinct sends a shared zone once;
                // for example, controllers 1 and 2 both using zone 7 yield the single entry 7.
                timeZones = (from st in dcDatabase.SCPTimeZones
                             where st.SCP_ID.HasValue && scpIds.Contains(st.SCP_ID.Value)
                             select st.TimeZone_ID.Value).Distinct().ToList();
            }

            var result = Asi.TimeZoneControlCommand(timeZones, (short)TimeZoneControlCommands.Refresh, ResultHandler);

            return result;
        }

        protected override void HandleCommandResult(IAsyncResult cmdResult)
        {
            try
            {
                var bind = (MercuryCmdManagerAsyncState)cmdResult.AsyncState;
                // Any exception raised while completing the call is passed to the application's
                // exception handler instead of escaping the callback.
                MercuryCmdManager bindResults = bind.EndInvoke(cmdResult);                
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
            }
        }
    }
}

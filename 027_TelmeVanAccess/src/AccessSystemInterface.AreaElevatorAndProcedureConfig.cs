/*
 * Turns database configuration rows into Mercury controller configuration commands and queues them
 * on the MercuryCmdManager each caller passes in. The area and elevator methods run a stored
 * procedure per panel and build one command struct per row. Each command carries the computer name
 * read from its row. Procedure configuration goes through a data context instead: per procedure, a
 * reset action comes first, then one action per configured action and target point, each
 * serialized by a shared switch helper. Queue methods trace errors and rethrow only when the
 * global exception handler asks; otherwise they return false. Two public helpers, a card-data
 * packer and a per-panel item counter, stand apart from the queueing flow.
 */
using TelmeVan.Access.Common;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;


namespace TelmeVan.Access
{
	public partial class AccessSystemInterface : MarshalByRefObject, IAsi
	{

        /// <summary>
        /// Packs card data into a buffer that is always 128 bytes long. Non-empty encodedData is
        /// Base64-decoded and used as is; invalid Base64 throws FormatException, since nothing here
        /// catches it. Otherwise the card number is written in the smallest of 2, 4 or 8 bytes that
        /// holds it. Negative numbers fall to the 16-bit branch and keep only their low 16 bits.
        /// </summary>
        public static byte[] EncodedCardDataBytes(string encodedData, Int64 mercCmdCardNumber)
        {
                byte[] nCardData;

                if (!string.IsNullOrEmpty(encodedData))
                {
                    nCardData = Convert.FromBase64String(encodedData);
                }
                else
                {
                    // Values above the 32-bit unsigned maximum need all 8 bytes.
                    if (mercCmdCardNumber > 4294967295L)
                    {
                        nCardData = BitConverter.GetBytes((UInt64)mercCmdCardNumber);
                    }
                    else
                    {
                        // Example: 70000 is above 65535, so it takes 4 bytes, 0x00011170.
                        if (mercCmdCardNumber > 65535L)
                        {
                            nCardData = BitConverter.GetBytes((UInt32)mercCmdCardNumber);
                        }
                        else
                        {
                            nCardData = BitConverter.GetBytes((UInt16)mercCmdCardNumber);

                        }
                    }

                    // Only the numeric path is reversed, putting the most significant byte first
                    // on a little-endian machine. For 70000 the buffer becomes 00 01 11 70.
                    Array.Reverse(nCardData);
                }

                // Resizing pads with zero bytes at the end. Decoded data longer than 128 bytes is
                // cut to its first 128.
                Array.Resize<Byte>(ref nCardData, 128);

                return nCardData;
        }
                   


        /// <summary>
        /// Sums the download item counts of the given panels, fetched one panel at a time through a
        /// stored procedure with an output parameter. An empty list gives 0.
        /// </summary>
        public int GetPanelsItemsCount(List<short> panels, bool isCardsDownload)
        {
            int nTotal = 0;

            // Any failure, including a null list, is only traced. The method then returns whatever
            // total was reached before the error.
            try
            {
                using (var nContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    foreach (short nPanel in panels)
                    {
                        // The procedure reports through the ref argument; a null result counts as
                        // zero.
                        int? nTemp = 0;
                        nContext.ID_DownloadPointCount(nPanel, isCardsDownload, ref nTemp);
                        nTotal += (nTemp.HasValue ? nTemp.Value : 0);
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
            }

            return nTotal;
        }


		/// <summary>
		/// Queues one AccessAreaConfig command per access-area row that ID_Command_121 returns for
		/// the panel. Returns true only when at least one row was read; an empty result returns
		/// false.
		/// </summary>
		private bool AccessAreaConfig(int Panel, MercuryCmdManager cmdMgr)
        {
      
            bool returnVal = false;

            try
            {
                 //we need to tell controller what areas are configured.

                using (var opCon = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // SqlConfigCmd builds the command; it gets its connection here, and the
                    // connection must be open before ExecuteReader.
                    var opCmd = SqlConfigCmd("ID_Command_121", Panel);

                    opCmd.Connection = opCon;

                    opCon.Open();

                    using (var opRdr = opCmd.ExecuteReader())
                    {
                        if (opRdr.HasRows)
                        {
                            while (opRdr.Read())
                            {
                                // Every column is copied straight into the struct; LastModified is
                                // always sent as 0.
                                var ma_Area =
                                new MERC_CMD_ACCESS_AREA_CONFIG 
                                {
                                    LastModified = 0,
                                    ScpNumber = opRdr["SCP_ID"].GetShort(),
                                    AreaNumber = opRdr["Mercury_AccessArea_Index"].GetShort(),
                                    MultiOccupancy = opRdr["Multi_Occupancy"].GetShort(),
                                    AccessControl = opRdr["AccessAreaMode_ID"].GetShort(),
                                    OccControl = opRdr["Occupancy_Control_Enable"].GetShort(),
                                    OccSet = opRdr["Occupancy_Set"].GetInt(),
                                    OccMax = opRdr["Occupancy_Max"].GetInt(),
                                    OccUp = opRdr["Occupancy_Up"].GetInt(),
                                    OccDown = opRdr["Occupancy_Down"].GetInt(),
                                    Flags = opRdr["Flags"].GetShort()
                                };

                                var computerName = opRdr["ComputerName"].GetString(); //-- Controller ComputerName

                                // The configuration command id goes through ushort before becoming
                                // MercuryCfgCmnd.
                                var command = new MercuryCmd(Panel, (MercuryCfgCmnd)(ushort)MercuryConfigCommand.AccessAreaConfig, ma_Area, computerName);

                                cmdMgr.Add(command);
                  

                            }

                            // Set only after all rows are queued; an exception part-way leaves
                            // earlier commands in cmdMgr but returns false.
                            returnVal = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Exceptions are traced first; the handler decides whether the error reaches the
                // caller or becomes a false return.
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }

            return returnVal;
        }

        /// <summary>
        /// Queues one ElevatorAccessLevelSpec command per row from ID_Command_501 for the panel,
        /// returning true only when rows existed.
        /// </summary>
        private bool ElevatorAccessLevelSpecConfig(int Panel, MercuryCmdManager cmdMgr)
        {
  
            bool returnVal = false;

            try
            {
                using (var opCon = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    var opCmd = SqlConfigCmd("ID_Command_501", Panel);

                    opCmd.Connection = opCon;

                    opCon.Open();

                    using (var opRdr = opCmd.ExecuteReader())
                    {
                        if (opRdr.HasRows)
                        {
                                while (opRdr.Read())
                                {
                                    // A negative MaxElevatorAccessLevels is clamped to 0, so -1 is
                                    // sent as 0 while 12 stays 12. The column is read twice for
                                    // the check.
                                    var mac_ARV =
                                        new MERC_CMD_ELEV_ACCESS_LEVEL_SPEC {
                                         ScpNumber = opRdr["SCP_ID"].GetShort(),
                                         MaxElevAccessLevels = (opRdr["MaxElevatorAccessLevels"].GetShort() < 0 ? (short)0: opRdr["MaxElevatorAccessLevels"].GetShort()),
                                         MaxRelaysPerAcr = opRdr["MaxRelaysPerAcr"].GetShort()
                                      };

                                    var computerName = opRdr["ComputerName"].GetString(); //-- Controller ComputerName

                                    var command = new MercuryCmd(Panel, (MercuryCfgCmnd)(ushort)MercuryConfigCommand.ElevatorAccessLevelSpec, mac_ARV, computerName);

                                    cmdMgr.Add(command);
             

                                 }

                                // Reached only after every row has been queued without an
                                // exception.
                                returnVal = true;
                          }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }

            return returnVal;
        }


        /// <summary>
        /// Queues one ElevatorAccessLevelConfig command per elevator access level row from
        /// ID_Command_502. ealId selects which level is requested.
        /// </summary>
        private bool ElevatorAccessLevelConfigConfig(int Panel, Int16 ealId, MercuryCmdManager cmdMgr)
        {

            bool returnVal = false;

            try
            {
                 //we need to tell controller what floor levels are configured.


                using (var opCon = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    var opCmd = SqlConfigCmd("ID_Command_502", Panel);

                    opCmd.Connection = opCon;

                    opCon.Open();

                    // A zero or positive ealId is sent as @EAL_ID. Any negative value sends NULL
                    // instead. The parameter only has to be added before ExecuteReader runs.
                    if (ealId > -1)
                        opCmd.Parameters.AddWithValue("@EAL_ID", ealId);
                    else
                        opCmd.Parameters.AddWithValue("@EAL_ID", DBNull.Value);

                    using (var opRdr = opCmd.ExecuteReader())
                    {
                        if (opRdr.HasRows)
                        {
                            while (opRdr.Read())
                            {
                                var mac_ELVConfig =
                                    new MERC_CMD_ELEV_ACCESS_LEVEL_CONFIG
                                 {
                                    ScpNumber = opRdr["SCP_ID"].GetShort(),
                                    ElevatorNumber = opRdr["Mercury_ElevAccessLevel_Index"].GetShort()                                 
                                  };

                                // The new 128-byte array is replaced at once by the column value.
                                // A NULL column fails the cast, and the exception goes to the
                                // catch block.
                                byte[] timezoneByteArray = new byte[128];

                                timezoneByteArray = (byte[])opRdr["RelayTimeZoneArray"];

                                // RelayTimeZones always gets 128 entries; ByteArrayToShortArray
                                // fills it from the raw column bytes.
                                mac_ELVConfig.RelayTimeZones = new short[128];

                                ByteArrayToShortArray(timezoneByteArray, mac_ELVConfig.RelayTimeZones);  
                             
                                var computerName = opRdr["ComputerName"].GetString(); //-- Controller ComputerName

                                var command = new MercuryCmd(Panel, (MercuryCfgCmnd)(ushort)MercuryConfigCommand.ElevatorAccessLevelConfig, mac_ELVConfig, computerName);

                                cmdMgr.Add(command);
                            }

                            returnVal = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }

            return returnVal;
        }

        /// <summary>
        /// Rebuilds every non-cross-controller procedure that belongs to this controller, queueing
        /// SetActionConfiguration commands in order: a reset action per procedure, then its
        /// configured actions. Returns false without queueing anything when no service computer is
        /// found for the controller.
        /// </summary>
        private bool ProcedureActionConfig(int controller, MercuryCmdManager commandManager)
        {
            bool returnVal = false;

            try
            {
                string computerName = string.Empty;

                // The service computer name found here is used for every command queued below.
                if (GetPanelServiceComputer(controller, out computerName) == true)
                {
                    using (var nContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                    {                        
                        // Only procedures with an SCP_ID equal to this controller qualify; rows
                        // with no SCP_ID are skipped.
                        var procedures = from procedure in nContext.GlobalProcedures
                                         where procedure.IsCrossController == false && procedure.SCP_ID.HasValue && procedure.SCP_ID.Value == (short)controller
                                         select procedure;

                        foreach (var panelSpecificProcedure in procedures)
                        {
                            // A procedure with no Mercury index is sent as procedure -1.
                            short mercuryProcedureNumber = (Int16)(panelSpecificProcedure.SCP_Procedure_Index.GetValueOrDefault(-1));

                            //'-- When a new procedure is added, it needs to be initialized.
                            MERC_CMD_ACTION nAction = new MERC_CMD_ACTION();
                            nAction.Initalize();
                            nAction.SCP_Number = (short)controller; //-- Service computer connected to this controller. per procedure, not controller
                            nAction.Procedure_Number = mercuryProcedureNumber; //-- Mercury procedure number
                            // Queued before the procedure's other actions, so this action type 0
                            // reaches the manager ahead of them.
                            nAction.Action_Type = 0; //-- When (ucAction.optAction(1)) 0 = Delete all actions, 1 = End of procedure
                            commandManager.Add(new MercuryCmd(controller, (MercuryCfgCmnd)(short)MercuryConfigCommand.SetActionConfiguration, nAction, computerName));

                            foreach (GlobalProcedureActionGroup procActionGroup in panelSpecificProcedure.GlobalProcedureActionGroups)
                            {
                                // The prefix picks a block added to the action type: 0, 1, 2 and 3
                                // give 0, 256, 512 and 1024. Any other prefix value is used as the
                                // offset itself. Example: prefix 2 with action type 5 gives
                                // Action_Type 517.
                                Int16 nOffset = procActionGroup.ActionPrefixValue;
                                if (procActionGroup.ActionPrefixValue == 0)
                                {
                                    nOffset = 0;
                                }
                                else if (procActionGroup.ActionPrefixValue == 1)
                                {
                                    nOffset = 256;
                                }
                                else if (procActionGroup.ActionPrefixValue == 2)
                                {
                                    nOffset = 512;
                                }
                                else if (procActionGroup.ActionPrefixValue == 3)
                                {
                                    nOffset = 1024;
                                }

                                foreach (var actionGroupAction in procActionGroup.GlobalActionGroup.GlobalActionGroupActions)
                                {
                                    // A missing action type becomes -1, which matches none of the
                                    // cases the helper builds. Such actions are skipped.
                                    Int16 globalActionType = (Int16)(actionGroupAction.GlobalAction.SCPActionType_ID.GetValueOrDefault(-1));

                                    ActionTypes actionType = (ActionTypes)globalActionType;
                                                                
                                    // Argument2 of the global action is treated as a global group
                                    // id in this namespace. Any matching group points make the
                                    // action global, so it fans out over their Mercury indexes.
                                    List<short> globalPointsList = (from globalPoints in nContext.GlobalGroupPoints
                                                                    where globalPoints.GlobalGroup_ID == actionGroupAction.GlobalAction.Argument2 && globalPoints.NameSpace_ID == actionGroupAction.GlobalAction.Namespace_ID
                                                                    select globalPoints.GlobalGroupPoint_ID).ToList();
                                    bool isGlobal = false;
                                    List<short> mercuryPointIndex = new List<short>();

                                    // For a global action whose type is not listed below, the
                                    // index list stays empty and no action is queued for it.
                                    if (globalPointsList.Count > 0)
                                    {
                                        isGlobal = true;

                                        switch (actionType)
                                        {
                                            case ActionTypes.MonitorPointMask:
                                                mercuryPointIndex = (from monitorPoints in nContext.MonitorPoints
                                                                     where globalPointsList.Contains(monitorPoints.MonitorPoint_ID)
                                                                     select monitorPoints.Mercury_MonitorPoint_Index.Value).ToList();
                                                break;

                                            case ActionTypes.MonitorPointGroupSet:
                                                mercuryPointIndex = (from mpgs in nContext.MonitorPointGroups
                                                                     where globalPointsList.Contains(mpgs.MPG_ID)
                                                                     select mpgs.Mercury_MPG_Index.Value).ToList();
                                                break;

                                            case ActionTypes.ControlPointControl:
                                                mercuryPointIndex = (from controlPoints in nContext.ControlPoints
                                                                     where globalPointsList.Contains(controlPoints.ControlPoint_ID)
                                                                     select controlPoints.Mercury_ControlPoint_Index.Value).ToList();
                                                break;

                                            case ActionTypes.ForcedOpenMask:
                                            case ActionTypes.HeldOpenMask:
                                                // Forced-open and held-open masks only target
                                                // readers whose Reader_Cfg_ID is below 4.
                                                mercuryPointIndex = (from doors in nContext.AccessControlReaders
                                                                     where globalPointsList.Contains(doors.ACR_ID) && doors.Reader_Cfg_ID < 4
                                                                     select doors.Mercury_ACR_Index.Value).ToList();
                                                break;

                                            case ActionTypes.ACRModeControl:
                                            case ActionTypes.ACRUnlock:
                                            case ActionTypes.ReaderLEDMode:
                                            case ActionTypes.AbortWaitForDoorOpenState:
                                            case ActionTypes.TempAcrMode:
                                                mercuryPointIndex = (from acrs in nContext.AccessControlReaders
                                                                     where globalPointsList.Contains(acrs.ACR_ID)
                                                                     select acrs.Mercury_ACR_Index.Value).ToList();
                                                break;

                                        }
                                    }

                                    // ID_Command_118 supplies the argument rows for this action.
                                    // One or more actions are queued per row, depending on whether
                                    // the action is global.
                                    var actionDetails = nContext.ID_Command_118(actionGroupAction.GlobalAction_ID);
                                    foreach (var actionConfiguration in actionDetails)
                                    {

                                        bool canWriteAction = true;

                                        // A non-global action targets one point, taken from
                                        // Argument2 of the argument row. A missing Argument2
                                        // becomes -1.
                                        if (isGlobal == false)
                                        {
                                            MERC_CMD_ACTION newAction = new MERC_CMD_ACTION();
                                            newAction.Initalize();
                                            newAction.SCP_Number = (short)controller; //-- Service computer connected to this controller. per procedure, not controller
                                            newAction.Procedure_Number = mercuryProcedureNumber; //-- Mercury procedure number
                                            // Convert.ToInt16 throws OverflowException when the
                                            // sum passes 32767. That exception ends the whole
                                            // method through the catch block.
                                            newAction.Action_Type = Convert.ToInt16(globalActionType + nOffset);

                                            Int16 mercuryIndex = (Int16)(actionConfiguration.Argument2.GetValueOrDefault(-1));

                                            // The helper fills ActionStructure through the ref
                                            // argument. It returns false for types it cannot
                                            // build, and those actions are not queued.
                                            canWriteAction = AddActionToProcedureConfiguration(actionType, actionConfiguration, mercuryIndex, ref newAction);

                                            if (canWriteAction)
                                                commandManager.Add(new MercuryCmd(controller, (MercuryCfgCmnd)(short)MercuryConfigCommand.SetActionConfiguration, newAction, computerName));

                                        }

                                        else
                                        {
                                            // One action per mapped Mercury index, each with the
                                            // same type and arguments but its own target index.
                                            foreach (Int16 mercuryIndex in mercuryPointIndex)
                                            {
                                                MERC_CMD_ACTION newAction = new MERC_CMD_ACTION();
                                                newAction.Initalize();
                                                newAction.SCP_Number = (short)controller; //-- Service computer connected to this controller. per procedure, not controller
                                                newAction.Procedure_Number = mercuryProcedureNumber; //-- Mercury procedure number
                                                newAction.Action_Type = Convert.ToInt16(globalActionType + nOffset);

                                                canWriteAction = AddActionToProcedureConfiguration(actionType, actionConfiguration, mercuryIndex, ref newAction);

                                                if (canWriteAction)
                                                    commandManager.Add(new MercuryCmd(controller, (MercuryCfgCmnd)(short)MercuryConfigCommand.SetActionConfiguration, newAction, computerName));

                                            }
                                        }
                                    }
                                }
                            }
                        }

                        // True once all procedures are processed, even when none matched or none
                        // produced actions.
                        returnVal = true;
                    }
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }


            return returnVal;
        }

        /// <summary>
        /// Serializes the type-specific payload of one action into mercuryAction.ActionStructure.
        /// The ref lets the assignment reach the caller's variable. Every missing argument becomes
        /// -1 before the cast to Int16. Types with no case return false so the caller skips them.
        /// </summary>
        private static bool AddActionToProcedureConfiguration(ActionTypes actionType, ID_Command_118Result actionConfiguration, Int16 mercuryIndex, ref MERC_CMD_ACTION mercuryAction)
        {
            bool returnVal = true;

            switch (actionType)
            {
                case ActionTypes.MonitorPointMask:

                    // Argument3 is the mask set or clear value, and mercuryIndex is the target
                    // monitor point.
                    MERC_CMD_MP_MASK_CONTROL mpMaskControl = new MERC_CMD_MP_MASK_CONTROL();
                    mpMaskControl.SCP_Number = actionConfiguration.SCP_ID.GetValueOrDefault(-1);
                    mpMaskControl.MonitorPointNumber = mercuryIndex;
                    mpMaskControl.MaskSetClear = (Int16)actionConfiguration.Argument3.GetValueOrDefault(-1);
                    mercuryAction.ActionStructure = mpMaskControl.ToByteArray();
                    break;

                case ActionTypes.ControlPointControl:

                    // Arguments 3 to 6 map in order to command, on time, off time and repeat
                    // count.
                    MERC_CMD_CP_CONTROL controlPointControl = new MERC_CMD_CP_CONTROL();
                    controlPointControl.SCP_Number = actionConfiguration.SCP_ID.GetValueOrDefault(-1);
                    controlPointControl.ControlPointNumber = mercuryIndex;
                    controlPointControl.Command = (Int16)actionConfiguration.Argument3.GetValueOrDefault(-1);
                    controlPointControl.OnTime = (Int16)actionConfiguration.Argument4.GetValueOrDefault(-1);
                    controlPointControl.OffTime = (Int16)actionConfiguration.Argument5.GetValueOrDefault(-1);
                    controlPointControl.RepeatCount = (Int16)actionConfiguration.Argument6.GetValueOrDefault(-1);
                    mercuryAction.ActionStructure = controlPointControl.ToByteArray();
                    break;

                case ActionTypes.ACRModeControl:

                    MERC_CMD_ACR_MODE acrMode = new MERC_CMD_ACR_MODE();
                    acrMode.SCP_Number = actionConfiguration.SCP_ID.GetValueOrDefault(-1);
                    acrMode.ACRNumber = mercuryIndex;
                    acrMode.ACRMode = (Int16)actionConfiguration.Argument3.GetValueOrDefault(-1);
                    mercuryAction.ActionStructure = acrMode.ToByteArray();
                    break;

                // Like ACR mode, plus Argument4 as the time the temporary mode lasts.
                case ActionTypes.TempAcrMode:

                    MERC_CMD_TEMP_ACR_MODE acrTempMode = new MERC_CMD_TEMP_ACR_MODE();
                    acrTempMode.SCP_Number = actionConfiguration.SCP_ID.GetValueOrDefault(-1);
                    acrTempMode.ACRNumber = mercuryIndex;
                    acrTempMode.ACRMode = (Int16)actionConfiguration.Argument3.GetValueOrDefault(-1);
                    acrTempMode.time = (Int16)actionConfiguration.Argument4.GetValueOrDefault(-1);
                    mercuryAction.ActionStructure = acrTempMode.ToByteArray();
                    break;

                case ActionTypes.ForcedOpenMask:

                    MERC_CMD_FORCEDOPEN_MASK forcedOpenMask = new MERC_CMD_FORCEDOPEN_MASK();
                    forcedOpenMask.SCP_Number = actionConfiguration.SCP_ID.GetValueOrDefault(-1);
                    forcedOpenMask.ACRNumber = mercuryIndex;
                    forcedOpenMask.MaskSetClear = (Int16)actionConfiguration.Argument3.GetValueOrDefault(-1);
                    mercuryAction.ActionStructure = forcedOpenMask.ToByteArray();
                    break;

                case ActionTypes.HeldOpenMask:

                    MERC_CMD_HELDOPEN_MASK heldOpenMask = new MERC_CMD_HELDOPEN_MASK();
                    heldOpenMask.SCP_Number = actionConfiguration.SCP_ID.GetValueOrDefault(-1);
                    heldOpenMask.ACRNumber = mercuryIndex;
                    heldOpenMask.HeldOpenSetClear = (Int16)actionConfiguration.Argument3.GetValueOrDefault(-1);
                    mercuryAction.ActionStructure = heldOpenMask.ToByteArray();
                    break;

                // Both types share the unlock payload.
                case ActionTypes.ACRUnlock:
                case ActionTypes.AbortWaitForDoorOpenState:

                    MERC_CMD_UNLOCK acrUnlock = new MERC_CMD_UNLOCK();
                    acrUnlock.SCP_Number = actionConfiguration.SCP_ID.GetValueOrDefault(-1);
                    acrUnlock.ACRNumber = mercuryIndex;

                    // Timing fields are filled only when Argument7 is present and converts to
                    // false. When it is absent or true, they keep the struct's defaults.
                    bool startOnNextPress = true;
                    if (actionConfiguration.Argument7.HasValue)
                    {
                        startOnNextPress = Convert.ToBoolean(actionConfiguration.Argument7);
                    }

                    if (!startOnNextPress)
                    {
                        acrUnlock.FloorNumber = (Int16)actionConfiguration.Argument3.GetValueOrDefault(-1);
                        acrUnlock.StrikeTime = (Int16)actionConfiguration.Argument4.GetValueOrDefault(-1);
                        acrUnlock.HeldOpenTime = (Int16)actionConfiguration.Argument5.GetValueOrDefault(-1);
                        acrUnlock.PreHeldOpenTime = (Int16)actionConfiguration.Argument6.GetValueOrDefault(-1);
                    }

                    mercuryAction.ActionStructure = acrUnlock.ToByteArray();
                    break;

                // Here mercuryIndex is the target procedure number. Argument3 is the command.
                case ActionTypes.Procedure:

                    MERC_CMD_PROCEDURE_CONTROL procedureControl = new MERC_CMD_PROCEDURE_CONTROL();
                    procedureControl.SCP_Number = actionConfiguration.SCP_ID.GetValueOrDefault(-1);
                    procedureControl.ProcedureNumber = mercuryIndex;
                    procedureControl.Command = (Int16)actionConfiguration.Argument3.GetValueOrDefault(-1);
                    mercuryAction.ActionStructure = procedureControl.ToByteArray();
                    break;

                case ActionTypes.TimeZoneCmd:

                    MERC_CMD_TIMEZONE_CONTROL timezoneControl = new MERC_CMD_TIMEZONE_CONTROL();
                    timezoneControl.SCP_Number = actionConfiguration.SCP_ID.GetValueOrDefault(-1);
                    timezoneControl.TimeZoneNumber = mercuryIndex;
                    timezoneControl.Command = (Int16)actionConfiguration.Argument3.GetValueOrDefault(-1);
                    mercuryAction.ActionStructure = timezoneControl.ToByteArray();
                    break;

                case ActionTypes.ReaderLEDMode:

                    MERC_CMD_READER_LEDMODE_CONTROL ledModeControl = new MERC_CMD_READER_LEDMODE_CONTROL();
                    ledModeControl.SCP_Number = actionConfiguration.SCP_ID.GetValueOrDefault(-1);
                    ledModeControl.ACRNumber = mercuryIndex;
                    ledModeControl.LEDMode = (Int16)actionConfiguration.Argument3.GetValueOrDefault(-1);
                    mercuryAction.ActionStructure = ledModeControl.ToByteArray();
                    break;

                // The card number comes straight from Argument2, keeping its full width instead of
                // the Int16 mercuryIndex. Argument3 gives the antipassback area.
                case ActionTypes.AntipassBackFreeAll:

                    MERC_CMD_ACTION_ANTIPASSBACK_FREEPASS antipassbackControl = new MERC_CMD_ACTION_ANTIPASSBACK_FREEPASS();
                    antipassbackControl.SCP_Number = actionConfiguration.SCP_ID.GetValueOrDefault(-1);
                    antipassbackControl.CardNumber = actionConfiguration.Argument2.GetValueOrDefault(-1);
                    antipassbackControl.AntipassbackArea = (Int16)actionConfiguration.Argument3.GetValueOrDefault(-1);
                    mercuryAction.ActionStructure = antipassbackControl.ToByteArray();
                    break;

                // Argument4 carries the extra value that the Argument3 command depends on.
                case ActionTypes.MonitorPointGroupSet:

                    MERC_CMD_MONITORPOINT_GROUP_SET monitoPointGroupSet = new MERC_CMD_MONITORPOINT_GROUP_SET();
                    monitoPointGroupSet.SCP_Number = actionConfiguration.SCP_ID.GetValueOrDefault(-1);
                    monitoPointGroupSet.MonitorPointGroup = mercuryIndex;
                    monitoPointGroupSet.Command = (Int16)actionConfiguration.Argument3.GetValueOrDefault(-1);
                    monitoPointGroupSet.CmdDependantArg = (Int16)actionConfiguration.Argument4.GetValueOrDefault(-1);
                    mercuryAction.ActionStructure = monitoPointGroupSet.ToByteArray();
                    break;

                // Argument4 is the occupancy count, assigned without the Int16 cast the other
                // arguments get.
                case ActionTypes.AccessAreaControl:

                    MERC_CMD_AREASET accessAreaSet = new MERC_CMD_AREASET();
                    accessAreaSet.SCP_Number = actionConfiguration.SCP_ID.GetValueOrDefault(-1);
                    accessAreaSet.AreaNumber = mercuryIndex;
                    accessAreaSet.Command = (Int16)actionConfiguration.Argument3.GetValueOrDefault(-1);
                    accessAreaSet.OccupancyCount = actionConfiguration.Argument4.GetValueOrDefault(-1);
                    mercuryAction.ActionStructure = accessAreaSet.ToByteArray();
                    break;

                // A delay needs no target; Argument2 is the timeout.
                case ActionTypes.Delay:

                    MERC_CMD_ACTION_DELAY delay = new MERC_CMD_ACTION_DELAY();
                    delay.Timeout = (Int16)actionConfiguration.Argument2.GetValueOrDefault(-1);
                    mercuryAction.ActionStructure = delay.ToByteArray();
                    break;

                // Accepted without a payload, so ActionStructure keeps whatever Initalize set.
                case ActionTypes.DeleteAllActions:
                    break;

                // Unbuilt or unknown types, including -1 from a missing type id, report false.
                default:
                    returnVal = false;
                    break;
            }


            return returnVal;
        }

    }
}

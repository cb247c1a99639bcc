using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Text;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Properties;
using TelmeVan.Extensions;
using TelmeVan.Access.Common.Exceptions;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Common.Entities;

namespace TelmeVan.Access.Common {
    /// <summary>
    /// Struct that defines the required parameters to send any
    /// of the Mercury Panel commands.  This structure allows for a 
    /// consistent model in sending commands to the panel.
    /// </summary>
    [Serializable]
    public class MercuryCmd {

        #region private members
        /// <summary>
        /// Name falls back to the command type when this is empty, so an empty name never shows in
        /// the log.
        /// </summary>
        private string m_sName;
        private string m_sPanelServiceComputer;
        private int m_nPanelNum;
        private MercuryCfgCmnd m_cmdType;
        private object m_objCmd;
        private SCPReplyCmndStatus m_ReplyCmdStatus;
        private bool m_bExpectingResult;
        [NonSerialized]
        private MercuryCmdManager m_MercuryCmdMgr;
        private APICmdResponse _cmdPostResult;
        /// <summary>Callback for any updates from the Panel regarding the reply
        /// to this command.</summary>
        private IMercuryCmdStatusReciever m_StatusCallback;

        /// <summary>
        /// Used only by the parameterless constructor to mark a command with no real panel.
        /// </summary>
        private const int INVALID_NUMBER = -1;
        private const string DELIMITER = ", ";

        #endregion private members

        #region public Properties
        /// <summary>
        /// Name for referencing this element.
        /// </summary>
        public string Name {
            get {
                // This throws NullReferenceException if Name was set to null, because Equals is
                // called on the field.
                if( m_sName.Equals(string.Empty)) {
                    // For example, an unnamed command of type MercuryCmdReset is shown as
                    // MERCURYCMDRESET.
                    return CommandType.ToString().ToUpper();
                }
                else {
                    return m_sName;
                }
            }
            set {
                m_sName = value;
            }
        }

        public string Description {
            get {
                var sDescription = Resources.Mercury_Command_Name_ + Name + Environment.NewLine 
                    + Resources.Destination_Computer_ + Computer + Resources._Panel__ + PanelNumber.ToString()
                    + Resources.__Command_Type_ + CommandType.ToString()
                    + Resources.__Mercury_API_Reply_Expected_ + APIReplyExpected.ToString();
                if( PostResult != null ) {
                    sDescription += Environment.NewLine + Resources.Post_Result_ + PostResult.Success.ToString();

                    if( PostResult.Success ) {
                        // The command tags are joined with ", "; a null tag collection gives an
                        // empty string.
                        sDescription += Environment.NewLine + Resources.Command_Tags_ + Delimit(PostResult.CommandTags, DELIMITER);
                    }

                    if( !PostResult.Success ) {
                        sDescription += Resources._Reason_For_Failure_ + PostResult.ReasonForFailedPost.ToString();
                    }
                }
                
                sDescription += Environment.NewLine + Resources.Command_Success_ + CommandSuccess.ToString();
                
                // A failure reason is appended only when a reply exists; with no reply yet
                // CommandSuccess is false and no reason is given.
                if( !CommandSuccess && CmdStatus != null ) {
                    sDescription += Resources._Reason_For_Failure_ + CmdStatus.NAK.Reason.ToString();
                }

                return sDescription;
            }
        }

        /// <summary>
        /// PanelServiceComputer for the panel
        /// </summary>
        public string Computer {
            get { return m_sPanelServiceComputer; }
            set { m_sPanelServiceComputer = value; }
        }

        /// <summary>
        /// Panel number of the panel
        /// </summary>
        public int PanelNumber{
            get { return m_nPanelNum; }
            set { m_nPanelNum = value; }
        }

        /// <summary>Checks to see if the command posted. Used in the
        /// case where the command couldn't reach the mercury service</summary>
        public APICmdResponse PostResult {
            get {
                return _cmdPostResult;
            }
            set {
                _cmdPostResult = value;
            }
        }

        /// <summary>
        /// CommandType to be used with the panel.
        /// </summary>
        public MercuryCfgCmnd CommandType {
            get { return m_cmdType; }
            set { m_cmdType = value; }
        }

        /// <summary>
        /// Command structure, varying according to the CommandType.
        /// </summary>
        public object Command {
            get { return m_objCmd; }
            set { m_objCmd = value; }
        }

        /// <summary>
        /// If a command has a reply for the Panel, this will contain the ReplyClasses.SCPReplyCmndStatus
        /// structure for that command, containing the reply information from
        /// the Panel.
        /// </summary>
        public SCPReplyCmndStatus CmdStatus {
            get { return m_ReplyCmdStatus; }
            // Setting the reply status tells the owning manager at once, so the manager's
            // processing runs inside this setter.
            set {
                m_ReplyCmdStatus = value;
                //Notify the MercuryCmdManager that processing has occurred.
                if( m_MercuryCmdMgr != null ) {
                    m_MercuryCmdMgr.CmdProcessing( this );
                } 
            }
        }

        /// <summary>
        /// boolean to indicate command was successful.
        /// </summary>
        public bool CommandSuccess {
            get {
                var bSuccess = false;
                
                // The command counts as successful only when a reply has arrived with status Ok;
                // before any reply it is false.
                if( ( CmdStatus != null ) &&
                    ( CmdStatus.Status == CommandStatus.Ok ) ) {
                        bSuccess = true;
                }

                return bSuccess; 
            }
        }

        /// <summary>
        /// Parent command manager for this command.
        /// </summary>
        public MercuryCmdManager Parent {
            get { return m_MercuryCmdMgr; }
            set { m_MercuryCmdMgr = value; }
        }

        /// <summary>
        /// Indicates whether or not the mercury API expects a reply for this
        /// command.
        /// </summary>
        public bool APIReplyExpected {
            get { return m_bExpectingResult; }
            set { m_bExpectingResult = value; }
        }

        /// <summary>
        /// This the object where any API replies to this command should be sent.
        /// </summary>
        /// <remarks>This structure should only be used by the mercury API itself.</remarks>
        public IMercuryCmdStatusReciever StatusCallback {
            get { return m_StatusCallback; }
        }
        #endregion
        
        #region Constructors

        public MercuryCmd()
            : this(INVALID_NUMBER, MercuryCfgCmnd.MercuryCmdMercuryReply, null, String.Empty, String.Empty){
        }


        /// <summary>
        /// Constructor for MercuryCmd
        /// </summary>
        /// <param name="Panel">Panel for this command.</param>
        /// <param name="CmdType">Mercury Command type for this 
        /// struct.  Used to indicate the type of data that can be
        /// loaded (dependant upon command) into the CommandStruct.</param>
        /// <param name="CommandStruct">The structure that contains the 
        /// command information.  This struct varies in format according to
        /// the CommandType</param>
        public MercuryCmd(int Panel, MercuryCfgCmnd CmdType, object CommandStruct)
            : this(Panel, CmdType, CommandStruct, String.Empty, String.Empty) {
        }

        /// <summary>
        /// Constructor for MercuryCmd
        /// </summary>
        /// <param name="Panel">Panel for this command.</param>
        /// <param name="CmdType">Mercury Command type for this 
        /// struct.  Used to indicate the type of data that can be
        /// loaded (dependant upon command) into the CommandStruct.</param>
        /// <param name="CommandStruct">The structure that contains the 
        /// command information.  This struct varies in format according to
        /// the CommandType</param>
        /// <param name="Computer">The computer that contains this panel</param>
        public MercuryCmd(int Panel, MercuryCfgCmnd CmdType, object CommandStruct, string Computer)
            : this(Panel, CmdType, CommandStruct, Computer, String.Empty) {
        }

        /// <summary>
        /// Constructor for MercuryCmd
        /// </summary>
        /// <param name="Panel">Panel for this command.</param>
        /// <param name="CmdType">Mercury Command type for this 
        /// struct.  Used to indicate the type of data that can be
        /// loaded (dependant upon command) into the CommandStruct.</param>
        /// <param name="CommandStruct">The structure that contains the 
        /// command information.  This struct varies in format according to
        /// the CommandType</param>
        /// <param name="Computer">The computer that contains this panel</param>
        /// <param name="Name">The user-friendly name of this command for display in the log.</param>
        /// <exception cref="MercuryCommandCreationException">Error detected during 
        /// command creation.</exception>
        [Localizable( false )]
        public MercuryCmd(int Panel, MercuryCfgCmnd CmdType, object CommandStruct, string Computer, [Localizable( false )] string Name) {
            // Any failure is written to the trace and then rethrown unchanged, so callers still
            // receive the original exception.
            try {
                this.Name = Name;
                this.Computer = Computer;
                PanelNumber = Panel;
                CommandType = CmdType;
                Command = CommandStruct;
                _cmdPostResult = null;
                m_StatusCallback = null;
                m_ReplyCmdStatus = null;
                m_MercuryCmdMgr = null;

                // Whether a reply is expected is fixed by the command type at construction; an
                // unlisted type stops construction here.
                m_bExpectingResult = IsReplyExpected(CmdType);

                // The status receiver is created last and holds a reference to this command, so
                // replies can reach it.
                m_StatusCallback = new MercuryCmdStatusReciever(this);
            }
            catch( Exception ex ) {
                ex.WriteToTrace();
                throw;
            }
        }
        #endregion //constructors

        #region static functions

        /// <summary>
        /// Checks to see if an API reply is expected for a particular
        /// type of command.
        /// </summary>
        /// <param name="cmdType">Command type of the call in question.</param>
        /// <returns>True if a reply is expected, false if not.</returns>
        /// <exception cref="MercuryCommandCreationException">Error detected during 
        /// command creation.</exception>
        [Localizable( false )]
        public static bool IsReplyExpected(MercuryCfgCmnd cmdType) {
            // Every command type must appear in one of the two lists; any other value is treated
            // as an error instead of silently defaulting.
            var bExpectingResult = false;
            switch( cmdType ) {
                case MercuryCfgCmnd.MercuryCmdBatch:
                case MercuryCfgCmnd.MercuryCmdIcvt:
                case MercuryCfgCmnd.MercuryCmdCfmt:
                case MercuryCfgCmnd.MercuryCmdTimezone:
                case MercuryCfgCmnd.MercuryCmdHoliday:
                case MercuryCfgCmnd.MercuryCmdAdbSpec:
                case MercuryCfgCmnd.MercuryCmdMsp1:
                case MercuryCfgCmnd.MercuryCmdSio:
                case MercuryCfgCmnd.MercuryCmdInput:
                case MercuryCfgCmnd.MercuryCmdOutput:
                case MercuryCfgCmnd.MercuryCmdReader:
                case MercuryCfgCmnd.MercuryCmdMP:
                case MercuryCfgCmnd.MercuryCmdCP:
                case MercuryCfgCmnd.MercuryCmdACR:
                case MercuryCfgCmnd.MercuryCmdAlvl:
                case MercuryCfgCmnd.MercuryCmdTrigger:
                case MercuryCfgCmnd.MercuryCmdProcedure:
                case MercuryCfgCmnd.MercuryCmdActnRem:
                case MercuryCfgCmnd.MercuryCmdMpg:
                case MercuryCfgCmnd.MercuryCmdRledSpc:
                case MercuryCfgCmnd.MercuryCmdRTxtSpc:
                case MercuryCfgCmnd.MercuryCmdAlvlSpc:
                case MercuryCfgCmnd.MercuryCmdPointName:
                case MercuryCfgCmnd.MercuryCmdNewtworkSio:
                case MercuryCfgCmnd.MercuryCmdAcrLogDeny:
                case MercuryCfgCmnd.MercuryCmdTime:
                case MercuryCfgCmnd.MercuryCmdTranIndex:
                case MercuryCfgCmnd.MercuryCmdMpMask:
                case MercuryCfgCmnd.MercuryCmdCpCtl:
                case MercuryCfgCmnd.MercuryCmdAcrMode:
                case MercuryCfgCmnd.MercuryCmdForcedOpenMask:
                case MercuryCfgCmnd.MercuryCmdHeldOpenMask:
                case MercuryCfgCmnd.MercuryCmdUnlock:
                case MercuryCfgCmnd.MercuryCmdProcedureControl:
                case MercuryCfgCmnd.MercuryCmdTVCommand:
                case MercuryCfgCmnd.MercuryCmdTzCommand:
                case MercuryCfgCmnd.MercuryCmdAcrLedMode:
                case MercuryCfgCmnd.MercuryCmdUpdateOemCodeOldCommand:
                case MercuryCfgCmnd.MercuryCmdPassword:
                case MercuryCfgCmnd.MercuryCmdScpID:
                case MercuryCfgCmnd.MercuryCmdHexOut:
                case MercuryCfgCmnd.MercuryCmdMpgSet:
                case MercuryCfgCmnd.MercuryCmdAreaSet:
                case MercuryCfgCmnd.MercuryCmdScpOffLineTime:
                case MercuryCfgCmnd.MercuryCmdRLedTemp:
                case MercuryCfgCmnd.MercuryCmdLcdText:
                case MercuryCfgCmnd.MercuryCmdSioDc:
                case MercuryCfgCmnd.MercuryCmdSioFirmware:
                case MercuryCfgCmnd.MercuryCmdHostResponse:
                case MercuryCfgCmnd.MercuryCmdUpdateOemCode:
                case MercuryCfgCmnd.MercuryCmdCardSim:
                case MercuryCfgCmnd.MercuryCmdReserved:
                case MercuryCfgCmnd.MercuryCmdIDRequest:
                case MercuryCfgCmnd.MercuryCmdTranSrq:
                case MercuryCfgCmnd.MercuryCmdMsp1Srq:
                case MercuryCfgCmnd.MercuryCmdSioSrq:
                case MercuryCfgCmnd.MercuryCmdMpSrq:
                case MercuryCfgCmnd.MercuryCmdCpSrq:
                case MercuryCfgCmnd.MercuryCmdAcrSrq:
                case MercuryCfgCmnd.MercuryCmdTzSrq:
                case MercuryCfgCmnd.MercuryCmdTvSrq:
                case MercuryCfgCmnd.MercuryCmdUtagRequest:
                case MercuryCfgCmnd.MercuryCmdMpgSrq:
                case MercuryCfgCmnd.MercuryCmdAreaSrq:
                case MercuryCfgCmnd.MercuryCmdElAlvlSpc:
                case MercuryCfgCmnd.MercuryCmdElAlvl:
                case MercuryCfgCmnd.MercuryCmdScpCfmt:
                case MercuryCfgCmnd.MercuryCmdScpTimezone:
                case MercuryCfgCmnd.MercuryCmdScpHoliday:
                case MercuryCfgCmnd.MercuryCmdScpAdbSpec:
                case MercuryCfgCmnd.MercuryCmdScpScp:
                case MercuryCfgCmnd.MercuryCmdTrgr128:
                case MercuryCfgCmnd.MercuryCmdAreaSpc:
                case MercuryCfgCmnd.MercuryCmdScpAsdbSpec:
                case MercuryCfgCmnd.MercuryCmdScpAsDel:
                case MercuryCfgCmnd.MercuryCmdScpAsGroup:
                case MercuryCfgCmnd.MercuryCmdScpBioDbSpec1:
                case MercuryCfgCmnd.MercuryCmdScpUCmnd:
                case MercuryCfgCmnd.MercuryCmdAccException:
                case MercuryCfgCmnd.MercuryCmdRdAdbSpec:
                case MercuryCfgCmnd.MercuryCmdRdTimezone:
                case MercuryCfgCmnd.MercuryCmdRdHoliday:
                case MercuryCfgCmnd.MercuryCmdRdAdbCard:
                case MercuryCfgCmnd.MercuryCmdRdMP:
                case MercuryCfgCmnd.MercuryCmdRdCP:
                case MercuryCfgCmnd.MercuryCmdRdACR:
                case MercuryCfgCmnd.MercuryCmdRdAlvl:
                case MercuryCfgCmnd.MercuryCmdRdTrgr:
                case MercuryCfgCmnd.MercuryCmdMemRead:
                case MercuryCfgCmnd.MercuryCmdRMS:
                case MercuryCfgCmnd.MercuryCmdScpTimeZoneExt:
                case MercuryCfgCmnd.MercuryCmdWebServicesLoginConfig:
                case MercuryCfgCmnd.MercuryCmdScpAsAddI64:
                case MercuryCfgCmnd.MercuryCmdScpBioDbAdd1I64:
                case MercuryCfgCmnd.MercuryCmdCardDeleteI64:
                case MercuryCfgCmnd.MercuryCmdApbFreePassI64:
                case MercuryCfgCmnd.MercuryCmdUseLimitI64:
                case MercuryCfgCmnd.MercuryCmdAdbCardI64DTic32:
                case MercuryCfgCmnd.MercuryCmdAdbCardI64DTic32A128FF:   
                    bExpectingResult = true;
                    break;

                // These commands receive no API reply, so nothing should wait on CmdStatus for
                // them.
                case MercuryCfgCmnd.MercuryCmdSystem:
                case MercuryCfgCmnd.MercuryCmdCreateChannel:
                case MercuryCfgCmnd.MercuryCmdCreateScp:
                case MercuryCfgCmnd.MercuryCmdDeleteChannel:
                case MercuryCfgCmnd.MercuryCmdDeleteScp:
                case MercuryCfgCmnd.MercuryCmdScpDown:
                case MercuryCfgCmnd.MercuryCmdFirmwareDown:
                case MercuryCfgCmnd.MercuryCmdAttachScp:
                case MercuryCfgCmnd.MercuryCmdDetachScp:
                case MercuryCfgCmnd.MercuryCmdDualPortControl:
                case MercuryCfgCmnd.MercuryCmdAesControl:
                case MercuryCfgCmnd.MercuryCmdDemandPollMode:
                case MercuryCfgCmnd.MercuryCmdReset:
                case MercuryCfgCmnd.MercuryCmdScpDaylight:
                case MercuryCfgCmnd.MercuryCmdMercuryReply:
                    bExpectingResult = false;
                    break;

                default:
                    // The message names the unknown type, and it is traced before the exception so
                    // it is recorded even if the exception is caught.
                    var sErrorMsg = String.Format( "Unknown Mercury Command Type {0}", cmdType );
                    Trace.WriteLine( sErrorMsg );
                    throw new MercuryCommandCreationException( sErrorMsg );
            }

            return bExpectingResult;
        }

        public static string Delimit( System.Collections.ICollection objectsToString, string delimiter ) {
            if( objectsToString == null ) {
                return string.Empty;
            }
            
            var concatenator = new StringBuilder();
            foreach( var o in objectsToString ) {
                // The delimiter goes only between elements: three items give "a, b, c" with no
                // trailing separator.
                if( concatenator.Length > 0 ) {
                    concatenator.Append( delimiter );
                }
                // A null element adds nothing itself. Because the delimiter check uses the
                // builder's length, a leading null writes no separator, so {null, "x"} gives "x"
                // and {"x", null} gives "x, ".
                if( o != null ) {
                    concatenator.Append( o.ToString() );
                }
                else {
                    concatenator.Append( string.Empty );
                }
            }
            return concatenator.ToString();
        }


        #endregion //static functions
    }
}

/*
 * Turns a raw controller reply into a typed object. The byte constructor reads a panel number and
 * a reply type from an 8-byte header, copies the next 520 bytes into a buffer, and picks a reply
 * class by type to parse that buffer. Transaction replies go one level further:
 * BuildTransactionObject reads a transaction type and code from inside the buffer to choose among
 * the Type classes. The result is held in the object-typed ReplyData beside PanelNumber and
 * ReplyType, and reply types with no matching case keep the raw bytes instead.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.Serialization;
using TelmeVan;
using TelmeVan.Access.Common.ReplyClasses.TransTypes;
using TelmeVan.Access.Common.ReplyClasses.TransTypes.Custom;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses
{
    #region SCPReply Class

    /// <summary>
    /// This class mimics the C structure SCP_REPLY.
    /// </summary>
    [Serializable, Localizable(false)]
    [DataContract]
    [KnownType(typeof (object))]
    [KnownType(typeof (DatabaseIdStatus))]
    [KnownType(typeof (SCPReplyMemoryRead))]
    [KnownType(typeof (SCPReplyCollection))]
    [KnownType(typeof (SCPReplyStatusReplyBase))]
    [KnownType(typeof (SCPReplyNAK))]
    [KnownType(typeof (SCPReplyCmndStatus))]
    [KnownType(typeof (SCPReplyStatusReportBase))]
    [KnownType(typeof (SCPReplyCommStatus))]
    [KnownType(typeof (SCPReplyIDReport))]
    [KnownType(typeof (SCPReplySIOStatusReport))]
    [KnownType(typeof (SCPReplySrAcr))]
    [KnownType(typeof (SCPReplySrArea))]
    [KnownType(typeof (SCPReplySrMonitorPointGroup))]
    [KnownType(typeof (SCPReplySrMsp1Drvr))]
    [KnownType(typeof (SCPReplyTranStatus))]
    [KnownType(typeof (SCPReplyUTAGReport))]
    [KnownType(typeof (SCPReplyAssetSrBase))]
    [KnownType(typeof (SCPReplySrControlPoint))]
    [KnownType(typeof (SCPReplySrMonitorPoint))]
    [KnownType(typeof (SCPReplySrTimezone))]
    [KnownType(typeof (SCPReplySrTriggerVariable))]
    [KnownType(typeof (SCPReplyTransaction))]
    [KnownType(typeof (TypeACR))]
    [KnownType(typeof (TypeAcrExtFeatureCoS))]
    [KnownType(typeof (TypeAcrExtFeatureStls))]
    [KnownType(typeof (TypeActivate))]
    [KnownType(typeof (TypeArea))]
    [KnownType(typeof (TypeAscii))]
    [KnownType(typeof (TypeAsset))]
    [KnownType(typeof (TypeBio))]
    [KnownType(typeof (TypeCardBcd))]
    [KnownType(typeof (TypeCardBin))]
    [KnownType(typeof (TypeCardFull))]
    [KnownType(typeof (TypeCardID))]
    [KnownType(typeof (TypeCoS))]
    [KnownType(typeof (TypeCoSDoor))]
    [KnownType(typeof (TypeCoSElevator))]
    [KnownType(typeof (TypeCustomBase))]
    [KnownType(typeof (TypeDefault))]
    [KnownType(typeof (TypeMonitorPointGroup))]
    [KnownType(typeof (TypeProcedure))]
    [KnownType(typeof (TypeREX))]
    [KnownType(typeof (TypeSecurityRisk))]
    [KnownType(typeof (TypeSIOComm))]
    [KnownType(typeof (TypeSIODiagnostics))]
    [KnownType(typeof (TypeSys))]
    [KnownType(typeof (TypeSysComm))]
    [KnownType(typeof (TypeUseLimit))]
    [KnownType(typeof (TypeUserAction))]
    [KnownType(typeof (TypeUserCmnd))]
    [KnownType(typeof (TypeUserCmndExtended))]
    [KnownType(typeof (TypeWebActivity))]
    public class SCPReply
    {

        #region Private Attributes

        /// <summary>
        /// Number of bytes handed to every typed reply parser. With the 8-byte header in front of
        /// it, a raw reply must hold at least 528 bytes, or the copy in the byte constructor
        /// throws.
        /// </summary>
        private const int MAX_REPLY_DATA = 520;

        //Position of the starting byte of the reply data after the panel number and reply type are parsed
        private const int INDEX_REPLY_DATA = 8;

        //Position of the starting byte of the panel number
        private const int INDEX_SCP_NUMBER = 0;

        //Position of the starting byte of the reply type
        private const int INDEX_REPLY_TYPE = 4;

        //Position of the starting byte of the transaction type
        private const int INDEX_TRANS_TYPE = 12;

        //Position of the starting byte of the transaction code
        private const int INDEX_TRANS_CODE = 14;

        //Invalid panel number for constructors that don't set a panel number
        private const int INVALID_PANEL_NUMBER = -1;

        /// <summary>
        /// Any 32-bit value from the header is cast into this enum, so it can hold a number that
        /// matches no named member; such values fall to the default case in the byte constructor.
        /// </summary>
        private MercurySCPReplyType _enumReplyType;
        /// <summary>
        /// Holds a typed reply object, a transaction object from BuildTransactionObject, the raw
        /// byte array for unhandled reply types, or whatever the parameterized constructor or
        /// setter was given, including null.
        /// </summary>
        private object _objReplyData;
        /// <summary>
        /// Starts at -1 so an instance built without a panel number can be told apart; the byte
        /// constructor overwrites it from the header.
        /// </summary>
        private int _nScpNumber = INVALID_PANEL_NUMBER;

        #endregion

        #region Public Propertys

        [DataMember]
        public int PanelNumber
        {
            get
            {
                return _nScpNumber;
            }
            set
            {
                _nScpNumber = value;
            }
        }

        [DataMember]
        public MercurySCPReplyType ReplyType
        {
            get
            {
                return _enumReplyType;
            }
            set
            {
                _enumReplyType = value;
            }
        }

        /// <summary>
        /// Because this member is typed object, data contract serialization can only round-trip
        /// concrete classes listed as KnownType on this class. A reply or transaction class added
        /// to the switches below needs a matching KnownType entry.
        /// </summary>
        [DataMember]
        public object ReplyData
        {
            get
            {
                return _objReplyData;
            }
            set
            {
                _objReplyData = value;
            }
        }


        #endregion

        #region Public Methods

        /// <summary>
        /// Default constructor.
        /// </summary>
        public SCPReply()
            : this(INVALID_PANEL_NUMBER, MercurySCPReplyType.MercSCPReplyUnknown, null)
        {
        }

        /// <summary>
        /// Parameterized constructor
        /// </summary>
        /// <param name="Panel">The panel number.</param>
        /// <param name="ReplyType">The reply type.</param>
        /// <param name="ReplyData">The reply data.</param>
        public SCPReply(int Panel, MercurySCPReplyType ReplyType, object ReplyData)
        {
            // All three assignments go through plain property setters, so no checking of panel,
            // type or data happens here.
            PanelNumber = Panel;
            this.ReplyType = ReplyType;
            this.ReplyData = ReplyData;
        }

        /// <summary>
        /// Constructor - load structure using a raw reply.
        /// The parameter should be a byte array that is a full reply
        /// (length of the array should reflect actual length)!
        /// </summary>
        [Localizable(false)]
        public SCPReply(byte[] bRawReplyData)
        {
            // Any parse failure, such as an array shorter than 528 bytes or a parser that throws,
            // is traced and rethrown, so the caller gets the exception and no instance.
            try
            {
                byte[] bReplyData = new byte[MAX_REPLY_DATA];
                // Header fields are read in the machine's byte order, as BitConverter does: the
                // panel number from bytes 0-3 and the reply type from bytes 4-7.
                _nScpNumber = BitConverter.ToInt32(bRawReplyData, INDEX_SCP_NUMBER);
                _enumReplyType = (MercurySCPReplyType) BitConverter.ToInt32(bRawReplyData, INDEX_REPLY_TYPE);
                // Copies exactly 520 bytes from offset 8 whatever the array length. A longer array
                // has its tail ignored; a shorter one makes Array.Copy throw ArgumentException.
                Array.Copy(bRawReplyData, INDEX_REPLY_DATA, bReplyData, 0, MAX_REPLY_DATA);
                // Every parser below sees only the 520-byte buffer, so offsets inside those
                // classes count from the start of the reply data, not from the raw header.
                switch (_enumReplyType)
                {
                    case MercurySCPReplyType.MercSCPReplyCommStatus:
                        // Most reply types parse from the buffer alone; the ID report, ACR and
                        // monitor point group cases also receive the panel number.
                        SCPReplyCommStatus Status = new SCPReplyCommStatus(bReplyData);
                        _objReplyData = Status;
                        break;


                    case MercurySCPReplyType.MercSCPReplyNAK:
                        SCPReplyNAK NAK = new SCPReplyNAK(bReplyData);
                        _objReplyData = NAK;
                        break;


                    case MercurySCPReplyType.MercSCPReplyCmndStatus:
                        SCPReplyCmndStatus CmndStatus = new SCPReplyCmndStatus(bReplyData);
                        _objReplyData = CmndStatus;
                        break;


                    case MercurySCPReplyType.MercSCPReplySrSio:
                        SCPReplySIOStatusReport SIOStatusReport = new SCPReplySIOStatusReport(bReplyData);
                        _objReplyData = SIOStatusReport;
                        break;


                    case MercurySCPReplyType.MercSCPReplyTransaction:
                        // The panel number narrows to short here and in the other panel-taking
                        // cases; a value above 32767 wraps, e.g. 70000 becomes 4464.
                        _objReplyData = BuildTransactionObject((short) _nScpNumber, bReplyData);
                        break;


                    case MercurySCPReplyType.MercSCPReplyIDReport:
                        // This parser takes the panel first and the buffer second, the same order
                        // as the transaction path.
                        SCPReplyIDReport IDReport = new SCPReplyIDReport((short) _nScpNumber, bReplyData);
                        _objReplyData = IDReport;
                        break;


                    case MercurySCPReplyType.MercSCPReplyUTAGReport:
                        SCPReplyUTAGReport UtagReport = new SCPReplyUTAGReport(bReplyData);
                        _objReplyData = UtagReport;
                        break;


                    case MercurySCPReplyType.MercSCPReplyTranStatus:
                        SCPReplyTranStatus TranStatus = new SCPReplyTranStatus(bReplyData);
                        _objReplyData = TranStatus;
                        break;


                    case MercurySCPReplyType.MercSCPReplySrMsp1Drvr:
                        SCPReplySrMsp1Drvr MspDriverStatus = new SCPReplySrMsp1Drvr(bReplyData);
                        _objReplyData = MspDriverStatus;
                        break;


                    case MercurySCPReplyType.MercSCPReplySrMp:
                        SCPReplySrMonitorPoint MonitorPointStatus = new SCPReplySrMonitorPoint(bReplyData);
                        _objReplyData = MonitorPointStatus;
                        break;


                    case MercurySCPReplyType.MercSCPReplySrCp:
                        SCPReplySrControlPoint ControlPointStatus = new SCPReplySrControlPoint(bReplyData);
                        _objReplyData = ControlPointStatus;
                        break;


                    case MercurySCPReplyType.MercSCPReplySrAcr:
                        // Here the buffer comes first and the panel second, as in the monitor
                        // point group case below, so keep each call's order when editing.
                        SCPReplySrAcr AcrStatus = new SCPReplySrAcr(bReplyData, (short) _nScpNumber);
                        _objReplyData = AcrStatus;
                        break;


                    case MercurySCPReplyType.MercSCPReplySrTz:
                        SCPReplySrTimezone TimezoneStatus = new SCPReplySrTimezone(bReplyData);
                        _objReplyData = TimezoneStatus;
                        break;

                    case MercurySCPReplyType.MercSCPReplySrTv:
                        SCPReplySrTriggerVariable TriggerVariableStatus = new SCPReplySrTriggerVariable(bReplyData);
                        _objReplyData = TriggerVariableStatus;
                        break;

                    case MercurySCPReplyType.MercSCPReplySrMpg:
                        SCPReplySrMonitorPointGroup MpgStatus = new SCPReplySrMonitorPointGroup(bReplyData, (short) _nScpNumber);
                        _objReplyData = MpgStatus;
                        break;

                    case MercurySCPReplyType.MercSCPReplySrArea:
                        SCPReplySrArea AreaStatus = new SCPReplySrArea(bReplyData);
                        _objReplyData = AreaStatus;
                        break;

                    case MercurySCPReplyType.MercSCPReplyMemRead:
                        var MemoryReadStatus = new SCPReplyMemoryRead(bReplyData);
                        _objReplyData = MemoryReadStatus;
                        break;

                    default:
                        // Stores the whole raw array, header included, not the 520-byte buffer, so
                        // a reader of ReplyData for such a type finds the reply data at offset 8.
                        _objReplyData = bRawReplyData;
                        break;
                }
            }
            catch (Exception Ex)
            {
                Ex.WriteToTrace();
                // A bare throw keeps the original stack trace after tracing.
                throw;
            }
        }

        /// <summary>
        /// Overridden ToString()
        /// </summary>
        public override string ToString()
        {
            // The base text is the fallback; text is replaced only once the whole concatenation
            // below succeeds.
            string text = base.ToString();
            try
            {
                // A null ReplyData throws here. The catch traces it, so ToString then returns just
                // the type name from base.ToString().
                text = text + Environment.NewLine + "Panel #:" + PanelNumber.ToString() + ", " + ReplyType.ToString()
                    + Environment.NewLine + ReplyData.ToString();
            }
            catch (Exception Ex)
            {
                Ex.WriteToTrace();
            }
            return text;
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Instantiate the appropriate structure based on the transaction type.
        /// </summary>
        private static object BuildTransactionObject(short nPanel, byte[] bRawTransactionArg)
        {
            // Every case, default included, assigns a new object, so on a normal return this is
            // never null; it stays null only when an exception escapes.
            object rtn = null;
            try
            {
                var enumTransType = MercurySCPTransType.tranTypeSys;
                short Code;
                // Offsets 12 and 14 are counted within the reply-data buffer, which makes them
                // bytes 20-21 and 22-23 of the raw reply; both are read as 16-bit values.
                enumTransType = (MercurySCPTransType) BitConverter.ToInt16(bRawTransactionArg, INDEX_TRANS_TYPE);
                Code = BitConverter.ToInt16(bRawTransactionArg, INDEX_TRANS_CODE);
                switch (enumTransType)
                {
                    case MercurySCPTransType.tranTypeSys:
                        // System transactions split on the code: codes 2 and 3 go to TypeSysComm,
                        // and any other code goes to TypeSys.
                        if (Code == 2 || Code == 3)
                        {
                            rtn = new TypeSysComm(nPanel, bRawTransactionArg);
                        }
                        else
                        {
                            rtn = new TypeSys(nPanel, bRawTransactionArg);
                        }
                        break;


                    case MercurySCPTransType.tranTypeSioComm:
                        rtn = new TypeSIOComm(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeCardBin:
                        rtn = new TypeCardBin(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeCardBcd:
                        rtn = new TypeCardBcd(nPanel, bRawTransactionArg);
                        break;

                    // These four variants share one class, and the transaction type is passed
                    // along so that class receives which variant the bytes are.
                    case MercurySCPTransType.tranTypeCardFull:
                    case MercurySCPTransType.tranTypeDblCardFull:
                    case MercurySCPTransType.tranTypeI64CardFull:
                    case MercurySCPTransType.tranTypeI64CardFullIc32:
                        rtn = new TypeCardFull(nPanel, enumTransType, bRawTransactionArg);
                        break;

                    // The same sharing applies to the three card ID variants, each passing its
                    // type on.
                    case MercurySCPTransType.tranTypeCardID:
                    case MercurySCPTransType.tranTypeDblCardID:
                    case MercurySCPTransType.tranTypeI64CardID:
                        rtn = new TypeCardID(nPanel, enumTransType, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeCoS:
                        rtn = new TypeCoS(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeREX:
                        rtn = new TypeREX(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeCoSDoor:
                        rtn = new TypeCoSDoor(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeProcedure:
                        rtn = new TypeProcedure(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeUserCmnd:
                        rtn = new TypeUserCmnd(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeUserCmndX:
                        rtn = new TypeUserCmndExtended(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeActivate:
                        rtn = new TypeActivate(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeAcr:
                        rtn = new TypeACR(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeMpg:
                        rtn = new TypeMonitorPointGroup(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeArea:
                        rtn = new TypeArea(nPanel, bRawTransactionArg);
                        break;


                    // The asset and bio variants below also share a class per group and pass the
                    // type on.
                    case MercurySCPTransType.tranTypeAsset:
                    case MercurySCPTransType.tranTypeAssetI64:
                        rtn = new TypeAsset(nPanel, enumTransType, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeBio1:
                    case MercurySCPTransType.tranTypeBio1I64:
                        rtn = new TypeBio(nPanel, enumTransType, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeUseLimit:
                        rtn = new TypeUseLimit(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeAcrExtFeatureCoS:
                        rtn = new TypeAcrExtFeatureCoS(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeAcrExtFeatureStls:
                        rtn = new TypeAcrExtFeatureStls(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeAsci:
                        rtn = new TypeAscii(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeSioDiag:
                        rtn = new TypeSIODiagnostics(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeWebActivity:
                        rtn = new TypeWebActivity(nPanel, bRawTransactionArg);
                        break;


                    case MercurySCPTransType.tranTypeCoSElevator:
                        rtn = new TypeCoSElevator(nPanel, bRawTransactionArg);
                        break;


                    // Unrecognized types are traced with their value and wrapped in TypeDefault
                    // rather than failing, so a transaction of a new type still yields an object.
                    default:
                        Trace.WriteLine("Uncoded type in SCPReplyTransaction.  Type:" + enumTransType);
                        rtn = new TypeDefault(nPanel, bRawTransactionArg);
                        break;
                }
            }
            catch (Exception Ex)
            {
                Ex.WriteToTrace();
                // Rethrows after tracing, so a failing Type constructor surfaces through the byte
                // constructor's own catch and is traced there a second time.
                throw;
            }
            return rtn;
        }

        #endregion
    }
    #endregion
}

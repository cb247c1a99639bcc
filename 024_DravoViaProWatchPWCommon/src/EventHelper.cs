/*
 * Converts ProWatch event and disposition records between three shapes: server objects from
 * PWCommServer, DataRow query results, and the PwEvent and PwEventDisposition data contracts, and
 * also renders the contracts as CSV lines. Server objects and DataRows are mapped field by field
 * into a contract. Binary IDs become text through BadManDB.GUID, one-letter card status codes
 * become PwCard enums, and disposition ID strings become pwAlarmState values. The reverse
 * disposition mapping rebuilds 20-byte ID arrays from those strings and resolves user and
 * workstation names to IDs through the database. The class keeps no state, and the CSV methods
 * rely on nested objects that the Format methods set whenever they return a contract.
 */
using System;
using System.Text;
using System.Data;

using DravoVia.ProWatch.PWDataModel.DataContracts;
using DravoVia.ProWatch.PWCommServer;

namespace DravoVia.ProWatch.PWCommon
{
    public static class EventHelper
    {
        /// <summary>
        /// Gives column titles in the same order as the fields EventToString writes, so a header
        /// followed by rows forms one CSV table; titles and values are joined with plain commas and
        /// no quoting.
        /// </summary>
        public static string EventHeaderToString()
        {
            string csvString = "";
            csvString = String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", "Receive Time", "EventID", "SystemDate", "EventDate",
                "EventDesc", "EventCode", "HardwareID", "LogDevDesc", "FirstName", "LastName", "CardNumber", "Message");
            return csvString;
        }

        /// <summary>
        /// Gives nine titles matching the field order DispToString writes, for the same
        /// header-plus-rows layout as the event CSV.
        /// </summary>
        public static string DispHeaderToString()
        {
            string csvString = "";
            csvString = String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8}", "Receive Time", "EventID", "DispositionDate", "EventDesc",
                "EventCode", "HardwareID", "AlarmState", "WrkstDesc", "UserDesc");
            return csvString;
        }

        /// <summary>
        /// The first field is the local time of formatting, not an event time, in the current
        /// culture's date format. LogicalDevice, Badge and Card are dereferenced without checks, so
        /// they must be non-null, as FormatServerEvent leaves them.
        /// </summary>
        public static string EventToString(PwEvent pwEvent)
        {
            string csvString = "";
            csvString = String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", DateTime.Now.ToString(), pwEvent.EventID, 
                pwEvent.SystemDate.ToString(), pwEvent.EventDate.ToString(), pwEvent.EventDesc, 
                Convert.ToString(pwEvent.EventCode), pwEvent.HardwareID, pwEvent.LogicalDevice.Description, pwEvent.Badge.FirstName, pwEvent.Badge.LastName,
                pwEvent.Card.CardNumber, pwEvent.Message);
            return csvString;
        }

        /// <summary>
        /// Uses the same layout rules as EventToString; AlarmState is written through
        /// Convert.ToString, which gives the enum member name, and Workstation and User must be
        /// non-null, as both FormatServerEventDisp overloads that build a contract set them.
        /// </summary>
        public static string DispToString(PwEventDisposition pwDispEvent)
        {
            string csvString = "";
            csvString = String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8}", DateTime.Now.ToString(), pwDispEvent.EventID,
                pwDispEvent.DispositionDate.ToString(), pwDispEvent.EventDesc,
                Convert.ToString(pwDispEvent.EventCode), pwDispEvent.HardwareID, Convert.ToString(pwDispEvent.AlarmState), 
                pwDispEvent.Workstation.Description, pwDispEvent.User.Description);
            return csvString;
        }

        /// <summary>
        /// Turns a binary ID into text through BadManDB.GUID, then drops the last four characters,
        /// so a 42-character string comes back as 38. A null array gives "", and text shorter than
        /// four characters is kept unchanged. The array passed by ref is only read, never
        /// reassigned.
        /// </summary>
        private static string BytesToString(ref byte[] MicID)
        {
            string IDString = "";
            if (MicID != null)
            {
                BadManDB.GUID guid = new BadManDB.GUID(MicID);
                IDString = guid.ToString();
                // .NET api used by ProWatch ActivePortal that returns the byte array does not like length going over 16
                if (!string.IsNullOrEmpty(IDString) && IDString.Length >= 4)
                    IDString = IDString.Substring(0, (IDString.Length - 4));
            }
            return IDString;
        }

        // Format server event into data model for web server to pass to web browser
        public static PwEvent FormatServerEvent(PWServerEvent serverEvent)
        {
            // A null server event yields null instead of throwing, so callers must check the
            // result before passing it to EventToString.
            PwEvent pwEvent = null;
            if (serverEvent != null)
            {
                pwEvent = new PwEvent();
                // Every binary ID in this overload goes through BytesToString, so each one comes
                // out with its last four characters trimmed.
                pwEvent.EventID = BytesToString(ref serverEvent.EventID);
                pwEvent.EventDate = serverEvent.EventDate;
                pwEvent.SystemDate = serverEvent.SystemDate;
                pwEvent.EventDesc = serverEvent.EventDesc;
                pwEvent.EventCode = serverEvent.TrxCode;
                pwEvent.IsAlarm = serverEvent.IsAlarm;
                pwEvent.IsReturn = serverEvent.IsReturn;
                pwEvent.EventTypeDesc = serverEvent.EventTypeDesc;
                pwEvent.EventTypeID = BytesToString(ref serverEvent.EventTypeID);
                pwEvent.HardwareID = serverEvent.HardwareID;
                // The integer is cast without a range check; a number with no matching pwCategory
                // member becomes an unnamed enum value.
                pwEvent.HardwareType = (PwDeviceType.pwCategory)serverEvent.HardwareType;
                pwEvent.Message = serverEvent.Message;
                PwLogDev logDev = new PwLogDev();
                logDev.LogDevID = BytesToString(ref serverEvent.LogDevID);
                logDev.Description = serverEvent.LogDevDesc;
                logDev.AltDescription = serverEvent.LogDevAltDesc;
                logDev.Location = serverEvent.LogDevLocation;
                pwEvent.LogicalDevice = logDev;
                PwCard card = new PwCard();
                card.CardNumber = serverEvent.CardNo;
                // A switch on a null string falls to default, so a null code or any letter outside
                // the nine listed sets pwUnknown. For example, "L" maps to pwLost, and "Z" maps to
                // pwUnknown.
                switch (serverEvent.CardStatus)
                {
                    case "A":
                        card.CardStatus = PwCard.pwCardStatus.pwValid;
                        break;
                    case "D":
                        card.CardStatus = PwCard.pwCardStatus.pwInvalid;
                        break;
                    case "X":
                        card.CardStatus = PwCard.pwCardStatus.pwExpired;
                        break;
                    case "O":
                        card.CardStatus = PwCard.pwCardStatus.pwOneTime;
                        break;
                    case "L":
                        card.CardStatus = PwCard.pwCardStatus.pwLost;
                        break;
                    case "S":
                        card.CardStatus = PwCard.pwCardStatus.pwStolen;
                        break;
                    case "T":
                        card.CardStatus = PwCard.pwCardStatus.pwNotTracked;
                        break;
                    case "U":
                        card.CardStatus = PwCard.pwCardStatus.pwUnclassified;
                        break;
                    case "V":
                        card.CardStatus = PwCard.pwCardStatus.pwVoid;
                        break;
                    default:
                        card.CardStatus = PwCard.pwCardStatus.pwUnknown;
                        PwCardStatusDesc statusDesc = new PwCardStatusDesc();
                        statusDesc.StatusCode = serverEvent.CardStatus;
                        statusDesc.Description = "";
                        break;
                }
                // Issue and expire dates are copied as they arrive, with no check for empty
                // values.
                card.IssueDate = serverEvent.IssueDate;
                card.ExpireDate = serverEvent.ExpireDate;
                PwCompany company = new PwCompany();
                company.Description = serverEvent.CompanyName;
                card.Company = company;
                pwEvent.Card = card;
                PwBadge badge = new PwBadge();
                badge.LastName = serverEvent.LastName;
                badge.FirstName = serverEvent.FirstName;
                // MiddleName receives the server's middle initial, not a full name.
                badge.MiddleName = serverEvent.MiddleInitial;
                pwEvent.Badge = badge;
            }
            return pwEvent;
        }

        // Format server event into web data model 
        public static PwEvent FormatServerEvent(DataRow dr)
        {
            // Unlike the server overload, this one has no null check and casts columns directly. A
            // null dr throws, and EVLOG_RID, EVNT_DAT, REC_DAT, EVNT_ADDR, ALTYP_ID, HARDWARE_TYPE
            // and LOGDEVID must be non-null and of the cast type, or an InvalidCastException is
            // thrown.
            PwEvent pwEvent = new PwEvent();
            // IDs here use GUID.ToString without BytesToString, so they keep all their characters
            // and are four characters longer than IDs from the server overload.
            pwEvent.EventID = (new BadManDB.GUID((byte[])dr["EVLOG_RID"])).ToString();
            pwEvent.EventDate = (DateTime)dr["EVNT_DAT"];
            pwEvent.SystemDate = (DateTime)dr["REC_DAT"];
            pwEvent.EventDesc = dr["EVNT_DESCRP"].ToString();
            pwEvent.EventCode = (int)dr["EVNT_ADDR"];
            // Every row is treated as an alarm. IsReturn comes from the code alone: an EventCode
            // of 10001 gives true, while 10000 gives false.
            pwEvent.IsAlarm = true;
            pwEvent.IsReturn = pwEvent.EventCode > 10000 ? true : false;
            pwEvent.EventTypeDesc = dr["ALTYP_DESC"].ToString();
            pwEvent.EventTypeID = (new BadManDB.GUID((byte[])dr["ALTYP_ID"])).ToString();
            pwEvent.HardwareID = dr["HARDWARE_ID"].ToString();
            pwEvent.HardwareType = (PwDeviceType.pwCategory)dr["HARDWARE_TYPE"];
            pwEvent.Message = dr["MSG"].ToString();
            PwLogDev logDev = new PwLogDev();
            logDev.LogDevID = (new BadManDB.GUID((byte[])dr["LOGDEVID"])).ToString();
            logDev.Description = dr["LOGDEVDESCRP"].ToString();
            logDev.AltDescription = dr["LOGDEVADESCRP"].ToString();
            logDev.Location = dr["LOCATION"].ToString();
            pwEvent.LogicalDevice = logDev;      
            PwCard card = new PwCard();
            card.CardNumber = dr["CARDNO"].ToString();
            // DBNull.ToString() returns "", so a NULL STAT_COD skips the switch and leaves
            // CardStatus at whatever PwCard starts with, not pwUnknown.
            string statcode = dr["STAT_COD"].ToString();  
            if (!String.IsNullOrEmpty(statcode))  
                switch (statcode)                
                {
                    case "A":
                        card.CardStatus = PwCard.pwCardStatus.pwValid;
                        break;
                    case "D":
                        card.CardStatus = PwCard.pwCardStatus.pwInvalid;
                        break;
                    case "X":
                        card.CardStatus = PwCard.pwCardStatus.pwExpired;
                        break;
                    case "O":
                        card.CardStatus = PwCard.pwCardStatus.pwOneTime;
                        break;
                    case "L":
                        card.CardStatus = PwCard.pwCardStatus.pwLost;
                        break;
                    case "S":
                        card.CardStatus = PwCard.pwCardStatus.pwStolen;
                        break;
                    case "T":
                        card.CardStatus = PwCard.pwCardStatus.pwNotTracked;
                        break;
                    case "U":
                        card.CardStatus = PwCard.pwCardStatus.pwUnclassified;
                        break;
                    case "V":
                        card.CardStatus = PwCard.pwCardStatus.pwVoid;
                        break;
                    default:
                        card.CardStatus = PwCard.pwCardStatus.pwUnknown;
                        PwCardStatusDesc statusDesc = new PwCardStatusDesc();
                        statusDesc.StatusCode = (string)dr["STAT_COD"];
                        statusDesc.Description = "";
                        break;
                }    
            // Testing the ToString text catches DBNull before the DateTime cast, which would throw
            // on it; an absent date keeps the card's initial value.
            if (!String.IsNullOrEmpty(dr["ISSUE_DAT"].ToString()))
                card.IssueDate = (DateTime)dr["ISSUE_DAT"];
            if (!String.IsNullOrEmpty(dr["EXPIRE_DAT"].ToString()))
                card.ExpireDate = (DateTime)dr["EXPIRE_DAT"];
            PwCompany company = new PwCompany();
            company.Description = dr["COMP_NAME"].ToString();
            // The same DBNull guard applies to COMP_ID; without it, the byte[] cast would throw on
            // a company-less card.
            if (!String.IsNullOrEmpty(dr["COMP_ID"].ToString()))
                company.CompanyID = (new BadManDB.GUID((byte[])dr["COMP_ID"])).ToString();
            card.Company = company;  
            pwEvent.Card = card;
            PwBadge badge = new PwBadge();
            // Name columns use ToString, so a NULL name becomes "" rather than null.
            badge.LastName = dr["LNAME"].ToString();
            badge.FirstName = dr["FNAME"].ToString();
            badge.MiddleName = dr["MI"].ToString();
            pwEvent.Badge = badge;
            return pwEvent;
        }
        
        // Format server event disposition into data mode for web server to pass to web browser
        public static PwEventDisposition FormatServerEventDisp(PWServerEventDisposition serverEvent)
        {
            // A null server disposition yields null, mirroring FormatServerEvent.
            PwEventDisposition pwEventDisp = null;
            if (serverEvent != null)
            {
                pwEventDisp = new PwEventDisposition();
                pwEventDisp.EventID = BytesToString(ref serverEvent.EventID); 
                // The server's EventDate becomes the disposition time.
                pwEventDisp.DispositionDate = serverEvent.EventDate;
                pwEventDisp.EventCode = serverEvent.TrxCode;

                // The disposition ID is trimmed by BytesToString, and a string switch is
                // case-sensitive, so the trimmed text must equal a PwConstants DISP string
                // exactly. If it does not, AlarmState keeps its initial value.
                string DispID = BytesToString(ref serverEvent.DispID);             
                switch (DispID)
                {
                    case PwConstants.DISP_RCV:
                        pwEventDisp.AlarmState = pwAlarmState.pwReceive;
                        break;
                    case PwConstants.DISP_WAIT:
                        pwEventDisp.AlarmState = pwAlarmState.pwStillUnackWait;
                        break;
                    case PwConstants.DISP_ACK:
                        pwEventDisp.AlarmState = pwAlarmState.pwAck;
                        break;
                    case PwConstants.DISP_CLEAR:
                        pwEventDisp.AlarmState = pwAlarmState.pwClear;
                        break;                    
                    default:
                        break;
                }

                pwEventDisp.EventTypeDesc = serverEvent.AlarmTypeDesc;
                pwEventDisp.EventTypeID = BytesToString(ref serverEvent.AlarmTypeID);
                pwEventDisp.HardwareID = serverEvent.HardwareID;
                pwEventDisp.HardwareType = (PwDeviceType.pwCategory) serverEvent.HardwareType;
                pwEventDisp.EventProcessingFlags = serverEvent.EventProcessingFlags;

                // User and Workstation are always created, so DispToString can dereference them;
                // their IDs are also trimmed by BytesToString.
                pwEventDisp.User = new PwUser();
                pwEventDisp.User.UserID = BytesToString(ref serverEvent.UserID);
                pwEventDisp.User.Description = serverEvent.UserName;
                pwEventDisp.Workstation = new PwWorkstation();
                pwEventDisp.Workstation.WorkstationID = BytesToString(ref serverEvent.WorkstationID);
                pwEventDisp.Workstation.Description = serverEvent.WrkstName;
            }
            return pwEventDisp;
        }

        // Format server event disposition into pw web data model
        public static PwEventDisposition FormatServerEventDisp(DataRow dr)
        {
            // This overload follows the same casting rules as the DataRow event overload. RID,
            // DTE, EVNT_ADDR, ALTYP_ID, HARDWARE_TYPE, EVENTPROCESSINGFLGS and DISP_ID must be
            // non-null, or a cast throws.
            PwEventDisposition pwEventDisp = new PwEventDisposition();
            pwEventDisp.EventID = (new BadManDB.GUID((byte[])dr["RID"])).ToString();
            pwEventDisp.DispositionDate = (DateTime)dr["DTE"];
            pwEventDisp.EventDesc = dr["EVNT_DESCRP"].ToString();
            pwEventDisp.EventCode = (int)dr["EVNT_ADDR"];
            pwEventDisp.EventTypeDesc = dr["ALTYP_DESC"].ToString();
            pwEventDisp.EventTypeID = (new BadManDB.GUID((byte[])dr["ALTYP_ID"])).ToString();
            pwEventDisp.HardwareID = dr["HARDWARE_ID"].ToString();
            pwEventDisp.HardwareType = (PwDeviceType.pwCategory)dr["HARDWARE_TYPE"];
            pwEventDisp.EventProcessingFlags = (int) dr["EVENTPROCESSINGFLGS"];

            // The GUID text is compared without BytesToString trimming, unlike the server
            // overload's switch on the same constants.
            BadManDB.GUID guid = new BadManDB.GUID((byte[])dr["DISP_ID"]);
            switch (guid.ToString())
            {
                case PwConstants.DISP_RCV:
                    pwEventDisp.AlarmState = pwAlarmState.pwReceive;
                    break;
                case PwConstants.DISP_WAIT:
                    pwEventDisp.AlarmState = pwAlarmState.pwStillUnackWait;
                    break;
                case PwConstants.DISP_ACK:
                    pwEventDisp.AlarmState = pwAlarmState.pwAck;
                    break;
                case PwConstants.DISP_CLEAR:
                    pwEventDisp.AlarmState = pwAlarmState.pwClear;
                    break;
                default:
                    break;
            }

            pwEventDisp.User = new PwUser();
            // A NULL UID leaves UserID unset. When it is present, it goes through BytesToString
            // and loses four characters, unlike the GUID-built IDs above.
            byte[] UID = dr["UID"] != DBNull.Value ? (byte[])dr["UID"] : null;
            if (UID != null)
                pwEventDisp.User.UserID = BytesToString(ref UID);
            pwEventDisp.User.Description = dr["USERNAME"].ToString();
            pwEventDisp.Workstation = new PwWorkstation();
            // WRKST_ID follows the same rule: NULL leaves WorkstationID unset, and a present value
            // is trimmed by BytesToString.
            byte[] WRKST_ID = dr["WRKST_ID"] != DBNull.Value ? (byte[])dr["WRKST_ID"] : null;
            if (WRKST_ID != null)
                pwEventDisp.Workstation.WorkstationID = BytesToString(ref WRKST_ID);
            pwEventDisp.Workstation.Description = dr["WRKST_NAME"].ToString();

            return pwEventDisp;
        }

        // Format web data model into server event disposition to pass to server to acknowledge event
        public static PWServerEventDisposition FormatServerEventDisp(PwEventDisposition pwEventDisp)
        {
            // This is the reverse mapping. pwEventDisp must be non-null, since it is dereferenced
            // at once, and each ID it fills becomes a fresh 20-byte, zero-padded array.
            PWServerEventDisposition serverEvent = new PWServerEventDisposition();
            BadManDB.GUID guid;
            if (!string.IsNullOrEmpty(pwEventDisp.EventID))
            {
                // The GUID is parsed back from the contract's ID string to recover its binary
                // form.
                guid = new BadManDB.GUID(pwEventDisp.EventID);
                // .NET api used by ProWatch ActivePortal that returns the byte array 
                // to web service does not like length going over 16, so trimming it for web service every time
                serverEvent.EventID = new byte[20];
                Array.Clear(serverEvent.EventID, 0, 20);

                // guid.Length bytes are copied: fewer than 20 leave trailing zero bytes, and more
                // than 20 would make Array.Copy throw ArgumentException.
                Array.Copy(guid.BinaryID, serverEvent.EventID, guid.Length);
            }
            // The disposition time is the moment of conversion, not a value taken from the
            // contract.
            serverEvent.EventDate = DateTime.Now;
            // Both code fields receive the same event code.
            serverEvent.TrxCode = pwEventDisp.EventCode;
            serverEvent.TransactionCode = pwEventDisp.EventCode;

            BadManDB.GUID dispBid = null;
            // Mirrors the DISP-to-state switches in the other overloads; a state with no case
            // leaves dispBid null, so DispID stays unset.
            switch (pwEventDisp.AlarmState)
            {
                case pwAlarmState.pwReceive:
                    dispBid = new BadManDB.GUID(PwConstants.DISP_RCV);
                    break;
                case pwAlarmState.pwStillUnackWait:
                    dispBid = new BadManDB.GUID(PwConstants.DISP_WAIT);
                    break;
                case pwAlarmState.pwAck:
                    dispBid = new BadManDB.GUID(PwConstants.DISP_ACK);
                    break;
                case pwAlarmState.pwClear:
                    dispBid = new BadManDB.GUID(PwConstants.DISP_CLEAR);
                    break;
                default:
                    // this is bad - can't determine disp state
                    break;
            }
            if (dispBid != null)
            {
                serverEvent.DispID = new byte[20];
                Array.Clear(serverEvent.DispID, 0, 20);
                Array.Copy(dispBid.BinaryID, serverEvent.DispID, dispBid.BinaryID.Length);
            }

            serverEvent.AlarmTypeDesc = pwEventDisp.EventTypeDesc;
            // An empty EventTypeID leaves AlarmTypeID unset; otherwise it gets the same 20-byte
            // padding as EventID.
            if (!string.IsNullOrEmpty(pwEventDisp.EventTypeID))
            {
                guid = new BadManDB.GUID(pwEventDisp.EventTypeID);
                serverEvent.AlarmTypeID = new byte[20];
                Array.Clear(serverEvent.AlarmTypeID, 0, 20);
                Array.Copy(guid.BinaryID, serverEvent.AlarmTypeID, guid.BinaryID.Length);
            }
            serverEvent.HardwareID = pwEventDisp.HardwareID;
            serverEvent.HardwareType = (int)pwEventDisp.HardwareType;
            serverEvent.EventProcessingFlags = pwEventDisp.EventProcessingFlags;

            byte[] UID = null;
            byte[] WrkstID = null;
            // Provides the connection used to resolve user and workstation names into binary IDs.
            BadManDB.DBConnection connection = Util.GetIntegratedDBConn();

            // UserID and UserName are set only when a name is present and GetUserId returns true
            // after filling UID by ref; otherwise both stay unset.
            if (pwEventDisp.User != null && !string.IsNullOrEmpty(pwEventDisp.User.Description) &&
                DravoVia.ProWatchAP.PWPortal.PWUser.GetUserId(connection, pwEventDisp.User.Description, ref UID))
                {
                    serverEvent.UserID = new byte[20];
                    Array.Clear(serverEvent.UserID, 0, 20);
                    Array.Copy(UID, serverEvent.UserID, UID.Length);
                    serverEvent.UserName = pwEventDisp.User.Description;
                }
                // The workstation lookup follows the same rule: the name must be non-empty and
                // GetWrkstId must succeed and fill WrkstID.
                if (pwEventDisp.Workstation != null && !string.IsNullOrEmpty(pwEventDisp.Workstation.Description) &&
                    DravoVia.ProWatchAP.PWPortal.Wrkst.GetWrkstId(connection, pwEventDisp.Workstation.Description, ref WrkstID))
                {
                    serverEvent.WorkstationID = new byte[20];
                    Array.Clear(serverEvent.WorkstationID, 0, 20);
                    Array.Copy(WrkstID, serverEvent.WorkstationID, WrkstID.Length);
                    serverEvent.WrkstName = pwEventDisp.Workstation.Description;
                }
                // Wait settings are copied whether or not the lookups succeeded.
                serverEvent.WaitIndefinitelyFlag = pwEventDisp.WaitIndefinitelyFlag;
                serverEvent.WaitTime = pwEventDisp.WaitTime;
            return serverEvent;
        }

        /// <summary>
        /// Decodes base64 text as UTF-8, so "SGk=" gives the bytes 0x48 0x69 and returns "Hi".
        /// Convert.FromBase64String throws on null or malformed input instead of returning "".
        /// </summary>
        public static string DecodeBase64String(string base64str)
        {
            string decodedString = "";
            byte[] cleanData = Convert.FromBase64String(base64str);
            if (cleanData != null)
                decodedString = System.Text.Encoding.UTF8.GetString(cleanData);
            return decodedString;
        }
    }
}

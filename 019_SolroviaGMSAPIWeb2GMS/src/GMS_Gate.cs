/*
 * Forwards web-side requests to the GMS server and turns its replies into result values; these
 * cover cards, access groups, key holders, staff, operator logon, RTU points, metrics, site maps
 * and system tasks. One shared GMS_Gate instance reads the GMS API Port setting from the server's
 * common INI file once, and that decides whether commands go over TCP or through the command
 * object's own file writer. Most public operations build a WebToGms command and pass it, sometimes
 * through a per-area helper, to ExecuteCommand. ExecuteCommand first needs GMSMonitor.Refresh to
 * succeed and then sends the command. In socket mode WriteToSocket sends the command as XML and
 * reads the reply until the peer stops sending or the read times out, then deserializes it. Each
 * caller turns a null response into its own failure value: a comms-failure code, null, zero, false
 * or a fixed text.
 */
#region using
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;
using System.Net.Sockets;

using System.IO;
using System.Xml.Serialization;
using Solrovia.Peripheral.Common;
using Solrovia.GMS_API;
using Solrovia.GMS_API.Data;
using Solrovia.GMS_API.Data.OperationResults;
using Solrovia.GMS_API.Operators;
using Solrovia.GMS_API.Util;
using Solrovia.GMS_API.Alarms;
using Solrovia.GMS_API.AccessControl;
using Solrovia.GMS_API.AccessControl.Cardholder;
using Solrovia.GMS_API.AccessControl.ReaderAccess;
using Solrovia.GMS_API.AccessControl.FloorAccess;
using Solrovia.GMS_API.RTU;
using Solrovia.GMS_API.Web2GMS;
using Solrovia.Data.SystemTaskRunApplication;
using System.Diagnostics;
using WEB_2_GMS_XSD;
#endregion

namespace Solrovia.GMS_API.Web2GMS
{
    /// <summary>
    /// The constructor is private, so the only way to get an instance is GetInstance. The
    /// socket-or-file choice made in the constructor then holds for the life of the process.
    /// </summary>
    public class GMS_Gate
    {
        /// <summary>
        /// Win32 INI reader from kernel32. It copies the value of key in section into the buffer,
        /// up to size characters, and returns how many characters it copied. With the empty default
        /// used here, 0 means the key was missing or blank.
        /// </summary>
        [DllImport("kernel32", CharSet = CharSet.Unicode)]
        private static extern int GetPrivateProfileString(string section, string key, string defaultValue, StringBuilder value, int size, string filePath);

        /// <summary>
        /// Lazily created shared instance; it is null until the first GetInstance call.
        /// </summary>
        private static GMS_Gate _instance = null;

        /// <summary>
        /// The instance is built on first use, and that is when the INI port setting is read. Later
        /// calls return the same object, so a port changed in the INI file is not seen by a process
        /// that is already running.
        /// </summary>
        public static GMS_Gate GetInstance()
        {
            if (_instance == null)
                _instance = new GMS_Gate();
            return _instance;
        }

        /// <summary>
        /// True only when the constructor found a valid port. Commands then travel over TCP instead
        /// of through WriteToFile.
        /// </summary>
        public Boolean bUsingSocket { get { return (_socketAvailable == (byte)eTwoStates.Active); } }

        /// <summary>
        /// TCP port on the active GMS server. It stays -1 unless the INI value parses. Only
        /// WriteToSocket reads it, and ExecuteCommand calls WriteToSocket only in socket mode.
        /// </summary>
        private int _portNumber = -1;
        /// <summary>
        /// Transport switch, stored as the byte value of eTwoStates. It is Undefined before the
        /// constructor runs, then Inactive (file mode) or Active (socket mode).
        /// </summary>
        private byte _socketAvailable = (byte)eTwoStates.Undefined;

        /// <summary>
        /// One serializer shared by every reply, because replies always deserialize as
        /// GmsToWebResponse. Request serializers are built per call, because each command type
        /// differs.
        /// </summary>
        XmlSerializer deSerializer = new XmlSerializer(typeof(GmsToWebResponse));

        private GMS_Gate()
        {
            // File mode is the default; only a readable, valid port below switches to sockets.
            _socketAvailable = (byte)eTwoStates.Inactive;
#pragma warning disable 0168
            // The INI path is built from the active server's share path as it stands when the
            // instance is created.
            string sFile = GMSMonitor.GetInstance().ActiveServerSharePath + @"\Customer\Updatable\GMS32_common.ini";
            StringBuilder sbCardBadgeLength = new StringBuilder(10);
            // Reads at most 10 characters, which is enough for any UInt16 port text; i is the
            // number of characters copied.
            int i = GetPrivateProfileString("SYSTEM PARAMETERS", "GMS API Port", "", sbCardBadgeLength, 10, sFile);
            ushort port;
            // Both checks must pass. A missing key gives i == 0, and TryParse rejects text that is
            // not a number or lies outside 0 to 65535. Example: "5000" sets port 5000 and Active;
            // "70000" or "abc" leaves Inactive with _portNumber at -1.
            if ((i > 0) && (UInt16.TryParse(sbCardBadgeLength.ToString(), out port)))
            {
                _portNumber = port;
                _socketAvailable = (byte)eTwoStates.Active;
            }
#pragma warning restore 0168
        }

        /// <summary>
        /// Sends one command over a new TCP connection to the active server and returns the parsed
        /// reply. It returns null if the connection, the send or the parse fails. Every exception
        /// is caught and traced, never rethrown.
        /// </summary>
        public GmsToWebResponse WriteToSocket(WebToGms_Command cmd)
        {
            // Stays null unless bytes arrive and deserialize; ExecuteCommand checks for exactly
            // this null.
            GmsToWebResponse _rsp = null;

            var clientSocket = new TcpClient();
            // Gathers the received bytes across all reads, since the length of the reply is not
            // known in advance.
            List<byte> fragments = new List<byte>();
            int iBytesRead = 0;
            try
            {
                // The host is taken from GMSMonitor at call time, so each command goes to
                // whichever server is active at that moment.
                clientSocket.Connect(GMSMonitor.GetInstance().ActiveServerHostName, _portNumber);

                if (clientSocket.Connected)
                {
                    using (NetworkStream stream = clientSocket.GetStream())
                    {
                        // The serializer is built from the runtime type of cmd.Command, so each
                        // concrete command writes its own XML elements.
                        XmlSerializer rs = new XmlSerializer(cmd.Command.GetType());
                        MemoryStream sw = new MemoryStream();
                        rs.Serialize(sw, cmd.Command);

                        // A single zero byte is appended after the XML and is sent with it as the
                        // last byte of the request.
                        sw.WriteByte((byte)0);

                        string s = Encoding.UTF8.GetString(sw.ToArray());
                        // Writes the whole buffer in one call; sw.Length includes the appended
                        // zero byte.
                        stream.Write(sw.ToArray(), 0, (int)sw.Length);
                        // Timeout is in seconds, so a value of 30 becomes 30000 ms. ReadTimeout
                        // applies to each Read call separately, so a reply that keeps arriving in
                        // small pieces can take longer than this in total.
                        long cmdTimeout = cmd.ResponseObject.Timeout * 1000;
                        stream.ReadTimeout = (int)cmdTimeout;

                        // The elapsed time only decides whether the IOException path below writes
                        // its no-response trace.
                        var stopwatch = new Stopwatch();
                        stopwatch.Start();

                        // read the 'response' from the GMS Port Module
                        // I must read the whole response from the GMS Port Module because I don't know its length
                        while (true)
                        {
                            byte[] recData = new byte[1024];
                            iBytesRead = 0;
                            try
                            {
                                // Blocks until data arrives, the peer closes its side (returns 0)
                                // or ReadTimeout expires (IOException).
                                iBytesRead = stream.Read(recData, 0, 1024);
                            }
                            catch (System.IO.IOException) // timed out
                            {
                                // After an IOException iBytesRead is still 0, so the check below
                                // ends the loop however much time has passed. The trace is written
                                // only if the full timeout has elapsed.
                                stopwatch.Stop();
                                if (stopwatch.ElapsedMilliseconds >= cmdTimeout)
                                {
                                    System.Diagnostics.Trace.WriteLine("WriteToSocket: No response received for command " + cmd.Command.operationType.ToString() + " " + cmd.Command.GetType() + " after " + cmdTimeout + "ms");
                                }
                            }
                            catch (Exception)
                            {
                                // Any other read error also ends the reading; bytes already
                                // collected are still parsed.
                                break;
                            }

                            // A count of zero means the server closed its side, and that is how
                            // the end of the reply is detected.
                            if (iBytesRead <= 0)
                                break;

                            // Copies only the bytes actually read, since recData is always 1024
                            // long.
                            byte[] b = new byte[iBytesRead];
                            Array.Copy(recData, b, iBytesRead);
                            fragments.AddRange(b);
                        }
                        // Nothing is parsed when no bytes arrived, so _rsp stays null. If the
                        // bytes are not valid XML for the response type, Deserialize throws and
                        // the outer catch returns null.
                        if (fragments.Count > 0)
                        {
                            _rsp = (GmsToWebResponse)deSerializer.Deserialize(new MemoryStream(fragments.ToArray(), 0, fragments.Count));
                        }
                    }
                    clientSocket.Close();
                }
                else
                {
                    System.Diagnostics.Trace.WriteLine("clientSocket.Connected == NULL");
                }

            }
            catch (SocketException e)
            {
                // A refused or reset connection ends up here; the message is traced and null is
                // returned.
                System.Diagnostics.Trace.WriteLine(e.Message);
            }
            catch (Exception e)
            {
                // Serialization and deserialization errors end up here and also give null.
                System.Diagnostics.Trace.WriteLine(e.Message);
            }
            return _rsp;
        }

        /// <summary>
        /// Shared path for card commands. A null response becomes CardOperationDBCommsfailure;
        /// otherwise the reply is cast to the card response type and its result is returned.
        /// </summary>
        private eCardOperationResult ExecuteCardCommand(WebToGms_Command cmd)
        {
            Gms2WebResponse resp = ExecuteCommand(cmd);
            if (resp == null)
                return eCardOperationResult.CardOperationDBCommsfailure;
            else
                return ((Gms2WebResponse_CardCmd)resp).GetOperationResult();
        }

        #region Access Control Commands

        #region Card Commands

        public eCardOperationResult AddCardInfo(CardUniqueID cardId, AccessCard.CardInfo newInfo, SourceOfAction soa)
        {
            return eCardOperationResult.Success;
        }

        public eCardholderOperationResult AddCardholder(CardholderID holderId, CardholderInfo newInfo, SourceOfAction soa)
        {
            return eCardholderOperationResult.Success;
        }

        public eCardOperationResult AddNewCard(AccessCard.CardInfo newCardInfo, CardholderInfo newCardholderInfo, SourceOfAction soa, bool bAccessLevelChanged)
        {
            // Card and cardholder details are sent together in one add command; ExecuteCardCommand
            // maps the reply.
            return ExecuteCardCommand(new WebToGms_AddCardCommand(soa.OperatorID, soa.WorkstationID, newCardInfo, newCardholderInfo, bAccessLevelChanged));
        }

        public eCardOperationResult AddTemporaryCard(CardUniqueID masterCard, AccessCard.CardInfo tempCard, CardholderInfo cardholderInfo, SourceOfAction soa)
        {
            // Links the temporary card to its master, then sends it as a normal add with the
            // access-changed flag false.
            tempCard.MasterCardID = masterCard;
            return ExecuteCardCommand(new WebToGms_AddCardCommand(soa.OperatorID, soa.WorkstationID, tempCard, cardholderInfo, false));
        }

        public eCardOperationResult DeleteCard(AccessCard.CardInfo cardInfo, SourceOfAction soa)
        {
            return ExecuteCardCommand(new WebToGms_DeleteCardCommand(soa.OperatorID, soa.WorkstationID, cardInfo));
        }

        public eCardholderOperationResult DeleteCardholder(CardholderID holderId, SourceOfAction soa)
        {
            return eCardholderOperationResult.Success;
        }

        /// <summary>
        /// Only some callers need to pass in the boolean values of whether the card's access level and card info have altered.
        /// </summary>
        public eCardOperationResult ChangeCardInfo(SourceOfAction soa, AccessCard.CardInfo updatedInfo, CardholderInfo cardholderInfo, bool bCardAccessChanged, bool bCardInfoChanged)
        {
            // The final false marks this as a card change. ChangeCardholder sends the same command
            // type with true and with both change flags false.
            return ExecuteCardCommand(new WebToGms_ModifyCardCommand(soa.OperatorID, soa.WorkstationID, updatedInfo, cardholderInfo, bCardAccessChanged, bCardInfoChanged, false));
        }

        public eCardholderOperationResult ChangeCardholder(CardholderID cardholderId, CardholderInfo updatedInfo, AccessCard.CardInfo cardInfo, SourceOfAction soa)
        {
            // The card result is cast to the cardholder enum by its underlying number, so the
            // value reported depends on how the two enums are numbered.
            return (eCardholderOperationResult)ExecuteCardCommand(new WebToGms_ModifyCardCommand(soa.OperatorID, soa.WorkstationID, cardInfo, updatedInfo, false, false, true));
        }

        public eCardOperationResult ReturnTemporaryCard(AccessCard.CardInfo cardInfo, SourceOfAction soa)
        {
            // Returning a temporary card sends the same delete command as DeleteCard.
            return ExecuteCardCommand(new WebToGms_DeleteCardCommand(soa.OperatorID, soa.WorkstationID, cardInfo));
        }

        public eCardOperationResult ReplaceCard(CardUniqueID replacedCard, AccessCard.CardInfo newCardInfo, CardholderInfo newCardholderInfo, SourceOfAction soa)
        {
            // The old card ID and the new card and cardholder details travel together in one
            // replace command.
            return ExecuteCardCommand(new WebToGms_ReplaceCardCommand(soa.OperatorID, soa.WorkstationID, replacedCard, newCardInfo, newCardholderInfo));
        }

        public eCardOperationResult DownloadCardIntoSingleRTU(CardUniqueID cardId, ushort rtuNo, SourceOfAction soa)
        {
            // rtuNo picks the single RTU that is to receive the card.
            return ExecuteCardCommand(new WebToGms_DownloadCardIntoSingleRTUCommand(soa.OperatorID, soa.WorkstationID, cardId, rtuNo));
        }

        public eCardOperationResult SetCardholderPhoto(CardholderID chID, byte[] photoData, SourceOfAction soa)
        {
            // Photo and signature bytes are forwarded as given; only the server's reply decides
            // the result.
            return ExecuteCardCommand(new WebToGms_AddPhotoCommand(soa.OperatorID, soa.WorkstationID, chID, photoData));
        }

        public eCardOperationResult SetCardholderSignature(CardholderID chID, byte[] signatureData, SourceOfAction soa)
        {
            return ExecuteCardCommand(new WebToGms_AddSignatureCommand(soa.OperatorID, soa.WorkstationID, chID, signatureData));
        }

        #endregion Card Commands

        #region Gag & Grg & Fag Commands

        public eGagOperationResult AddNewGAG(ref GAG_With_StandAloneReaders aGAG, SourceOfAction soa)
        {
            // Cleared so the server allocates the ID. If the result is not Success the ID stays 0,
            // and the negative check below cannot match.
            aGAG.ID = 0;    // will be allocated later
            Gms2WebResponse_GagCmd resp = (Gms2WebResponse_GagCmd)ExecuteCommand(new WebToGms_AddGagCommand(soa.OperatorID, soa.WorkstationID, aGAG));
            if (resp == null)
                return eGagOperationResult.GagOperationFailedCommsFailure;
            else if (resp.GetOperationResult() == eGagOperationResult.Success)
                aGAG.ID = resp.GagID;
            // A negative ID from the server means the access ID is already in use. Example: GagID
            // -12 leaves aGAG.ID at 12 and returns GagAccessIDInUse. Any other case returns
            // resp.ResultCode.
            if (aGAG.ID < 0)
            {
                aGAG.ID = -aGAG.ID;
                return eGagOperationResult.GagAccessIDInUse;
            }
            else
                return resp.ResultCode;
        }

        public eGagOperationResult ModifyGAG(GAG_With_StandAloneReaders aGAG, SourceOfAction soa, ref int gagID)
        {
            Gms2WebResponse_GagCmd resp = (Gms2WebResponse_GagCmd)ExecuteCommand(new WebToGms_AddGagCommand(soa.OperatorID, soa.WorkstationID, aGAG));
            if (resp == null)
                return eGagOperationResult.GagOperationFailedCommsFailure;
            else
            {
                // On Success, gagID takes the server's GagID. On any other result it falls back to
                // the ID already in aGAG. On a comms failure gagID is left untouched.
                eGagOperationResult rc = resp.GetOperationResult();
                if (rc == eGagOperationResult.Success)
                    gagID = resp.GagID;
                else
                    gagID = aGAG.ID;

                return rc;
            }
        }

        public eGrgOperationResult AddNewGRG(ref GRG aGRG, SourceOfAction soa)
        {
            // Same scheme as AddNewGAG: the ID is cleared, filled from GrgID on Success, and a
            // negative value is flipped and reported as GrgAccessIDInUse.
            aGRG.ID = 0;    // will be allocated later
            Gms2WebResponse_GrgCmd resp = (Gms2WebResponse_GrgCmd)ExecuteCommand(new WebToGms_AddGrgCommand(soa.OperatorID, soa.WorkstationID, aGRG));
            if (resp == null)
                return eGrgOperationResult.GrgOperationFailedCommsFailure;
            else if (resp.GetOperationResult() == eGrgOperationResult.Success)
                aGRG.ID = resp.GrgID;
            if (aGRG.ID < 0)
            {
                aGRG.ID = -aGRG.ID;
                return eGrgOperationResult.GrgAccessIDInUse;
            }
            else
                return resp.ResultCode;
        }

        public eGrgOperationResult ModifyGRG(GRG aGRG, SourceOfAction soa, ref int grgID)
        {
            // Same result and ID rules as ModifyGAG. aGRG is passed by value here, while the
            // overload below takes it by ref.
            Gms2WebResponse_GrgCmd resp = (Gms2WebResponse_GrgCmd)ExecuteCommand(new WebToGms_AddGrgCommand(soa.OperatorID, soa.WorkstationID, aGRG));
            if (resp == null)
                return eGrgOperationResult.GrgOperationFailedCommsFailure;
            else
            {
                eGrgOperationResult rc = resp.GetOperationResult();
                if (rc == eGrgOperationResult.Success)
                    grgID = resp.GrgID;
                else
                    grgID = aGRG.ID;

                return rc;
            }
        }

        public eFagOperationResult AddNewFAG(ref FAG aFAG, SourceOfAction soa)
        {
            // Unlike the GAG and GRG adds, the ID is not cleared first. It is overwritten only on
            // Success, and no negative-ID check is made.
            Gms2WebResponse_FagCmd resp = (Gms2WebResponse_FagCmd)ExecuteCommand(new WebToGms_AddFagCommand(soa.OperatorID, soa.WorkstationID, aFAG));
            if (resp == null)
                return eFagOperationResult.FagOperationFailedCommsFailure;
            else
            {
                if (resp.GetOperationResult() == eFagOperationResult.Success)
                    aFAG.ID = resp.FagID;
                return resp.ResultCode;
            }
        }

        public eGrgOperationResult ModifyGRG(ref GRG aGRG, SourceOfAction soa, ref int grgID)
        {
            // Same logic as the other ModifyGRG overload, with the null test written the other way
            // round.
            Gms2WebResponse_GrgCmd resp = (Gms2WebResponse_GrgCmd)ExecuteCommand(new WebToGms_AddGrgCommand(soa.OperatorID, soa.WorkstationID, aGRG));
            if (resp != null)
            {
                eGrgOperationResult rc = resp.GetOperationResult();
                if (rc == eGrgOperationResult.Success)
                    grgID = resp.GrgID;
                else
                    grgID = aGRG.ID;

                return rc;
            }
            else
                return eGrgOperationResult.GrgOperationFailedCommsFailure;
        }

        public bool DeleteGAG(Passport aGAG, SourceOfAction soa)
        {
            return true;
        }

        public bool DeleteGRG(Passport aGRG, SourceOfAction soa)
        {
            return true;
        }

        public eFagOperationResult DeleteFAG(Passport aFAG, SourceOfAction soa)
        {
            return eFagOperationResult.Success;
        }
        #endregion
        #endregion

        public void RegisterOperatorLogout(int operatorID, int locationID)
        {
            WebToGms_LogoutCommand cmd = new WebToGms_LogoutCommand(operatorID, locationID);
            // The reply is ignored, so the method returns whether or not the logout reached the
            // server.
            ExecuteCommand(cmd);
        }

        public tLoginResult LogOnOperator(string loginName, string pwd, int locationId, out int operatorIndex, bool bDenyIfLogged)
        {
            // Only a plain Success sets operatorIndex. Every other outcome, including
            // SuccessSecondLogon, leaves it at -1. A null response and any result not listed both
            // give LoginUnknownFailure.
            operatorIndex = -1;
            Gms2WebResponse_RequestLogonCmd resp = (Gms2WebResponse_RequestLogonCmd)ExecuteCommand(new WebToGms_RequestLogonCommand(loginName, pwd, locationId, bDenyIfLogged));
            if (resp == null)
                return tLoginResult.LoginUnknownFailure;
            tLoginResult logonResult;
            switch (resp.GetOperationResult())
            {
                case eLogonOperationResult.SuccessSecondLogon:
                    logonResult = tLoginResult.LoginSuccessSecondLogon;
                    break;
                case eLogonOperationResult.FailureCommsFailure:
                    logonResult = tLoginResult.LoginUnknownFailure;
                    break;
                case eLogonOperationResult.AlreadyLoggedOn:
                    logonResult = tLoginResult.AlreadyLoggedOn;
                    break;
                case eLogonOperationResult.Success:
                    operatorIndex = resp.OperatorIndex;
                    logonResult = tLoginResult.LoginSuccess;
                    break;
                default:
                    logonResult = tLoginResult.LoginUnknownFailure;
                    break;
            }
            return logonResult;
        }

        #region Key holder Commands

        public KeyHolderInfo GetKeyHolderInfo(KeyHolderUniqueID keyHolderId)
        {
            // Sent with operator 0 and an empty workstation. Null comes back both for a comms
            // failure and for any non-Success result, so callers cannot tell the two apart.
            Gms2WebResponse_KeyHolderCmd resp = (Gms2WebResponse_KeyHolderCmd)ExecuteCommand(new WebToGms_GetKeyHolderInfoCommand(0, "", keyHolderId));
            if (resp == null)
                return null;
            else
                return resp.GetOperationResult() == eKeyHolderOperationResult.Success ? resp.KeyHolderInfo : null;
        }

        public eKeyHolderOperationResult DeleteKeyHolder(KeyHolderUniqueID keyHolderId, SourceOfAction soa)
        {
            // A null response is reported as KeyHolderOperationFailedCommsFailure; otherwise the
            // server's result is passed through. ModifyKeyHolder follows the same rule.
            Gms2WebResponse_KeyHolderCmd resp = (Gms2WebResponse_KeyHolderCmd)ExecuteCommand(new WebToGms_DeleteKeyHolderCommand(soa.OperatorID, soa.WorkstationID, keyHolderId));
            if (resp == null)
                return eKeyHolderOperationResult.KeyHolderOperationFailedCommsFailure;
            else
                return resp.GetOperationResult();
        }

        public eKeyHolderOperationResult ModifyKeyHolder(KeyHolderInfo keyHolderInfo, SourceOfAction soa)
        {
            Gms2WebResponse_KeyHolderCmd resp = (Gms2WebResponse_KeyHolderCmd)ExecuteCommand(new WebToGms_ModifyKeyHolderCommand(soa.OperatorID, soa.WorkstationID, keyHolderInfo));
            if (resp == null)
                return eKeyHolderOperationResult.KeyHolderOperationFailedCommsFailure;
            else
                return resp.GetOperationResult();
        }

        #endregion Key holder Commands

        #region Staff Commands

        public ushort AddStaffMember(StaffInfo staffInfo, SourceOfAction soa)
        {
            // Returns the new staff ID. It returns 0 both for a comms failure and for a rejected
            // add, so callers must treat 0 as failure.
            Gms2WebResponse_StaffCmd resp = (Gms2WebResponse_StaffCmd)ExecuteCommand(new WebToGms_AddStaffMemberCommand(soa.OperatorID, soa.WorkstationID, staffInfo));
            if (resp == null)
                return 0;
            else
                return resp.GetOperationResult() == eStaffOperationResult.Success ? resp.StaffID : (ushort)0;
        }

        public eStaffOperationResult ModifyStaffMember(StaffInfo staffInfo, SourceOfAction soa)
        {
            Gms2WebResponse_StaffCmd resp = (Gms2WebResponse_StaffCmd)ExecuteCommand(new WebToGms_ModifyStaffMemberCommand(soa.OperatorID, soa.WorkstationID, staffInfo));
            if (resp == null)
                return eStaffOperationResult.StaffOperationFailedCommsFailure;
            else
                return resp.GetOperationResult();
        }

        public StaffUsedIn StaffMemberUsed(ushort staffID)
        {
            // Asks where the staff member is used, with no operator source. Returns null on a
            // comms failure or a non-Success reply.
            Gms2WebResponse_StaffCmd resp = (Gms2WebResponse_StaffCmd)ExecuteCommand(new WebToGms_StaffMemberUsedCommand(0, "", staffID));
            if (resp == null)
                return null;
            else
                return resp.GetOperationResult() == eStaffOperationResult.Success ? resp.StaffUsedIn : null;
        }

        public eStaffOperationResult DeleteStaffMember(ushort staffID, bool bDeleteWhereUsed, SourceOfAction soa)
        {
            // bDeleteWhereUsed is forwarded unchanged inside the delete command.
            Gms2WebResponse_StaffCmd resp = (Gms2WebResponse_StaffCmd)ExecuteCommand(new WebToGms_DeleteStaffMemberCommand(soa.OperatorID, soa.WorkstationID, staffID, bDeleteWhereUsed));
            if (resp == null)
                return eStaffOperationResult.StaffOperationFailedCommsFailure;
            else
                return resp.GetOperationResult();
        }

        #endregion Staff Commands

        #region RTU Commands

        eRTUOperationResult ExecuteRtuCommand(WebToGms_Command cmd)
        {
            // Common RTU path. A null response is reported as RTUOperationFailedModemFailure;
            // otherwise the reply is read as an RTU point response.
            Gms2WebResponse resp = (Gms2WebResponse_RTUPointCmd)ExecuteCommand(cmd);
            if (resp == null)
                return eRTUOperationResult.RTUOperationFailedModemFailure;
            else
                return ((Gms2WebResponse_RTUPointCmd)resp).GetOperationResult();
        }

        ePointState GetPointStatus(WebToGms_Command cmd)
        {
            // A comms failure and a non-Success reply both give LineStatusUnknown; only Success
            // returns the reported State.
            Gms2WebResponse_RTUPointCmd resp = (Gms2WebResponse_RTUPointCmd)ExecuteCommand(cmd);
            if (resp == null)
                return ePointState.LineStatusUnknown;
            else
                return resp.GetOperationResult() == eRTUOperationResult.Success ? resp.State : ePointState.LineStatusUnknown;
        }

        #region ReadState

        public ePointState GetInputStatus(PointID Point, SourceOfAction soa)
        {
            return GetPointStatus(new WebToGms_GetInputStatusCommand(soa.OperatorID, soa.WorkstationID, Point));
        }

        public ePointState GetOutputStatus(PointID Point, SourceOfAction soa)
        {
            return GetPointStatus(new WebToGms_GetOutputStatusCommand(soa.OperatorID, soa.WorkstationID, Point));
        }

        public PointStatus GetReaderStatus(PointID Point, SourceOfAction soa)
        {
            // Three outcomes: null on a comms failure, a default PointStatus on a non-Success
            // reply, and State plus Alarm on Success.
            Gms2WebResponse_RTUPointCmd resp = (Gms2WebResponse_RTUPointCmd)ExecuteCommand(new WebToGms_GetReaderStatusCommand(soa.OperatorID, soa.WorkstationID, Point));
            if (resp == null)
                return null;
            else
                return resp.GetOperationResult() == eRTUOperationResult.Success ? new PointStatus(resp.State, resp.Alarm) : new PointStatus();
        }

        #endregion ReadState

        #region legacy

        public eRTUOperationResult ResetInput(PointID Point, SourceOfAction soa)
        {
            // Each method in this group wraps one point command, with Duration where the command
            // takes one, and relies on ExecuteRtuCommand to map a comms failure.
            eRTUOperationResult? res = ExecuteRtuCommand(new WebToGms_ResetInputCommand(soa.OperatorID, soa.WorkstationID, Point));
            return res ?? eRTUOperationResult.RTUOperationFailedModemFailure;
        }

        public eRTUOperationResult DeisolateInput(PointID Point, int Duration, SourceOfAction soa)
        {
            eRTUOperationResult? res = ExecuteRtuCommand(new WebToGms_DeisolateInputCommand(soa.OperatorID, soa.WorkstationID, Point, Duration));
            return res ?? eRTUOperationResult.RTUOperationFailedModemFailure;
        }

        public eRTUOperationResult IsolateInput(PointID Point, int Duration, SourceOfAction soa)
        {
            eRTUOperationResult? res = ExecuteRtuCommand(new WebToGms_IsolateInputCommand(soa.OperatorID, soa.WorkstationID, Point, Duration));
            return res ?? eRTUOperationResult.RTUOperationFailedModemFailure;
        }

        public eRTUOperationResult UnSoakInput(PointID Point, SourceOfAction soa)
        {
            eRTUOperationResult? res = ExecuteRtuCommand(new WebToGms_UnSoakInputCommand(soa.OperatorID, soa.WorkstationID, Point));
            return res ?? eRTUOperationResult.RTUOperationFailedModemFailure;
        }

        public eRTUOperationResult SoakInput(PointID Point, int Duration, SourceOfAction soa)
        {
            eRTUOperationResult? res = ExecuteRtuCommand(new WebToGms_SoakInputCommand(soa.OperatorID, soa.WorkstationID, Point, Duration));
            return res ?? eRTUOperationResult.RTUOperationFailedModemFailure;
        }

        public eRTUOperationResult SetOutput(PointID Point, int Duration, SourceOfAction soa)
        {
            eRTUOperationResult? res = ExecuteRtuCommand(new WebToGms_SetOutputCommand(soa.OperatorID, soa.WorkstationID, Point, Duration));
            return res ?? eRTUOperationResult.RTUOperationFailedModemFailure;
        }

        public eRTUOperationResult ClearOutput(PointID Point, int Duration, SourceOfAction soa)
        {
            eRTUOperationResult? res = ExecuteRtuCommand(new WebToGms_ClearOutputCommand(soa.OperatorID, soa.WorkstationID, Point, Duration));
            return res ?? eRTUOperationResult.RTUOperationFailedModemFailure;
        }

        public eRTUOperationResult DeisolateOutput(PointID Point, SourceOfAction soa)
        {
            eRTUOperationResult? res = ExecuteRtuCommand(new WebToGms_DeisolateOutputCommand(soa.OperatorID, soa.WorkstationID, Point));
            return res ?? eRTUOperationResult.RTUOperationFailedModemFailure;
        }

        public eRTUOperationResult IsolateOutput(PointID Point, SourceOfAction soa)
        {
            eRTUOperationResult? res = ExecuteRtuCommand(new WebToGms_IsolateOutputCommand(soa.OperatorID, soa.WorkstationID, Point));
            return res ?? eRTUOperationResult.RTUOperationFailedModemFailure;
        }

        public eRTUOperationResult AccessReader(PointID Point, int Duration, SourceOfAction soa)
        {
            eRTUOperationResult? res = ExecuteRtuCommand(new WebToGms_AccessReaderCommand(soa.OperatorID, soa.WorkstationID, Point, Duration));
            return res ?? eRTUOperationResult.RTUOperationFailedModemFailure;
        }

        public eRTUOperationResult RestoreReader(PointID Point, int Duration, SourceOfAction soa)
        {
            eRTUOperationResult? res = ExecuteRtuCommand(new WebToGms_RestoreReaderCommand(soa.OperatorID, soa.WorkstationID, Point, Duration));
            return res ?? eRTUOperationResult.RTUOperationFailedModemFailure;
        }

        public eRTUOperationResult LockReader(PointID Point, int Duration, SourceOfAction soa)
        {
            eRTUOperationResult? res = ExecuteRtuCommand(new WebToGms_LockReaderCommand(soa.OperatorID, soa.WorkstationID, Point, Duration));
            return res ?? eRTUOperationResult.RTUOperationFailedModemFailure;
        }

        public eRTUOperationResult UnlockReader(PointID Point, int Duration, SourceOfAction soa)
        {
            eRTUOperationResult? res = ExecuteRtuCommand(new WebToGms_UnlockReaderCommand(soa.OperatorID, soa.WorkstationID, Point, Duration));
            return res ?? eRTUOperationResult.RTUOperationFailedModemFailure;
        }

        #endregion legacy

        public eRTUOperationResult IssueCommand(int siteID, byte functionCode, byte[] commandData, SourceOfAction soa)
        {
            // siteID is cast to uint, so in the default unchecked context a negative value wraps
            // around; for example -1 becomes 4294967295. functionCode and commandData pass through
            // unchanged.
            eRTUOperationResult? res = ExecuteRtuCommand(new WebToGms_RTUCommand(soa.OperatorID, soa.WorkstationID, (uint)siteID, functionCode, commandData));
            return res ?? eRTUOperationResult.RTUOperationFailedModemFailure;
        }

        #endregion RTU Commands

        #region Site Maps

        /// <summary>
        /// Get the current SiteMap mode for a particular site/area. call from GMS after GmsMetricsCommand( "DedicatedPointName", pointID.ToDelimitedString() )
        /// </summary>
        public string GetSiteMode(ushort siteID, byte areaNo)
        {
            // Sent without an operator source. "undefined" is returned both for a comms failure
            // and for a non-Success reply.
            Gms2WebResponse_SiteModeRequestCmd resp = (Gms2WebResponse_SiteModeRequestCmd)ExecuteCommand(new WebToGms_GetSiteModeCommand(0, "", siteID, areaNo));
            if (resp == null)
                return "undefined";
            else
                return resp.GetOperationResult() == eSiteModeRequestResult.Success ? resp.Mode : "undefined";
        }

        #endregion Site maps

        #region Mettrics

        /// <summary>
        /// Get the current value of an internal GMS system variable. E.G. gms_22_GetMetrics( 'IsolateCount', '' );
        /// </summary>
        public string GetMetrics(string name, string ID)
        {
            // "***UNKNOWN***" is returned both for a comms failure and for a lookup the server did
            // not report as Success.
            Gms2WebResponse_GmsMetricsCmd resp = (Gms2WebResponse_GmsMetricsCmd)ExecuteCommand(new WebToGms_GmsMetricsCommand(name, ID));
            if (resp == null)
                return "***UNKNOWN***";
            else
                return resp.GetOperationResult() == eGmsMetricsRequestResult.Success ? resp.Value : "***UNKNOWN***";
        }

        /// <summary>
        /// Set the current value of an internal GMS system variable.
        /// </summary>
        public bool SetMetrics(string name, string ID, string value)
        {
            // Uses the same command type as GetMetrics with a value added; returns true only on a
            // Success reply.
            Gms2WebResponse_GmsMetricsCmd resp = (Gms2WebResponse_GmsMetricsCmd)ExecuteCommand(new WebToGms_GmsMetricsCommand(name, ID, value));
            if (resp == null)
                return false;
            else
                return resp.GetOperationResult() == eGmsMetricsRequestResult.Success;
        }

        #endregion Metrics

        #region SiteMap Commands

        public bool ExecuteSiteMapShortcutCmd(ushort siteId, byte areaId, string shortcutName, SourceOfAction soa)
        {
            // The shortcut, no-action, system-task and run-application commands all read the
            // generic common result and count only Sucessful as true.
            Gms2WebResponse resp = ExecuteCommand(new WebToGms_ExecShortcutCommandCmd(soa.OperatorID, soa.WorkstationID, siteId, areaId, shortcutName));
            if (resp == null)
                return false;
            else
                return resp.GetCommonOperationResult() == eCommonOperationResult.Sucessful;
        }

        public bool NoActionEvent(UInt32 eventId, SourceOfAction soa)
        {
            Gms2WebResponse resp = ExecuteCommand(new WebToGms_NoActionEventCmd(soa.OperatorID, soa.WorkstationID, eventId));
            if (resp == null)
                return false;
            else
                return resp.GetCommonOperationResult() == eCommonOperationResult.Sucessful;
        }

        #endregion SiteMap Commands

        #region Application related Commands

        public bool ExecuteSystemTask(string sysTaskName, SourceOfAction soa)
        {
            Gms2WebResponse resp = ExecuteCommand(new WebToGms_ExecSystemTaskCmd(soa.OperatorID, soa.WorkstationID, sysTaskName));
            if (resp == null)
                return false;
            else
                return resp.GetCommonOperationResult() == eCommonOperationResult.Sucessful;
        }

        /// <summary>
        /// Central send step for every command method. GMSMonitor.Refresh must return true first;
        /// if it returns false or throws, Result is cleared and null is returned without sending
        /// anything.
        /// </summary>
        private Gms2WebResponse ExecuteCommand(WebToGms_Command cmd)
        {
            try
            {
                if (!GMSMonitor.GetInstance().Refresh())
                {
                    cmd.ResponseObject.Result = null;
                    return null;
                }
            }
            catch (Exception)
            {
                cmd.ResponseObject.Result = null;
                return null;
            }

            // In socket mode no reply (WriteToSocket gave null) returns null, as the Refresh
            // checks above do, so each command reports its comms failure.
            if (_socketAvailable == (byte)eTwoStates.Active)
            {
                // The reply is stored as the response object's Result before the null test; the
                // callers then cast the object returned below to their own response type.
                if ((cmd.ResponseObject.Result = WriteToSocket(cmd)) == null)
                    return null;
            }
            else
            {
                // In file mode the command writes itself out through WriteToFile. No null check
                // follows, so the response object is returned as it stands after that call.
                cmd.WriteToFile();
            }

            return cmd.ResponseObject;

        }

        #endregion Application related Commands

        public bool CreateSystemTaskRunApplication(SysTaskRunApp taskDef, SourceOfAction soa)
        {
            // taskDef is sent as a system-task run-application definition; the method returns true
            // only on a Sucessful common result.
            Gms2WebResponse resp = ExecuteCommand(new WebToGms_SysTaskRunAppCommand(soa.OperatorID, soa.WorkstationID, taskDef));
            if (resp == null)
                return false;
            else
                return resp.GetCommonOperationResult() == eCommonOperationResult.Sucessful;

        }
    }
}

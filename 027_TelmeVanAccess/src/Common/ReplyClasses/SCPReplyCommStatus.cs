/*
 * Parses a communication status reply from the reply-data buffer into a status code, an error
 * code, a channel id, and current and previous primary and alternate comm values. The byte
 * constructor reads these at fixed offsets in the machine's byte order and rethrows any failure
 * after tracing it. RetrieveStatuses turns the two current comm values into an online or offline
 * text for display, and Description prints every field.
 */
using System;
using System.ComponentModel;
using System.Data.SqlClient;
using TelmeVan;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses
{
    [Serializable]
    public class SCPReplyCommStatus : SCPReplyStatusReportBase
    {
        private MercurySCPComm _status;
        private MercurySCPCommErr _errorCode;
        private short _channelId;
        private short _currentPrimaryComm;
        private short _previousPrimaryComm;
        private short _currentAlternateComm;
        private short _previousAlternateComm;

        /// <summary>
        /// Layout: two 32-bit enums at bytes 0 and 4, then five 16-bit values at bytes 8, 10, 12,
        /// 14 and 16, for 18 bytes in all. The offsets chain, so changing one field's size moves
        /// every later field.
        /// </summary>
        private const int INDEX_STATUS = 0;
        private const int INDEX_ERROR_CODE = INDEX_STATUS + 4;
        private const int INDEX_CHANNELID = INDEX_ERROR_CODE + 4;
        private const int INDEX_CUR_PRIMARY = INDEX_CHANNELID + 2;
        private const int INDEX_PREV_PRIMARY = INDEX_CUR_PRIMARY + 2;
        private const int INDEX_CUR_ALTERNATE = INDEX_PREV_PRIMARY + 2;
        private const int INDEX_PREV_ALTERNATE = INDEX_CUR_ALTERNATE + 2;

        #region Properties

        [Localizable(false)]
        public override string Description
        {
            get
            {
                // Status and ErrorCode print as enum names, and the comm fields print as raw
                // numbers.
                return "\tStatus:" + Status.ToString() + "\tErrorCode:" + ErrorCode.ToString()
                    + "\tChannelID:" + ChannelID.ToString() + Environment.NewLine
                    + "\tCurrent Primary Comm:" + CurrentPrimaryComm.ToString() + "\tPrevious Primary Comm:" + PreviousPrimaryComm.ToString()
                    + "\tCurrent Alternate Comm:" + CurrentAlternateComm.ToString() + "\tPrevious Alternate Comm:" + PreviousAlternateComm.ToString();
            }
        }

        public MercurySCPComm Status
        {
            get
            {
                return _status;
            }
            set
            {
                _status = value;
            }
        }

        public MercurySCPCommErr ErrorCode
        {
            get
            {
                return _errorCode;
            }
            set
            {
                _errorCode = value;
            }
        }

        public short ChannelID
        {
            get
            {
                return _channelId;
            }
            set
            {
                _channelId = value;
            }
        }

        public short CurrentPrimaryComm
        {
            get
            {
                return _currentPrimaryComm;
            }
            set
            {
                _currentPrimaryComm = value;
            }
        }

        public short PreviousPrimaryComm
        {
            get
            {
                return _previousPrimaryComm;
            }
            set
            {
                _previousPrimaryComm = value;
            }
        }

        public short CurrentAlternateComm
        {
            get
            {
                return _currentAlternateComm;
            }
            set
            {
                _currentAlternateComm = value;
            }
        }

        public short PreviousAlternateComm
        {
            get
            {
                return _previousAlternateComm;
            }
            set
            {
                _previousAlternateComm = value;
            }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Defaults to an OK status with no error; channel and comm fields stay zero.
        /// </summary>
        public SCPReplyCommStatus()
        {
            Status = MercurySCPComm.MercSCPCommOk;
            ErrorCode = MercurySCPCommErr.SCPCommNoError;
        }

        [Localizable(false)]
        public SCPReplyCommStatus(byte[] bRawStatus)
        {
            try
            {
                // An enum cast accepts any integer, so an unknown code from the panel is kept as a
                // bare number and prints as digits in Description.
                Status = (MercurySCPComm)BitConverter.ToInt32(bRawStatus, INDEX_STATUS);
                ErrorCode = (MercurySCPCommErr)BitConverter.ToInt32(bRawStatus, INDEX_ERROR_CODE);
                ChannelID = BitConverter.ToInt16(bRawStatus, INDEX_CHANNELID);
                CurrentPrimaryComm = BitConverter.ToInt16(bRawStatus, INDEX_CUR_PRIMARY);
                PreviousPrimaryComm = BitConverter.ToInt16(bRawStatus, INDEX_PREV_PRIMARY);
                CurrentAlternateComm = BitConverter.ToInt16(bRawStatus, INDEX_CUR_ALTERNATE);
                PreviousAlternateComm = BitConverter.ToInt16(bRawStatus, INDEX_PREV_ALTERNATE);
            }
            catch (Exception Ex)
            {
                Ex.WriteToTrace();
                throw;
            }
        }

        #endregion

        public override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            return null;
        }

        public override void UpdateStatusIcon()
        {
        }

        public override void RetrieveStatuses(DatabaseIdStatus databaseStatus, out string statusOne, out string statusTwo)
        {
            statusOne = string.Empty;
            // statusTwo is always returned empty for this reply.
            statusTwo = string.Empty;
            statusOne = ResUI.StatusOnline;

            // Reports offline only when both the current primary and the current alternate equal
            // devOffLine. For example, a primary that is offline with an alternate on any other
            // value still reports online. The previous comm values play no part.
            if (_currentPrimaryComm == (int)MercurySCPCommDevice.devOffLine && _currentAlternateComm == (int)MercurySCPCommDevice.devOffLine)
            {
                statusOne = ResUI.StatusOffline;
            }
        }
    }
}

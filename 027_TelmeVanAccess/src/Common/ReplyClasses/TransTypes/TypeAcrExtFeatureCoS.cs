/*
 * Parses an extended-feature change-of-state transaction from raw reply bytes, derives its
 * transaction code from the feature point and new status, and builds the command that stores it.
 * The constructor reads fixed offsets after the base constructor has run, then overwrites
 * TransType and computes TransCode through GetCustomTransactionCode, which looks the pair up in
 * the static TransactionCodeLookup table. CreateCommandWithParameters later sends the parsed
 * fields, including both byte arrays, as stored-procedure parameters.
 */
using System;
using System.Collections.Generic;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    /// <summary>
    /// TypeAcrExtFeatureCoS
    /// </summary>
    [Serializable]
    public class TypeAcrExtFeatureCoS : SCPReplyTransaction
    {
        private const int IndexTransactionArg = 16;
        /// <summary>
        /// Layout: feature type at 16-17, hardware type at 18-19, feature point at 20-21, status
        /// byte at 22, prior status byte at 23, 16 data bytes at 24-39 and 32 status bytes at
        /// 40-71, so the input needs at least 72 bytes.
        /// </summary>
        private const int IndexExtFeatureType = 16;
        private const int IndexHardwareType = 18;

        private const int IndexExtFeaturePoint = 20;
        /// <summary>
        /// Status and StatusPrior are single bytes read directly, not 16-bit values.
        /// </summary>
        private const int IndexStatus = 22;
        private const int IndexStatusPrior = 23;
        private const int IndexExtFeatureData = 24;
        private const int IndexExtFeatureStatus = 40;

        /// <summary>
        /// These sizes set both the copy loops and the declared length of the Binary parameters, so
        /// changing one changes both.
        /// </summary>
        private const int ExtFeatureDataArraySize = 16;
        private const int ExtFeatureStatusArraySize = 32;

        private short _nExtFeatureType;
        private short _nHardwareType;

        private short _nExtFeaturePoint;
        private byte _nStatus;
        private byte _nStatusPrior;
        private byte[] _nExtFeatureData;
        private byte[] _nExtFeatureStatus;


        /// <summary>
        /// No-Parameter constructor.
        /// </summary>
        public TypeAcrExtFeatureCoS()
            : this(-1, new byte[120])
        {
        }
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="panel"></param>
        /// <param name="baRawData"></param>
        [System.ComponentModel.Localizable(false)]
        public TypeAcrExtFeatureCoS(short panel, byte[] baRawData)
            : base(panel, baRawData)
        {
            // Every read uses a fixed offset into baRawData, so the buffer must hold everything up
            // to byte 71; the default constructor's 120 zero bytes cover this.
            try
            {
                ExtFeatureType = BitConverter.ToInt16(baRawData, IndexExtFeatureType);
                HardwareType = BitConverter.ToInt16(baRawData, IndexHardwareType);

                ExtFeaturePoint = BitConverter.ToInt16(baRawData, IndexExtFeaturePoint);
                Status = baRawData[IndexStatus];
                StatusPrior = baRawData[IndexStatusPrior];

                // Assigned after the base constructor, so these values replace whatever the base
                // assigned for TransType and TransCode.
                TransType = MercurySCPTransType.transTypeExtFeaturePoint;
                // Example: point Deadbolt with status Active gives 17, with Inactive gives 2; a
                // point or status value outside its enum gives 0.
                TransCode = GetCustomTransactionCode(ExtFeaturePoint, Status);

                // Fresh arrays are allocated so each instance owns its copy rather than sharing
                // the caller's buffer.
                ExtFeatureData = new byte[ExtFeatureDataArraySize];
                ExtFeatureStatus = new byte[ExtFeatureStatusArraySize];

                for (int i = 0; i < ExtFeatureDataArraySize; i++)
                {
                    int nCurLoc = IndexExtFeatureData + i;
                    ExtFeatureData[i] = baRawData[nCurLoc];
                }

                // Reads bytes 40 through 71; a buffer shorter than 72 bytes throws
                // IndexOutOfRangeException, which the catch traces and rethrows.
                for (int i = 0; i < ExtFeatureStatusArraySize; i++)
                {
                    int nCurLoc = IndexExtFeatureStatus + i;
                    ExtFeatureStatus[i] = baRawData[nCurLoc];
                }
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// ExtFeature type
        /// </summary>
        public short ExtFeatureType
        {
            get { return _nExtFeatureType; }
            set { _nExtFeatureType = value; }
        }

        /// <summary>
        /// Hardware type
        /// </summary>
        public short HardwareType
        {
            get { return _nHardwareType; }
            set { _nHardwareType = value; }
        }

        /// <summary>
        /// ExtFeature point
        /// </summary>
        public short ExtFeaturePoint
        {
            get { return _nExtFeaturePoint; }
            set { _nExtFeaturePoint = value; }
        }

        /// <summary>
        /// Status
        /// </summary>
        public byte Status
        {
            get { return _nStatus; }
            set { _nStatus = value; }
        }

        /// <summary>
        /// Prior Status
        /// </summary>
        public byte StatusPrior
        {
            get { return _nStatusPrior; }
            set { _nStatusPrior = value; }
        }

        /// <summary>
        /// ExtFeature data
        /// </summary>
        public byte[] ExtFeatureData
        {
            get { return _nExtFeatureData; }
            set { _nExtFeatureData = value; }
        }

        /// <summary>
        /// ExtFeature ext status
        /// </summary>
        public byte[] ExtFeatureStatus
        {
            get { return _nExtFeatureStatus; }
            set { _nExtFeatureStatus = value; }
        }

        /// <summary>
        /// Creates a database command to store the reply transaction in the Database.
        /// </summary>
        /// <param name="connection">SQLConnection object of the active connection</param>
        /// <returns>SqlCommand</returns>
        protected override System.Data.SqlClient.SqlCommand CreateCommandWithParameters(System.Data.SqlClient.SqlConnection connection)
        {
            var command = new System.Data.SqlClient.SqlCommand("ID_TransAcrExtFeatureCoSCreate", connection);

            // ExtFeatureType, HardwareType and ExtFeaturePoint go out unchanged as SmallInt.
            var param = new System.Data.SqlClient.SqlParameter("@ExtFeatureType", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, ExtFeatureType);
            command.Parameters.Add(param);


            param = new System.Data.SqlClient.SqlParameter("@HardwareType", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, HardwareType);
            command.Parameters.Add(param);

            param = new System.Data.SqlClient.SqlParameter("@ExtFeaturePoint", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, ExtFeaturePoint);
            command.Parameters.Add(param);

            // Status and StatusPrior are bytes widened to short, so they always fall in 0-255 in
            // the SmallInt parameter.
            param = new System.Data.SqlClient.SqlParameter("@Status", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, Status);
            command.Parameters.Add(param);

            param = new System.Data.SqlClient.SqlParameter("@StatusPrior", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, StatusPrior);
            command.Parameters.Add(param);

            // Binary parameters with a fixed size; the arrays built by the constructor match these
            // sizes exactly.
            param = new System.Data.SqlClient.SqlParameter("@ExtFeatureData", System.Data.SqlDbType.Binary, ExtFeatureDataArraySize){Value = ExtFeatureData};
            command.Parameters.Add(param);

            param = new System.Data.SqlClient.SqlParameter("@ExtFeatureStatus", System.Data.SqlDbType.Binary, ExtFeatureStatusArraySize){Value = ExtFeatureStatus};
            command.Parameters.Add(param);

            return command;
        }

        /// <summary>
        /// Returns 0 unless both the point and the status are defined members of their enums; only
        /// then is the pair looked up in TransactionCodeLookup.
        /// </summary>
        private static short GetCustomTransactionCode(short extFeaturePoint, byte status)
        {
            short rtnVal = 0;

            // Checking Enum.IsDefined first makes raw values that no enum member names fall back
            // to 0 instead of reaching the dictionary.
            if (Enum.IsDefined(typeof(ExtFeaturePoint), (int)extFeaturePoint) &&
                Enum.IsDefined(typeof(Common.ChangeStatuses), (int)status))
            {
                // A pair whose parts are both defined but which has no entry in the table makes
                // the indexer throw KeyNotFoundException, which reaches the constructor's catch.
                rtnVal = TransactionCodeLookup[new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>((Common.ExtFeaturePoint) extFeaturePoint,
                    (Common.ChangeStatuses) status)];
            }

            // 0 thus also serves as the code for any point or status value the enums do not
            // define.
            return rtnVal;
        }

        /// <summary>
        /// Tuple keys compare by value, so a newly built Tuple with the same point and status finds
        /// its entry. Inactive codes run 1-11 and Active codes 16-26 in the same point order, so
        /// each Active code is its Inactive code plus 15; for example MagneticTamper gives 11 and
        /// 26.
        /// </summary>
        private static readonly Dictionary<Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>, short> TransactionCodeLookup =
            new Dictionary<Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>, short>
            {
                #region Switch off
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.InteriorPushButton, Common.ChangeStatuses.Inactive), 1},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.Deadbolt, Common.ChangeStatuses.Inactive), 2},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.RequestToEnter, Common.ChangeStatuses.Inactive), 3},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.MotorStall, Common.ChangeStatuses.Inactive), 4},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.LockClutch, Common.ChangeStatuses.Inactive), 5},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.LowBattery, Common.ChangeStatuses.Inactive), 6},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.CriticalBattery, Common.ChangeStatuses.Inactive), 7},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.BezelTamper, Common.ChangeStatuses.Inactive), 8},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.Keyswitch, Common.ChangeStatuses.Inactive), 9},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.RfLoss, Common.ChangeStatuses.Inactive), 10},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.MagneticTamper, Common.ChangeStatuses.Inactive), 11},
                #endregion

                #region Switch on
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.InteriorPushButton, Common.ChangeStatuses.Active), 16},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.Deadbolt, Common.ChangeStatuses.Active), 17},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.RequestToEnter, Common.ChangeStatuses.Active), 18},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.MotorStall, Common.ChangeStatuses.Active), 19},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.LockClutch, Common.ChangeStatuses.Active), 20},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.LowBattery, Common.ChangeStatuses.Active), 21},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.CriticalBattery, Common.ChangeStatuses.Active), 22},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.BezelTamper, Common.ChangeStatuses.Active), 23},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.Keyswitch, Common.ChangeStatuses.Active), 24},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.RfLoss, Common.ChangeStatuses.Active), 25},
                { new Tuple<Common.ExtFeaturePoint, Common.ChangeStatuses>(Common.ExtFeaturePoint.MagneticTamper, Common.ChangeStatuses.Active), 26}
                #endregion
            };
    }
}

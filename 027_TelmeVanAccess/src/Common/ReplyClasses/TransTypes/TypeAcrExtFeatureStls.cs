/*
 * Parses an extended-feature status transaction from raw reply bytes and builds the command that
 * stores it. After the base constructor has run, the constructor reads two 16-bit type fields and
 * copies two fixed-size byte blocks; it reads no point or status and does not assign TransType or
 * TransCode.
 */
using System;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    /// <summary>
    /// TypeAcrExtFeatureStls
    /// </summary>
    [Serializable]
    public class TypeAcrExtFeatureStls : SCPReplyTransaction
    {
        private const int IndexTransactionArg = 16;
        /// <summary>
        /// Layout: feature type at 16-17, hardware type at 18-19, 16 data bytes at 20-35 and 32
        /// status bytes at 36-67, so the input needs at least 68 bytes.
        /// </summary>
        private const int IndexExtFeatureType = 16;
        private const int IndexHardwareType = 18;

        private const int IndexExtFeatureData = 20;
        private const int IndexExtFeatureStatus = 36;

        /// <summary>
        /// These sizes drive both the copy loops and the declared length of the Binary parameters.
        /// </summary>
        private const int ExtFeatureDataArraySize = 16;
        private const int ExtFeatureStatusArraySize = 32;

        private short _nExtFeatureType;
        private short _nHardwareType;
        private byte[] _nExtFeatureData;
        private byte[] _nExtFeatureStatus;


        /// <summary>
        /// No-Parameter constructor.
        /// </summary>
        public TypeAcrExtFeatureStls()
            : this(-1, new byte[120])
        {
        }
        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="panel"></param>
        /// <param name="baRawData"></param>
        [System.ComponentModel.Localizable(false)]
        public TypeAcrExtFeatureStls(short panel, byte[] baRawData)
            : base(panel, baRawData)
        {
            try
            {
                // The default constructor's 120 zero bytes cover all 68 bytes read here, so every
                // field parses as zero.
                ExtFeatureType = BitConverter.ToInt16(baRawData, IndexExtFeatureType);
                HardwareType = BitConverter.ToInt16(baRawData, IndexHardwareType);

                // New arrays give each instance its own copy of the data, independent of
                // baRawData.
                ExtFeatureData = new byte[ExtFeatureDataArraySize];
                ExtFeatureStatus = new byte[ExtFeatureStatusArraySize];

                for (int i = 0; i < ExtFeatureDataArraySize; i++)
                {
                    int nCurLoc = IndexExtFeatureData + i;
                    ExtFeatureData[i] = baRawData[nCurLoc];
                }

                // Reads bytes 36 through 67; a shorter buffer throws IndexOutOfRangeException,
                // which the catch traces and rethrows.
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
            var command = new System.Data.SqlClient.SqlCommand("ID_TransAcrExtFeatureStlsCreate", connection);

            // The two type fields go out as SmallInt, and the arrays go out below as fixed-size
            // Binary.
            var param = new System.Data.SqlClient.SqlParameter("@ExtFeatureType", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, ExtFeatureType);
            command.Parameters.Add(param);


            param = new System.Data.SqlClient.SqlParameter("@HardwareType", System.Data.SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, HardwareType);
            command.Parameters.Add(param);

            // The Binary size matches the array length the constructor allocates: 16 here and 32
            // for the status block.
            param = new System.Data.SqlClient.SqlParameter("@ExtFeatureData", System.Data.SqlDbType.Binary, ExtFeatureDataArraySize){Value = ExtFeatureData};
            command.Parameters.Add(param);

            param = new System.Data.SqlClient.SqlParameter("@ExtFeatureStatus", System.Data.SqlDbType.Binary, ExtFeatureStatusArraySize){Value = ExtFeatureStatus};
            command.Parameters.Add(param);

            return command;
        }
    }
}

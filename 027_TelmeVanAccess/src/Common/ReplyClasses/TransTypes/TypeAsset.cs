/*
 * Decodes an asset reply transaction from a raw panel buffer into an asset ID, a card transaction
 * type and code, and a card number. It then binds those four values to a SQL command whose text is
 * ID_TransAssetCreate. The constructor hands the panel number and buffer to the base class, then
 * reads each field once at a fixed byte offset into the properties. Description and
 * CreateCommandWithParameters later read the decoded values back from those properties. The
 * parameterless constructor decodes a zero-filled 120-byte buffer, so every decoded value starts
 * from zero bytes.
 */
using System;
using System.Data;
using System.Data.SqlClient;

using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

using static System.Environment;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    [Serializable()]
    public class TypeAsset : SCPReplyTransaction
    {
        #region Data Members

        private string m_sAssetID;
        private short m_nCardNumberTransType;
        private short m_nCardNumberTransCode;
        private long m_nCardNumber;

        /// <summary>
        /// Payload fields start at byte 16. The bytes before it are not read by this class.
        /// </summary>
        private const int INDEX_TRANSACTION_ARG = 16;
        private const int INDEX_ASSETID = INDEX_TRANSACTION_ARG;
        /// <summary>
        /// The offsets resolve to: asset ID at bytes 16–31, transaction type at 32–33 (16 + 16),
        /// transaction code at 34–35 and card number at 36–43. All of these fall inside the
        /// 120-byte default buffer.
        /// </summary>
        private const int INDEX_CARDNUMBER_TRANSTYPE = INDEX_ASSETID +INDEX_TRANSACTION_ARG;
        private const int INDEX_CARDNUMBER_TRANSCODE =INDEX_CARDNUMBER_TRANSTYPE +sizeof(short);
        private const int INDEX_CARDNUMBER = INDEX_CARDNUMBER_TRANSCODE +  sizeof(short);

        private const int MAXIMUM_ASSET_SIZE = 16;

        #endregion

        #region Properties

        public string AssetID
        {
            get
            {
                return m_sAssetID;
            }
            set
            {
                m_sAssetID = value;
            }
        }

        public short CardTransType
        {
            get
            {
                return m_nCardNumberTransType;
            }
            set
            {
                m_nCardNumberTransType = value;
            }
        }

        public short CardTransCode
        {
            get
            {
                return m_nCardNumberTransCode;
            }
            set
            {
                m_nCardNumberTransCode = value;
            }
        }

        public long CardNumber
        {
            get
            {
                return m_nCardNumber;
            }
            set
            {
                m_nCardNumber = value;
            }
        }

        public override string Description
        {
            get
            {
                return base.Description + NewLine + "\tAsset ID:" + AssetID + "\tCard Transaction Type:" + CardTransType.ToString() + "\tCard Transaction Code:" + CardTransCode.ToString()+ "\tCard Number:" + CardNumber.ToString();
            }
        }

        #endregion

        public TypeAsset():this(-1, MercurySCPTransType.tranTypeAsset, new Byte[120])
        {

        }

        [System.ComponentModel.Localizable(false)]
        public TypeAsset(Int16 Panel, MercurySCPTransType AssetType, Byte[] baRawData) : base(Panel, baRawData)
        {
            try
            {
                // BitConverter.ToString renders the 16 bytes as hyphen-separated hex pairs. For
                // example, bytes 0x0A 0xFF give "0A-FF", so AssetID holds text rather than the raw
                // bytes.
                AssetID = BitConverter.ToString(baRawData, INDEX_ASSETID, MAXIMUM_ASSET_SIZE);
                // The integers are read in the machine's byte order, as reported by
                // BitConverter.IsLittleEndian.
                CardTransType = BitConverter.ToInt16(baRawData, INDEX_CARDNUMBER_TRANSTYPE);
                CardTransCode = BitConverter.ToInt16(baRawData, INDEX_CARDNUMBER_TRANSCODE);
                CardNumber = BitConverter.ToInt64(baRawData, INDEX_CARDNUMBER);
            }
            catch (Exception ex)
            {
                // A buffer shorter than 44 bytes makes one of these reads throw an argument
                // exception. The exception is written to the trace and rethrown unchanged, so the
                // caller still sees the original failure.
                ex.WriteToTrace();
                throw;
            }
        }

        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            var command = new SqlCommand("ID_TransAssetCreate", connection);

            var param = new SqlParameter("@Asset_ID", SqlDbType.NChar, MAXIMUM_ASSET_SIZE);
            SqlParamHelper.SetString(param, AssetID);
            command.Parameters.Add(param);

            // Create the next SQL parameter.
            param = new SqlParameter("@TransactionType_ID", SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, CardTransType);
            command.Parameters.Add(param);
            // Create the next SQL parameter.
            param = new SqlParameter("@Tran_Code", SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, CardTransCode);
            command.Parameters.Add(param);
            // Create the next SQL parameter.
            param = new SqlParameter("@CardHolder_ID", SqlDbType.BigInt);
            SqlParamHelper.SetLong(param, CardNumber);
            command.Parameters.Add(param);

            return command;
        }
    } // TypeAsset
} // namespace TelmeVan.Access.Common.ReplyClasses.TransTypes

/*
 * Decodes a biometric reply transaction into a card number, a score, a template size and a
 * template string. It binds these to a command whose text is ID_TransAssetBio1Create. The
 * constructor reads each field at a fixed offset after the base class takes the panel number and
 * buffer. Description and CreateCommandWithParameters then read the decoded values back through
 * the properties.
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
    public class TypeBio : SCPReplyTransaction
    {
        private long m_nCardNumber;
        private short m_nScore;
        private short m_nTemplateSize;
        private string m_sBioTemplate;

        private const int INDEX_TRANSACTION_ARG = 16;
        /// <summary>
        /// The offsets resolve to: card number at bytes 16–23, score at 24–25 (16 + 8), template
        /// size at 26–27 and template at 28–36.
        /// </summary>
        private const int INDEX_CARDNUMBER = INDEX_TRANSACTION_ARG;
        private const int INDEX_SCORE = INDEX_CARDNUMBER + sizeof(long);
        private const int INDEX_TEMPLATE_SIZE = INDEX_SCORE + sizeof(short);
        private const int INDEX_TEMPLATE = INDEX_TEMPLATE_SIZE + sizeof(short);
        /// <summary>
        /// The template is always read as 9 bytes from offset 28. The decoded TemplateSize does not
        /// change how many bytes are taken.
        /// </summary>
        private const int MAXIMUM_BIO_TEMPLATE = 9;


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

        public short Score
        {
            get
            {
                return m_nScore;
            }
            set
            {
                m_nScore = value;
            }
        }

        public short TemplateSize
        {
            get
            {
                return m_nTemplateSize;
            }
            set
            {
                m_nTemplateSize = value;
            }
        }

        public string Template
        {
            get
            {
                return m_sBioTemplate;
            }
            set
            {
                m_sBioTemplate = value;
            }
        }

        public override string Description
        {
            get
            {
                return base.Description + NewLine + "\tCard Number:" + CardNumber.ToString() + "\tScore:" + Score.ToString() + "\tTemplate Size:" + TemplateSize.ToString() + "\tTemplate:" + Template;
            }
        }

        /// <summary>
        /// Decodes a zero-filled 120-byte buffer for panel -1. The numeric fields start at 0, and
        /// Template is "00-00-00-00-00-00-00-00-00".
        /// </summary>
        public TypeBio():this(-1, MercurySCPTransType.tranTypeBio, new Byte[120])
        {

        }
        [System.ComponentModel.Localizable(false)]
        public TypeBio(Int16 Panel, MercurySCPTransType BioType, Byte[] baRawData) : base(Panel, baRawData)
        {
            try
            {
                CardNumber = BitConverter.ToInt64(baRawData, INDEX_CARDNUMBER);
                Score = BitConverter.ToInt16(baRawData, INDEX_SCORE);
                TemplateSize = BitConverter.ToInt16(baRawData, INDEX_TEMPLATE_SIZE);
                // The 9 template bytes become hex text such as "1F-A0-…". Nine bytes always give a
                // 26-character string: nine pairs plus eight hyphens.
                Template = BitConverter.ToString(baRawData, INDEX_TEMPLATE, MAXIMUM_BIO_TEMPLATE);
            }
            catch (Exception ex)
            {
                // The failure is traced and rethrown as is, so a short buffer still surfaces to
                // the caller as the original exception.
                ex.WriteToTrace();
                throw;
            }
        }

        /// <summary>
        /// Binds card number, score, template size and template in that order. The template text
        /// goes into an NChar parameter declared 128 characters wide.
        /// </summary>
        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            // Create the SQL command object.
            var command = new SqlCommand("ID_TransAssetBio1Create", connection);

            // Create the first SQL parameter.
            var param = new SqlParameter("@CardNumber", SqlDbType.BigInt);
            SqlParamHelper.SetLong(param, CardNumber);
            command.Parameters.Add(param);
            // Create the next SQL parameter.
            param = new SqlParameter("@Score", SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, Score);
            command.Parameters.Add(param);
            // Create the next SQL parameter.
            param = new SqlParameter("@TemplateSize", SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, TemplateSize);
            command.Parameters.Add(param);
            // Create the next SQL parameter.
            param = new SqlParameter("@BioTemplate", SqlDbType.NChar, 128);
            SqlParamHelper.SetString(param, Template);
            command.Parameters.Add(param);

            return command;
        }
    } // TypeBio
} // namespace TelmeVan.Access.Common.ReplyClasses.TransTypes

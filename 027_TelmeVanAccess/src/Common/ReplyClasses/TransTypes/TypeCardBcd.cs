/*
 * Decodes a BCD card-data reply made of a 16-bit digit count followed by 100 data bytes. The
 * constructor turns those bytes into characters with ASCII decoding. CreateCommandWithParameters
 * turns the characters back into bytes for a command whose text is ID_TransCardBcdCreate. The
 * character array is the only copy of the payload this object keeps, so the database receives
 * bytes rebuilt from it.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Text;

using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

using static System.Environment;

namespace TelmeVan.Access.Common.ReplyClasses.TransTypes
{
    [Serializable()]
    public class TypeCardBcd : SCPReplyTransaction
    {
        private short m_nDigitCount;
        private char[] m_caBinaryCardDataArray;

        private const int INDEX_TRANSACTION_ARG = 16;
        private const int INDEX_DIGIT_COUNT = INDEX_TRANSACTION_ARG;
        /// <summary>
        /// The digit count sits at bytes 16–17 and the BCD data at 18–117. This ends two bytes
        /// before the end of the 120-byte default buffer.
        /// </summary>
        private const int INDEX_BCD_ARRAY = INDEX_DIGIT_COUNT + sizeof(short);
        private const int BCD_ARRAY_SIZE = 100;

        public short DigitCount
        {
            get
            {
                return m_nDigitCount;
            }
            set
            {
                m_nDigitCount = value;
            }
        }

        public char[] BinaryCardDataArray
        {
            get
            {
                return m_caBinaryCardDataArray;
            }
            set
            {
                m_caBinaryCardDataArray = value;
            }
        }

        public override string Description
        {
            get
            {
                return base.Description + NewLine + "\tDigit Count:" + DigitCount.ToString() + "\tBinary Card Data" + new string(BinaryCardDataArray);
            }
        }

        public TypeCardBcd():this(-1, new Byte[120])
        {

        }

        [System.ComponentModel.Localizable(false)]
        public TypeCardBcd(Int16 Panel, Byte[] baRawData) : base(Panel, baRawData)
        {
            try
            {
                ASCIIEncoding encoding = new ASCIIEncoding();
                DigitCount = BitConverter.ToInt16(baRawData, INDEX_DIGIT_COUNT);

                // GetChars writes into an existing array starting at index 0, so the array must be
                // allocated first. All 100 characters are filled whatever DigitCount says.
                BinaryCardDataArray = new Char[BCD_ARRAY_SIZE];
                encoding.GetChars(baRawData, INDEX_BCD_ARRAY, BCD_ARRAY_SIZE, BinaryCardDataArray, 0);
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                throw;
            }
        }

        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            // Create the SQL command object.
            var command = new SqlCommand("ID_TransCardBcdCreate", connection);
            // Create an array of bytes to be used as the value of the 
            // @Bcd_array SQL Parameter created later in this method.
            var dataAsBytes = new Byte[BCD_ARRAY_SIZE];
            // Convert each character in BinaryCardDataArray into a byte.
            for(int i = 0; i < BCD_ARRAY_SIZE; i++)
            {
                Char temp = BinaryCardDataArray[i];
                // Convert.ToByte throws OverflowException for characters above 255. Characters
                // produced by the ASCII decode stay within 0–127, so each one converts back to its
                // code.
                Byte temp2 = Convert.ToByte(temp);
                dataAsBytes[i] = temp2;
            }
            // Create the first SQL parameter.
            SqlParameter param = new SqlParameter("@Bcd_Array", SqlDbType.Binary, BCD_ARRAY_SIZE * 4);
            // The value is the full 100-byte array, including any positions beyond DigitCount.
            param.Value = dataAsBytes;
            command.Parameters.Add(param);
            // Create the next SQL parameter.
            param = new SqlParameter("@Digit_Count", SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, DigitCount);
            command.Parameters.Add(param);

            return command;
        }
    } // TypeCardBcd
} // namespace TelmeVan.Access.Common.ReplyClasses.TransTypes

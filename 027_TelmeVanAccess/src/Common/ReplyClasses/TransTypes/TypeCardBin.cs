/*
 * Decodes a binary card-data reply holding a 16-bit bit count and 100 data bytes. It keeps the
 * bytes as characters, one per byte, and converts them back to bytes for a command whose text is
 * ID_TransCardBinCreate. Because each byte maps to the character with the same code, the bytes
 * bound to @Bit_Array equal the ones read from the buffer.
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
    public class TypeCardBin : SCPReplyTransaction
    {
        private short m_nBitCount;
        private char[] m_caBitArray;

        private const int INDEX_TRANSACTION_ARG = 16;
        private const int INDEX_BIT_COUNT = INDEX_TRANSACTION_ARG;
        /// <summary>
        /// The bit count sits at bytes 16–17 and the bit array at 18–117.
        /// </summary>
        private const int INDEX_BIT_ARRAY = INDEX_BIT_COUNT + sizeof(short);
        private const int BIT_ARRAY_SIZE = 100;

        public short BitCount
        {
            get
            {
                return m_nBitCount;
            }
            set
            {
                m_nBitCount = value;
            }
        }

        public char[] BitArray
        {
            get
            {
                return m_caBitArray;
            }
            set
            {
                m_caBitArray = value;
            }
        }

        public override string Description
        {
            get
            {
                // The string embeds all 100 characters, including zero characters from positions
                // the card did not use.
                return base.Description + NewLine + "\tBitCount:" + BitCount.ToString() + "\tBitArray:" + new string(BitArray);
            }
        }

        public TypeCardBin() : this(-1, new Byte[120])
        {

        }
        [System.ComponentModel.Localizable(false)]
        public TypeCardBin(Int16 Panel, Byte[] baRawData) : base(Panel, baRawData)
        {
            try
            {
                BitCount = BitConverter.ToInt16(baRawData, INDEX_BIT_COUNT);

                // All 100 entries are copied regardless of BitCount.
                BitArray = new Char[BIT_ARRAY_SIZE];
                for(int i = 0; i < BIT_ARRAY_SIZE; i++)
                {
                    BitArray[i] = Convert.ToChar(baRawData[INDEX_BIT_ARRAY + i]);
                }
            }
            catch (Exception ex)
            {
                // The exception is traced and rethrown unchanged.
                ex.WriteToTrace();
                throw;
            }
        }

        protected override SqlCommand CreateCommandWithParameters(SqlConnection connection)
        {
            // Create the SQL command object.
            var command = new SqlCommand("ID_TransCardBinCreate", connection);
            // Create the first SQL parameter.
            var param = new SqlParameter("@Bit_Count", SqlDbType.SmallInt);
            SqlParamHelper.SetShort(param, BitCount);
            command.Parameters.Add(param);
            // Create an array of bytes to be used as the value of the 
            // @Bit_Array SQL Parameter created later in this method.
            var dataAsBytes = new Byte[BIT_ARRAY_SIZE];
            // Convert each character in BitArray into a byte.
            for(int i = 0; i < BIT_ARRAY_SIZE; i++)
            {
                Char temp = BitArray[i];
                // Each character came from a byte, so its code is 0–255. Convert.ToByte, which
                // throws above 255, therefore returns the original value.
                Byte temp2 = Convert.ToByte(temp);
                dataAsBytes[i] = temp2;
            }
            // Create the next SQL parameter.
            param = new SqlParameter("@Bit_Array", SqlDbType.Binary, BIT_ARRAY_SIZE);
            param.Value = dataAsBytes;
            command.Parameters.Add(param);

            return command;
        }
    } // TypeCardBin
} // namespace TelmeVan.Access.Common.ReplyClasses.TransTypes

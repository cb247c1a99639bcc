/*
 * Converts card data between typed text (decimal digits or hex) and base64 of its raw bytes, and
 * validates typed text. Decimal values are stored as big-endian unsigned bytes.
 * GetBase64FromEncodedData encodes in that layout, and BigIntegerFromBase64 decodes it, so the two
 * round-trip. Hex text maps byte for byte in both directions.
 */
namespace TelmeVan.Utilities
{
    using System;
    using System.ComponentModel;
    using System.Globalization;
    using System.Numerics;
    using System.Text.RegularExpressions;

    [System.ComponentModel.Localizable(false)]
    public static class CardNumberHelper
    {
        public static string GetBase64FromEncodedData(string data, CardDataNumberFormat format, bool reverseBits)
        {
            // Leading and trailing semicolons are stripped, matching the optional semicolons
            // IsValidCardData accepts. A "0x" prefix is then removed in either format.
            data = data.Trim(new char[] { ';' });

            if (data.StartsWith("0x"))
            {
                data = data.Substring(2);
            }

            byte[] byteArray;
            switch (format)
            {
                case CardDataNumberFormat.Decimal:
                    // ToByteArray is little-endian two's complement, so the bytes are reversed to
                    // big-endian. A positive value whose top bit is set carries an extra sign
                    // byte: 200 gives C8 00, reversed to 00 C8. The leading zero is then dropped,
                    // leaving C8.
                    byteArray = BigInteger.Parse(data).ToByteArray();
                    Array.Reverse(byteArray);
                    if (byteArray[0] == Byte.MinValue)
                    {
                        var positive = new byte[byteArray.Length - 1];
                        Array.Copy(byteArray, 1, positive, 0, byteArray.Length - 1);
                        byteArray = positive;
                    }

                    break;
                case CardDataNumberFormat.Hex:
                    {
                        byteArray = ConvertHexStringToByteArray(data);
                        break;
                    }
                default:
                    throw new InvalidEnumArgumentException("format", (int)format, format.GetType());
            }

            // This reverses the byte order, not the bits within each byte.
            if (reverseBits)
            {
                Array.Reverse(byteArray);
            }

            return Convert.ToBase64String(byteArray);
        }

        public static string GetEncodedDataFromBase64(string base64, CardDataNumberFormat format)
        {
            string data;

            switch (format)
            {
                case CardDataNumberFormat.Decimal:
                    data = BigIntegerFromBase64(base64).ToString();
                    break;
                case CardDataNumberFormat.Hex:
                    {
                        byte[] byteArray = Convert.FromBase64String(base64);
                        data = "0x" + ConvertByteArrayToHexString(byteArray);
                        break;
                    }
                default:
                    throw new InvalidEnumArgumentException("format", (int)format, format.GetType());
            }

            return data;
        }

        /// <summary>
        /// The bytes are read as a big-endian unsigned number. They are reversed to the
        /// little-endian order BigInteger expects. If the top bit of the most significant byte is
        /// set, a zero byte is appended so the value stays positive. For example, base64 of C8
        /// becomes C8 00, which is 200 rather than -56.
        /// </summary>
        public static BigInteger BigIntegerFromBase64(string base64)
        {
            byte[] reverseBase64Bytes = Convert.FromBase64String(base64);
            Array.Reverse(reverseBase64Bytes);

            BigInteger big;

            if ((reverseBase64Bytes[reverseBase64Bytes.Length - 1] & 0x80) > 0)
            {
                var positive = new byte[reverseBase64Bytes.Length];
                Array.Copy(reverseBase64Bytes, positive, reverseBase64Bytes.Length);

                reverseBase64Bytes = new byte[positive.Length + 1];
                Array.Copy(positive, reverseBase64Bytes, positive.Length);
            }

            big = new BigInteger(reverseBase64Bytes);
            return big;
        }

        public static bool IsValidCardData(string cardData, CardDataNumberFormat format)
        {
            // An empty or null value counts as valid.
            if (string.IsNullOrEmpty(cardData))
            {
                return true;
            }

            Regex regex;

            switch (format)
            {
                case CardDataNumberFormat.Decimal:
                    regex = new Regex("^;?[0-9]+;?$");
                    break;
                case CardDataNumberFormat.Hex:
                    // Hex requires whole byte pairs, so an odd digit count fails. This matches
                    // ConvertHexStringToByteArray, which throws on odd lengths.
                    regex = new Regex("^;?(0x)?([A-Fa-f0-9]{2})+;?$");
                    break;
                default:
                    throw new InvalidEnumArgumentException("format", (int)format, format.GetType());
            }

            return regex.IsMatch(cardData);
        }

        private static byte[] ConvertHexStringToByteArray(string hexString)
        {
            if ((hexString.Length % 2) != 0)
            {
                throw new ArgumentException(string.Format(CultureInfo.InvariantCulture, "The binary key cannot have an odd number of digits: {0}", hexString));
            }

            var hexAsBytes = new byte[hexString.Length / 2];

            // Each pair of characters becomes one byte, e.g. "0A1B" gives 0A 1B.
            for (int index = 0; index < hexAsBytes.Length; index++)
            {
                string byteValue = hexString.Substring(index * 2, 2);
                hexAsBytes[index] = byte.Parse(byteValue, NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            }

            return hexAsBytes;
        }

        private static string ConvertByteArrayToHexString(byte[] byteArray)
        {
            // BitConverter produces uppercase pairs joined by dashes, such as "0A-1B"; removing
            // the dashes gives "0A1B".
            return BitConverter.ToString(byteArray).Replace("-", String.Empty);
        }
    }
}

using System.ComponentModel;

namespace TelmeVan.Access.Common
{
    /// <remarks>
    /// This class encapsulates the 48-bit MAC address of a device. It also includes helper functions to convert
    /// the value from a block of six bytes (from the Mercury SCP hardware) into a long and vice versa as
    /// well as to convert a long into a string and vice versa.
    /// </remarks>
    public class MACAddress
    {
        /// <summary>
        /// Null when the address is unknown; ToString then yields an empty string.
        /// </summary>
        public long? Value
        {
            get { return _macAddress; }
        }

        private long? _macAddress = 000000000000L;

        private MACAddress() { }

        public MACAddress(long? macAddress)
        {
            _macAddress = macAddress;
        }

        /// <summary>
        /// Split the value into six bytes, least significant byte first.
        /// </summary>
        /// <returns>
        /// The six bytes of the address.
        /// </returns>
        public byte[] GetBytes()
        {
            // Byte 0 holds the lowest 8 bits, so 0x0011223344AA gives bytes AA 44 33 22 11 00;
            // only the low 48 bits are kept.
            var bytes = new byte[6];

            long? val = _macAddress;
            // On a null address every byte comes out as zero, since the lifted operators yield
            // null and the cast of null to byte throws; callers should check Value first.
            bytes[0] = (byte)(val % 256);
            val >>= 8; //shift right to move to the next byte
            bytes[1] = (byte)(val % 256);
            val >>= 8; //shift right to move to the next byte
            bytes[2] = (byte)(val % 256);
            val >>= 8; //shift right to move to the next byte
            bytes[3] = (byte)(val % 256);
            val >>= 8; //shift right to move to the next byte
            bytes[4] = (byte)(val % 256);
            val >>= 8; //shift right to move to the next byte
            bytes[5] = (byte)(val % 256);

            return bytes;
        }

        /// <summary>
        /// Get a string representation of the mac address.
        /// </summary>
        /// <returns>
        /// <para>Represents the Mac address in the form 'XX:XX:XX:XX:XX:XX' where 'X' represents the hexadecimal notation.</para>
        /// </returns>
        [Localizable(false)]
        public override string ToString()
        {
            if (_macAddress != null)
            {
                // Placeholders run from 5 down to 0 so the most significant byte is printed first,
                // reversing the order GetBytes produces.
                string translationForm = "{5}:{4}:{3}:{2}:{1}:{0}";

                var bytes = GetBytes();
                var result = string.Format(
                    translationForm,
                    bytes[0].ToString("x2"),
                    bytes[1].ToString("x2"),
                    bytes[2].ToString("x2"),
                    bytes[3].ToString("x2"),
                    bytes[4].ToString("x2"),
                    bytes[5].ToString("x2")
                    );

                // Hex digits from "x2" are lower case; upper-casing gives the documented 'XX:XX'
                // form.
                return result.ToUpper();
            }

            return "";
        }

        /// <summary>
        /// Parse a MAC Address from a string as returned by ToString().
        /// </summary>
        /// <param name="macAddress">
        /// A string representation of the mac address.
        /// </param>
        /// <returns>
        /// A MAC address object.
        /// </returns>
        /// <remarks>
        /// If a string is passed in that does not represent a valid MAC address, Null will be returned.
        /// </remarks>
        [Localizable(false)]
        public static MACAddress FromString(string macAddress)
        {
            MACAddress address = null;
            long? value = 000000000000;
            // A null input throws here rather than returning null.
            macAddress = macAddress.Trim(); //remove whitespace from the beginning and end
            macAddress = macAddress.Replace("-", ":"); //sometimes they use '-'
            // Only strings longer than 12 characters lose their separators, so a 17-character
            // "00:11:22:33:44:AA" becomes 12 hex digits while a bare 12-digit string passes
            // through untouched.
            if (macAddress.Length > 12) //get rid of the ':'  if they use it as a separator
            {
                macAddress = macAddress.Replace(":", "");
            }
            // Any other length, such as a missing byte or an extra separator, leaves address null.
            if (macAddress.Length == 12)
            {
                var bytes = new byte[6];

                var cur = true;
                // Bytes are taken from the right end of the string, so the last two characters
                // fill bytes[0], matching the least-significant-first layout of GetBytes.
                for (var idx = 0; cur && idx < 6; idx++)
                {
                    var curByte = macAddress.Substring(macAddress.Length - 2, 2);

                    // Parsing stops at the first pair that is not hexadecimal; cur then stays
                    // false and null is returned.
                    cur = byte.TryParse(
                        curByte,
                        System.Globalization.NumberStyles.HexNumber,
                        null,
                        out bytes[idx]);

                    macAddress = macAddress.Substring(0, macAddress.Length - 2);
                }

                if (cur) //if the string was proper (ie. hexadecimal '0-9' and 'a-f')
                {
                    // Bytes 3 to 5 are widened to long before shifting, since an int shift by 32
                    // or 40 would wrap and lose the high bytes.
                    value =
                        bytes[0] +
                        (bytes[1] << 8) +
                        (bytes[2] << 16) +
                        ((long)bytes[3] << 24) +
                        ((long)bytes[4] << 32) +
                        ((long)bytes[5] << 40);
                    address = new MACAddress(value);
                }
            }

            return address;
        }
    }
}

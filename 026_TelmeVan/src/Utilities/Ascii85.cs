/*
 * Converts bytes to and from Ascii85 text, and ints to and from four big-endian bytes. Encode
 * packs each group of up to four bytes into a 32-bit value and writes it as five base-85 digits,
 * keeping n+1 digits for a final group of n bytes. Decode reverses this: it pads a short group
 * with 'u' and keeps n-1 bytes.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace TelmeVan.Utilities
{
    /// <summary>
    /// Ascii85 (base-85) text form of binary data: each 4 bytes become 5 characters '!'..'u'.
    /// Licence user strings keep their counts in this form.
    /// </summary>
    public class Ascii85
    {
        private readonly bool _enforceMarks;
        private readonly bool _useZeroShortcut;

        /// <param name="enforceMarks">Wrap the text in the &lt;~ ~&gt; marks.</param>
        /// <param name="useZeroShortcut">Write 'z' for four zero bytes.</param>
        public Ascii85(bool enforceMarks, bool useZeroShortcut)
        {
            _enforceMarks = enforceMarks;
            _useZeroShortcut = useZeroShortcut;
        }

        public string Encode(byte[] data)
        {
            var sb = new StringBuilder(_enforceMarks ? "<~" : "");
            for (int i = 0; i < data.Length; i += 4)
            {
                // A final group shorter than four bytes is padded with zeros. For example, 2 bytes
                // give n = 2, and only 3 of the 5 digits are written.
                int n = Math.Min(4, data.Length - i);
                uint tuple = 0;
                for (int j = 0; j < 4; j++)
                    tuple = (tuple << 8) | (j < n ? data[i + j] : (byte)0);
                // 'z' replaces only a full group of four zero bytes; a short all-zero tail is
                // still written as digits.
                if (tuple == 0 && n == 4 && _useZeroShortcut)
                {
                    sb.Append('z');
                    continue;
                }
                var chars = new char[5];
                // Digits are filled from the last position, so chars[0] holds the most significant
                // one.
                for (int k = 4; k >= 0; k--)
                {
                    chars[k] = (char)('!' + tuple % 85);
                    tuple /= 85;
                }
                sb.Append(chars, 0, n + 1);
            }
            if (_enforceMarks) sb.Append("~>");
            return sb.ToString();
        }

        public byte[] Decode(string text)
        {
            if (text.StartsWith("<~")) text = text.Substring(2);
            if (text.EndsWith("~>")) text = text.Substring(0, text.Length - 2);
            var result = new List<byte>();
            var group = new List<char>();
            foreach (char c in text)
            {
                if (char.IsWhiteSpace(c)) continue;
                // 'z' counts only between groups. Inside a group it falls through to the range
                // check and throws, because 'z' is above 'u'.
                if (c == 'z' && group.Count == 0) { result.AddRange(new byte[4]); continue; }
                if (c < '!' || c > 'u') throw new FormatException("Not an Ascii85 character: " + c);
                group.Add(c);
                if (group.Count == 5) { AddGroup(group, result); group.Clear(); }
            }
            if (group.Count > 0) AddGroup(group, result);
            return result.ToArray();
        }

        private static void AddGroup(List<char> group, List<byte> result)
        {
            int n = group.Count;
            // This is a ulong because five 'u' digits give 85^5 - 1 = 4437053124, which is above
            // uint's range. Padding with 'u' rounds the value up, so the kept bytes come out
            // right.
            ulong tuple = 0;
            for (int k = 0; k < 5; k++)
                tuple = tuple * 85 + (ulong)((k < n ? group[k] : 'u') - '!');
            // Only the top n-1 bytes are kept, starting with bits 31..24.
            for (int j = 0; j < n - 1; j++)
                result.Add((byte)(tuple >> (24 - 8 * j)));
        }

        /// <summary>Big-endian: the first byte is the highest.</summary>
        public static int ConvertBytesToInt(byte[] bytes)
        {
            int value = 0;
            // Each byte shifts the earlier ones left; for example, {1, 2} gives 0x0102 = 258. With
            // more than four bytes, the leading ones are shifted out.
            foreach (byte b in bytes)
                value = (value << 8) | b;
            return value;
        }

        public static byte[] ConvertIntToBytes(int value)
        {
            return new[] { (byte)(value >> 24), (byte)(value >> 16), (byte)(value >> 8), (byte)value };
        }
    }
}

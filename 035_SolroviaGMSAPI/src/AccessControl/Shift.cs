/*
 * Wraps a raw byte array of shift times and exposes ten slots, Monday to Sunday then three
 * holidays, each as a formatted time-range string. Each slot reads four consecutive bytes starting
 * at position*4, so every getter works only if the buffer holds at least 40 bytes. The same
 * document also declares an interface for getting server and database names, an activation URL and
 * a folder name.
 */
using System;

namespace Solrovia.GMS_API.AccessControl
{
    [Serializable()]
    public class Shift
    {
        /// <summary>
        /// Stored by reference from the constructor, so later changes to the caller's array show up
        /// in every getter.
        /// </summary>
        private byte[] m_buffer;

        public byte[] ShiftTimes
        {
            get { return m_buffer; }
        }

        public string Monday
        {
            get { return formatString(0); }
        }
        public string Tuesday
        {
            get { return formatString(1); }
        }
        public string Wednesday
        {
            get { return formatString(2); }
        }
        public string Thursday
        {
            get { return formatString(3); }
        }
        public string Friday
        {
            get { return formatString(4); }
        }
        public string Saturday
        {
            get { return formatString(5); }
        }
        public string Sunday
        {
            get { return formatString(6); }
        }
        public string Holiday1
        {
            get { return formatString(7); }
        }
        public string Holiday2
        {
            get { return formatString(8); }
        }
        public string Holiday3
        {
            get { return formatString(9); }
        }

        /// <summary>
        /// Bytes are unsigned, so the sum is zero only when all four are zero. Example: bytes {30,
        /// 8, 0, 17} give "08:30 - 17:00". A buffer that is too short throws
        /// IndexOutOfRangeException.
        /// </summary>
        private string formatString(int position)
        {
            if (m_buffer[position * 4 + 0] + m_buffer[position * 4 + 1] + m_buffer[position * 4 + 2] + m_buffer[position * 4 + 3] == 0)
                return string.Empty;

            // Each half prints the second byte of its pair before the first, and each value is
            // padded to two digits.
            return string.Format("{0}:{1} - {2}:{3}", m_buffer[position * 4 + 1].ToString("D02"), m_buffer[position * 4 + 0].ToString("D02"), m_buffer[position * 4 + 3].ToString("D02"), m_buffer[position * 4 + 2].ToString("D02"));
        }

        public Shift(byte[] buffer)
        {
            m_buffer = buffer;
        }
    }
}

namespace Solrovia.GMS_API
{
    public interface IGmsEnvironmentInfoProvider
    {
        Solrovia.GMS_API.Data.GMS_DB_ServerAndDatabaseNames GetServerAndDatabaseNames();
        String GetActivationUrlOfActiveGmsServer();
        String GetGmsFolderName();
    }
}

// Stand-in for the ProWatch SDK's BadManDB: the database connection settings and the binary ID
// type (GUID), written as "0x" and two upper-case hex digits per byte, as PwConstants holds them.
using System;
using System.Text;

namespace DravoVia.ProWatch.BadManDB
{
    public class DBConnection
    {
        public enum DatabaseType
        {
            SQLSERVER
        }

        public string Database { get; set; }
        public string Server { get; set; }
        public string CommServer { get; set; }
        public bool UseSecurity { get; set; }
        public DatabaseType DBType { get; set; }
        public string ApplicationName { get; set; }
        public string Userid { get; set; }
        public string Password { get; set; }
    }

    public class GUID
    {
        public GUID(byte[] binaryID)
        {
            BinaryID = binaryID;
        }

        public GUID(string id)
        {
            string hex = id.StartsWith("0x", StringComparison.OrdinalIgnoreCase) ? id.Substring(2) : id;
            BinaryID = new byte[hex.Length / 2];
            for (int i = 0; i < BinaryID.Length; i++)
                BinaryID[i] = Convert.ToByte(hex.Substring(i * 2, 2), 16);
        }

        public byte[] BinaryID { get; }

        public int Length => BinaryID.Length;

        public override string ToString()
        {
            StringBuilder sb = new StringBuilder("0x");
            foreach (byte b in BinaryID)
                sb.Append(b.ToString("X2"));
            return sb.ToString();
        }
    }
}

// Extension methods that the files of TelmeVan call: SQL connection, text, size and image helpers.
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.IO;
using Leadtools;
using Leadtools.Codecs;

namespace TelmeVan.Extensions
{
    public static class ConnectionTextAndImageExtensions
    {
        /// <summary>Opens the connection when it is not open; true when it is open afterwards.</summary>
        public static bool ConfirmConnection(this SqlConnection connection)
        {
            if (connection.State != ConnectionState.Open)
                connection.Open();
            return connection.State == ConnectionState.Open;
        }

        /// <summary>The last identity value made in this connection's scope (SELECT @@IDENTITY).</summary>
        public static object SelectIdentity(this SqlConnection connection)
        {
            using (var command = new SqlCommand("SELECT @@IDENTITY", connection))
                return command.ExecuteScalar();
        }

        /// <summary>Runs a query that takes no values on the connection, opening it when closed; the first column of the first row.</summary>
        public static object ExecuteScalar(this SqlConnection connection, string commandText)
        {
            ConfirmConnection(connection);
            using (var command = new SqlCommand(commandText, connection))
                return command.ExecuteScalar();
        }

        /// <summary>A CSV field: quoted, with inner quotes doubled, when it holds a comma, quote or line break.</summary>
        public static string ToCsvField(this string value)
        {
            if (value == null) return string.Empty;
            if (value.IndexOfAny(new[] { ',', '"', '\r', '\n' }) < 0) return value;
            return "\"" + value.Replace("\"", "\"\"") + "\"";
        }

        /// <summary>The name in square brackets, any "]" in it doubled.</summary>
        public static string Encapsulate(this string name)
        {
            return "[" + name.Replace("]", "]]") + "]";
        }

        public static Size ScaleToPercent(this Size size, float percent)
        {
            return new Size((int)(size.Width * percent / 100), (int)(size.Height * percent / 100));
        }

        /// <summary>True when either side is larger than the other size's.</summary>
        public static bool IsLargerThan(this Size size, Size other)
        {
            return size.Width > other.Width || size.Height > other.Height;
        }

        /// <summary>The image as JPEG bytes.</summary>
        public static byte[] ToBuffer(this RasterImage image)
        {
            using (var codecs = new RasterCodecs())
            using (var stream = new MemoryStream())
            {
                codecs.Save(image, stream, RasterImageFormat.Jpeg, 24);
                return stream.ToArray();
            }
        }
    }
}

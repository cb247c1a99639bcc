/*
 * Contracts that move cardholder photos. IDCardholderImage holds raw image bytes and a default
 * flag. The two map classes key either image paths or image records by cardholder ID.
 * ConvertToJson turns the path map into JSON text that is wrapped in parentheses and a semicolon.
 */
using TelmeVan.Premisys;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Linq;
using System.ComponentModel;
using System.Text;

namespace TelmeVan.Common.DataContracts
{
    [DataContract]
    public class IDCardholderImage
    {
        [DataMember]
        public ulong CardholderId { get; set; }

        [DataMember]
        public byte[] Image { get; set; }

        [DataMember]
        public bool IsDefault { get; set; }
    }

    [DataContract]
    public class IDCardholderImagePath
    {
        [DataMember]
        public Dictionary<ulong, string> MapCardholderIdsToImagePath { get; set; }

        public IDCardholderImagePath()
        {
            MapCardholderIdsToImagePath = new Dictionary<ulong, string>();
        }

        [Localizable(false)]
        public static string ConvertToJson(IDCardholderImagePath mapCardholderIdsToImagePath)
        {
            string jsonResult = string.Empty;
            StringBuilder sb = new StringBuilder();

            // The output has the shape ({"ImageMap": [ {"CardholderId": 5, "ImagePath":
            // "C:\\p.jpg"}]}); so it is JSON inside a parenthesised statement.
            sb.Append("({\"ImageMap\": [ ");
            foreach (KeyValuePair<ulong, string> mapCHID in mapCardholderIdsToImagePath.MapCardholderIdsToImagePath)
            {
                sb.Append("{");
                var cardHolderId = mapCHID.Key;
                // Each backslash is doubled so a path such as C:\p.jpg appears as C:\\p.jpg inside
                // the JSON string literal.
                var imagePath = mapCHID.Value.Replace("\\", "\\\\");
                sb.AppendFormat("\"CardholderId\": {0}, \"ImagePath\": \"{1}\"", cardHolderId, imagePath);
                sb.Append("},");
            }
            // This drops the comma after the last entry. On an empty map it drops the space after
            // "[" instead, which yields ({"ImageMap": []});.
            sb.Remove(sb.Length - 1, 1);
            sb.Append("]});");
            jsonResult = sb.ToString();

            return jsonResult;
        }
    }

    [DataContract]
    public class IDCardholderImageMap
    {
        [DataMember]
        public Dictionary<ulong, IDCardholderImage> MapCardholderIdsToImage { get; set; }

        public IDCardholderImageMap()
        {
            MapCardholderIdsToImage = new Dictionary<ulong, IDCardholderImage>();
        }
    }
}

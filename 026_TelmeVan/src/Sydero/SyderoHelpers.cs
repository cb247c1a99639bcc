/*
 * Static helpers for exchanging data with the Sydero Server and classifying Engage locks. They
 * turn alert flags into server event codes, serialize data-contract models to and from JSON,
 * convert between hex strings and bytes, and encrypt or decrypt hex payloads with AES-256 in CBC
 * mode. They also format times for the server and check HTTP status codes. The nested
 * EngageModelHelper resolves a lock's model type in stages: first from its namespace id through
 * fixed tables, then from the database, where it finds the reader row by lock identifier and reads
 * either an edge device record or the lock's stored properties JSON. Each database lookup opens
 * and disposes its own PremisysDataContext, so the read-only lookup tables are the only state the
 * calls share.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Runtime.Serialization.Json;
using System.Security.Cryptography;
using System.Text;
using TelmeVan.Premisys;
using Newtonsoft.Json.Linq;

namespace TelmeVan.Sydero
{
    public static class SyderoHelpers
    {
        /// <summary>
        /// Used to convert the AlertSelection enum to a meaningful list of values to pass to Sydero Server.
        /// </summary>
        private static readonly Dictionary<AlertSelection, int> AlertEventDictionary =
            new Dictionary<AlertSelection, int>
            {
                {AlertSelection.LowBattery, 0x100},
                {AlertSelection.CriticalBattery, 0x101},
                {AlertSelection.UserDatabaseCorrupt, 0x604},
                {AlertSelection.ForcedDoorAlert, 0x700},
                {AlertSelection.TamperAlert, 0x702},
                {AlertSelection.MagneticTamperAlert, 0x703},
                {AlertSelection.ReaderTamperAlert, 0x713}
            };
        /// <summary>
        /// Convert a list of selections (Flags) to the list representation the Sydero Server expects.
        /// </summary>
        /// <param name="alerts"></param>
        /// <returns></returns>
        public static IEnumerable<int> AlertSelectionToList(AlertSelection alerts)
        {
            // Every defined AlertSelection value but None must have an entry in AlertEventDictionary, or
            // enumerating the result throws KeyNotFoundException; DoorForced, another name of
            // ForcedDoorAlert, is counted once. The query runs lazily on each enumeration. Example:
            // LowBattery | TamperAlert (17) yields 0x100 and 0x702; an empty selection (0) yields an
            // empty sequence.
            return Enum.GetValues(typeof(AlertSelection))
                .Cast<AlertSelection>()
                .Distinct()
                .Where(a => a != AlertSelection.None && (alerts & a) == a)
                .Select(a => AlertEventDictionary[a]);
        }

        /// <summary> 
        /// Used to serialize the entities to JSON format for sending to Sydero. 
        /// </summary> 
        public static string JsonSerializer<T>(T t)
        {
            // DataContractJsonSerializer writes only [DataMember] properties, under their Name
            // when one is given, and sorts members without an Order by name. An NdeAutoUnlockLock
            // therefore comes out with keys in the order action, days, strtHr, strtMn.
            var serializer = new DataContractJsonSerializer(typeof(T));
            var data = new MemoryStream();
            serializer.WriteObject(data, t);
            // The serializer writes UTF-8 bytes, so the buffer is decoded with the same encoding
            // to get the JSON text.
            var jsonString = Encoding.UTF8.GetString(data.ToArray());
            data.Close();
            return jsonString;
        }

        /// <summary>
        /// Reverses JsonSerializer: the string is encoded back to UTF-8 bytes and read as a T using
        /// the same data member names, so JSON keys must match those names exactly. Malformed input
        /// makes ReadObject throw.
        /// </summary>
        public static T JsonDeserialize<T>(string jsonString)
        {
            var ser = new DataContractJsonSerializer(typeof(T));
            var stream = new MemoryStream(Encoding.UTF8.GetBytes(jsonString));
            var data = (T)ser.ReadObject(stream);

            return data;
        }

        /// <summary>
        /// Turns each pair of hex characters into one byte through Convert.ToByte in base 16, e.g.
        /// "0A1F" gives {0x0A, 0x1F}. Unlike ConvertHexStringToByteArray it has no length check, so
        /// an odd length makes the final Substring call throw.
        /// </summary>
        public static byte[] ParseHexString(String hexString)
        {
            var lenHexString = hexString.Length;
            var bytes = new byte[lenHexString / 2];
            for (var i = 0; i < lenHexString; i += 2)
                bytes[i / 2] = Convert.ToByte(hexString.Substring(i, 2), 16);
            return bytes;
        }
        #region Extension methods 

        /// <summary>
        /// Treats self as UTC and shifts it into the named Windows time zone, with that zone's
        /// daylight saving rules applied. An unknown id throws TimeZoneNotFoundException, and a
        /// DateTime whose Kind is Local makes ConvertTimeFromUtc throw ArgumentException.
        /// </summary>
        public static DateTime ToLocalTime(this DateTime self, string timeZoneId)
        {
            var timeInfo = TimeZoneInfo.FindSystemTimeZoneById(timeZoneId);
            var result = TimeZoneInfo.ConvertTimeFromUtc(self, timeInfo);
            return result;
        }

        public static string ToSyderoServerDateTime(this DateTime self)
        {
            // Produces a 14-digit string with a 24-hour clock and no separators or zone, so a time
            // of 2:05:09 PM ends in 140509. Callers must convert to the wanted zone first.
            return self.ToString("yyyyMMddHHmmss");
        }

        #endregion Extension methods 

        /// <summary>
        /// Key, IV and payload are all hex text. A 256-bit key needs 64 hex digits, and the 128-bit
        /// block size needs a 32-digit IV. The result is the ciphertext as uppercase hex.
        /// </summary>
        public static string EncryptDataToAes256(string key, string iv, string payload)
        {
            string result;

            // With PaddingMode.None the payload must be a whole number of 16-byte blocks (a
            // multiple of 32 hex digits); otherwise TransformFinalBlock throws
            // CryptographicException. The ciphertext is then exactly as long as the payload.
            using (var cryptoProvider = new AesCryptoServiceProvider
            {
                BlockSize = 128,
                KeySize = 256,
                Mode = CipherMode.CBC,
                Padding = PaddingMode.None,
                Key = ConvertHexStringToByteArray(key),
                IV = ConvertHexStringToByteArray(iv)
            })
            {
                var cTransform = cryptoProvider.CreateEncryptor(cryptoProvider.Key, cryptoProvider.IV);

                var payLoad = ConvertHexStringToByteArray(payload);

                var encryptedBytes = cTransform.TransformFinalBlock(payLoad, 0, payLoad.Length);

                cTransform.Dispose();

                // BitConverter.ToString yields pairs such as "0A-1F"; removing the dashes leaves
                // the uppercase hex "0A1F".
                result = BitConverter.ToString(encryptedBytes).Replace("-", string.Empty);
            }

            return result;
        }


        /// <summary>
        /// Mirror of EncryptDataToAes256 with the same key, IV and block rules. The output is the
        /// plaintext bytes as uppercase hex, not decoded text, and since no padding is stripped it
        /// has the same length as the input.
        /// </summary>
        public static string DecryptDataFromAes256(string key, string iv, string payload)
        {
            string result;

            using (var cryptoProvider = new AesCryptoServiceProvider
            {
                BlockSize = 128,
                KeySize = 256,
                Mode = CipherMode.CBC,
                Padding = PaddingMode.None,
                Key = ConvertHexStringToByteArray(key),
                IV = ConvertHexStringToByteArray(iv)
            })
            {
                var cTransform = cryptoProvider.CreateDecryptor(cryptoProvider.Key, cryptoProvider.IV);

                var encryptedBytes = ConvertHexStringToByteArray(payload);

                var payLoad = cTransform.TransformFinalBlock(encryptedBytes, 0, encryptedBytes.Length);

                cTransform.Dispose();

                result = BitConverter.ToString(payLoad).Replace("-", string.Empty);
            }

            return result;
        }


        /// <summary>
        /// Rejects odd-length input up front with an ArgumentException that quotes the string. It
        /// then parses each two-digit pair in invariant culture, accepting upper- or lowercase
        /// digits, so "A0ff" gives {0xA0, 0xFF}; any non-hex character makes byte.Parse throw
        /// FormatException.
        /// </summary>
        public static byte[] ConvertHexStringToByteArray(string hexString)
        {
            if (hexString.Length % 2 != 0)
            {
                throw new ArgumentException(string.Format(CultureInfo.InvariantCulture, "The binary key cannot have an odd number of digits: {0}", hexString));
            }

            var hexAsBytes = new byte[hexString.Length / 2];
            for (var index = 0; index < hexAsBytes.Length; index++)
            {
                var byteValue = hexString.Substring(index * 2, 2);
                hexAsBytes[index] = byte.Parse(byteValue, NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            }

            return hexAsBytes;
        }

        public static bool IsSuccessStatusCode(HttpStatusCode statusCode)
        {
            // Inclusive 2xx range: 200 and 204 pass, while 199 and 302 fail.
            return ((int)statusCode >= 200) && ((int)statusCode <= 299);
        }

        /// <summary>
        /// Values used in mapping Engage models to Telmevan namespaces
        /// </summary>
        public static class EngageModelHelper
        {
            /// <summary>
            /// Top-level types of Sydero Engage locks
            /// </summary>
            public enum EngageModelType
            {
                /// <summary>
                /// Unknown is the default value, so a failed TryGetValue on the type tables yields
                /// it, and GetModelType(short, string) relies on that to fall back to a model
                /// lookup.
                /// </summary>
                Unknown = 0,
                Nde = 1, //NDE
                Control = 2, // BE467-ZW15LL, FE467-ZW15LL
                Le = 3, // LEMS, LEMB, LEMD
                Rmru = 4, // RM, RU
                Cte = 5 //CTE
            }

            /// <summary>
            /// All supported Engage models
            /// </summary>
            public enum EngageModel
            {
                /// <summary>
                /// Values from EdgeDeviceInformations.Model are cast straight to this enum in
                /// GetModel, so renumbering members would change how stored numbers are read.
                /// Unknown, as the default, is also what a failed EngageModelDictionary lookup
                /// leaves.
                /// </summary>
                Unknown = 0,
                Nde = 1, // NDE-200-113 BLEB
                Be467 = 2, // BE467-ZW15LL
                Fe410 = 3, // FE410-ZW15 (BQ
                Lems = 4, // LEMS-BD
                Lemb = 5, // LEMB-BD
                Lemd = 6, // LEMD-BD
                Rm = 7, // RM 733
                Ru = 8, // RU 734
                Rmru = 9, // RMRU
                Cte = 10, // CTE
                Gwe = 11, // GWE
                Mt20W = 12, // MT-20W
                Be467b = 13, // BE467-ZW15LL-BLEB
                Fe410b = 14, // FE410-ZW15-BLEB
                Ndeb = 15, // NDE-200-113 BLEB
                Lebms = 16, // LEMS
                Lebmb = 17, // LEMB
                Lebmd = 18, // LEMD

                // The RMRU model the context menu tests for a locally wired lock: the next free
                // number.
                RMRU_2_Local = 19,
            }

            /// <summary>
            /// Uses the first reader whose LockIdentifier equals deviceId. With no such reader it
            /// returns Unknown without a model lookup; otherwise it continues with that reader's
            /// namespace id.
            /// </summary>
            public static EngageModelType GetModelType(string deviceId)
            {
                using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var namespaceId = ctx.AccessControlReaders
                        .FirstOrDefault(x => x.LockIdentifier == deviceId)?.NamespaceId;

                    return namespaceId.HasValue
                        ? GetModelType(namespaceId.Value, deviceId)
                        : EngageModelType.Unknown;
                }
            }
            /// <summary>
            /// The namespace table wins when it has an entry, so 184 gives Control without any
            /// database access. A namespace missing from the table, or mapped to Unknown, falls
            /// back to the model stored for the device, which is then mapped to a type.
            /// </summary>
            public static EngageModelType GetModelType(short namespaceId, string deviceId)
            {
                EngageModelType modelType;

                NamespaceIdEngageModelTypeDictionary.TryGetValue(namespaceId, out modelType);

                if (modelType == EngageModelType.Unknown)
                {
                    var model = GetModel(namespaceId, deviceId);
                    modelType = GetModelType(model);
                }

                return modelType;
            }

            /// <summary>
            /// Models without an entry in EngageModelModelTypeDictionary, such as Rmru, Gwe, Mt20W
            /// or RMRU_2_Local, come back as Unknown.
            /// </summary>
            public static EngageModelType GetModelType(EngageModel model)
            {
                EngageModelType modelType;

                EngageModelModelTypeDictionary.TryGetValue(model, out modelType);

                return modelType;
            }

            /// <summary>
            /// Same reader lookup as GetModelType(string), stopping at the model instead of its
            /// type.
            /// </summary>
            public static EngageModel GetModel(string deviceId)
            {
                using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var namespaceId = ctx.AccessControlReaders
                        .FirstOrDefault(x => x.LockIdentifier == deviceId)?.NamespaceId;

                    return namespaceId.HasValue
                        ? GetModel(namespaceId.Value, deviceId)
                        : EngageModel.Unknown;
                }
            }

            /// <summary>
            /// For namespaces IsLinkedDevice accepts, the numeric model is read from the edge
            /// device record. For the rest, the lockPrmtrs.mdl value in the lock's properties JSON
            /// is matched against the lowercase keys of EngageModelDictionary; the match is
            /// case-sensitive, and a miss leaves Unknown.
            /// </summary>
            public static EngageModel GetModel(short namespaceId, string deviceId)
            {
                var model = EngageModel.Unknown;

                using (var ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    if (IsLinkedDevice(namespaceId))
                    {
                        var info = ctx.EdgeDeviceInformations.FirstOrDefault(x => x.EdgeDeviceId == deviceId);
                        if (info?.Model != null)
                        {
                            model = (EngageModel)info.Model.Value;
                        }
                    }
                    else
                    {
                        // SingleOrDefault throws if the lock has more than one message row, and
                        // gives null when it has none.
                        var propertiesJson = ctx.NdeDbMessages.Where(ndm => ndm.LockId == deviceId).Select(ndm => ndm.PropertiesJson).SingleOrDefault();
                        var engageModelKey = propertiesJson != null ? ExtractEngageModelFromPropertiesJson(propertiesJson) : null;
                        if (engageModelKey != null)
                            EngageModelDictionary.TryGetValue(engageModelKey, out model);
                    }
                }

                return model;
            }

            /// <summary>
            /// Lists the namespace ids whose model comes from edge device information rather than
            /// from lock properties.
            /// </summary>
            static bool IsLinkedDevice(short nameSpaceId)
            {
                return nameSpaceId == 182 || nameSpaceId == 184 || nameSpaceId == 210 || nameSpaceId == 212 | nameSpaceId == 186;
            }

            /// <summary>
            /// Reads the string at lockPrmtrs, then mdl. It returns an empty string when either
            /// level is absent, and also when the text is not valid JSON, after passing the parse
            /// error to the application's exception handler.
            /// </summary>
            public static string ExtractEngageModelFromPropertiesJson(string propertiesJson)
            {
                try
                {
                    var o = JObject.Parse(propertiesJson);
                    var eventValue = o["lockPrmtrs"]?["mdl"]?.Value<string>();

                    return eventValue ?? string.Empty;
                }
                catch (Newtonsoft.Json.JsonReaderException ex)
                {
                    AppContext.One.ExHandler.Handle(ex);
                    return string.Empty;
                }
            }

            // The BE467 and FE410 models and their BLE variants are treated the same internally
            readonly static IReadOnlyCollection<string> SchlageControlModels = new List<string>
            {
                "be467", "fe410", "be467b", "fe410b"
            };

            /// <summary>
            /// Collapses the four control models to "SC" regardless of case, so "BE467B" gives
            /// "SC". Any other value, including null, is returned unchanged.
            /// </summary>
            public static string GetSchlageControlString(string model)
            {
                return SchlageControlModels.Any(s => string.Equals(s, model, StringComparison.InvariantCultureIgnoreCase))
                    ? "SC" : model;
            }

            /// <summary>
            /// Gives null when the lock has no message row and an empty string when the JSON lacks
            /// a model. As in GetModel, more than one row makes SingleOrDefault throw.
            /// </summary>
            public static string GetModelFromPropertiesJson(string deviceId)
            {
                using (PremisysDataContext ctx = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    var propertiesJson = ctx.NdeDbMessages.Where(ndm => ndm.LockId == deviceId).Select(ndm => ndm.PropertiesJson).SingleOrDefault();
                    if (propertiesJson != null)
                    {
                        return ExtractEngageModelFromPropertiesJson(propertiesJson);
                    }
                }

                return null;
            }

            /// <summary>
            /// Uses the first two characters, upper-cased, as the key. When they are "A0", the next
            /// two are used instead, so "a0e2…" looks up "E2" and gives "be467b". An unmatched
            /// prefix gives an empty string, and input too short for a Substring call throws
            /// ArgumentOutOfRangeException.
            /// </summary>
            public static string GetModelFromSerialNumber(string serialNumber)
            {
                var key = serialNumber.Substring(0, 2).ToUpper();
                if (key == "A0")
                {
                    key = serialNumber.Substring(2, 2).ToUpper();
                }

                string model;

                return !SerialNumberModelDictionary.TryGetValue(key, out model) ? string.Empty : model;
            }

            /// <summary>
            /// Used to determine the top-level type of an Engage lock
            /// </summary>
            private static readonly Dictionary<string, EngageModelType> EngageModelTypeDictionary =
                new Dictionary<string, EngageModelType>
                {
                    {"nde", EngageModelType.Nde},
                    {"control", EngageModelType.Control},
                    {"le", EngageModelType.Le},
                    {"rmru", EngageModelType.Rmru},
                    {"cte", EngageModelType.Cte}
                };

            /// <summary>
            /// Map model names to TelmeVan namespaces
            /// </summary>
            private static readonly Dictionary<string, EngageModel> EngageModelDictionary =
                new Dictionary<string, EngageModel>
                {
                    {"nde", EngageModel.Nde},
                    {"ndeb", EngageModel.Ndeb},
                    {"be467", EngageModel.Be467},
                    {"fe410", EngageModel.Fe410},
                    {"be467b", EngageModel.Be467b},
                    {"fe410b", EngageModel.Fe410b},
                    {"lems", EngageModel.Lems},
                    {"lemb", EngageModel.Lemb},
                    {"lemd", EngageModel.Lemd},
                    {"lebms", EngageModel.Lebms},
                    {"lebmb", EngageModel.Lebmb},
                    {"lebmd", EngageModel.Lebmd},
                    {"rm", EngageModel.Rm},
                    {"ru", EngageModel.Ru},
                    {"cte", EngageModel.Cte}
                };

            /// <summary>
            /// Map from TelmeVan namespace to EngageModelType
            /// </summary>
            public static readonly Dictionary<short, EngageModelType> NamespaceIdEngageModelTypeDictionary =
                new Dictionary<short, EngageModelType>
                {
                    {170, EngageModelType.Nde}, // Keyless entry without number pad
                    {182, EngageModelType.Nde}, // Keyless entry with number pad
                    {183, EngageModelType.Nde}, // Keyless entry with number pad and bio
                    {184, EngageModelType.Control}, // Control BE467
                    {185, EngageModelType.Control}, // Control FE410
                    {186, EngageModelType.Le}, // Exit LEMS, LEMB, and LEMD
                    {187, EngageModelType.Le}, // Passage LEMS, LEMB, and LEMD
                    {209, EngageModelType.Rmru}, // Recessed Mount Reader (RM) version
                    {210, EngageModelType.Rmru}, // Wall Mount Reader (RU) version
                    {211, EngageModelType.Rmru}, // Multi-Technology NFC Wallmount version
                    {212, EngageModelType.Cte}, // Standalone CTE
                    {213, EngageModelType.Cte}, // Linked CTE
                };

            /// <summary>
            /// Map from EngageModel to EngageModelType
            /// </summary>
            public static readonly Dictionary<EngageModel, EngageModelType> EngageModelModelTypeDictionary =
                new Dictionary<EngageModel, EngageModelType>
                {
                    {EngageModel.Unknown,  EngageModelType.Unknown},
                    {EngageModel.Nde,  EngageModelType.Nde},
                    {EngageModel.Ndeb,  EngageModelType.Nde},
                    {EngageModel.Be467,  EngageModelType.Control},
                    {EngageModel.Fe410,  EngageModelType.Control},
                    {EngageModel.Be467b,  EngageModelType.Control},
                    {EngageModel.Fe410b,  EngageModelType.Control},
                    {EngageModel.Lems,  EngageModelType.Le},
                    {EngageModel.Lemb,  EngageModelType.Le},
                    {EngageModel.Lemd,  EngageModelType.Le},
                    {EngageModel.Lebms,  EngageModelType.Le},
                    {EngageModel.Lebmb,  EngageModelType.Le},
                    {EngageModel.Lebmd,  EngageModelType.Le},
                    {EngageModel.Rm,  EngageModelType.Rmru},
                    {EngageModel.Ru,  EngageModelType.Rmru},
                    {EngageModel.Cte,  EngageModelType.Cte}
                };

            /// <summary>
            /// Map serial number prefix to model string
            /// </summary>
            private static readonly Dictionary<string, string> SerialNumberModelDictionary =
                            new Dictionary<string, string>
                            {
                                {"A1", "nde"},
                                {"A2", "ndeb"},
                                {"B1", "gwe"},
                                {"C1", "mt-20w"},
                                {"C2", "mt-20w"},
                                {"E1", "be467"},
                                {"E2", "be467b"},
                                {"F1", "le"},
                                {"F2", "leb"},
                                {"11", "rmru"},
                                {"21", "cte"}
            };

        }

        /// <summary>
        /// Alerts that can be selected for reporting by the Sydero Server.
        /// </summary>
        [Flags]
        public enum AlertSelection : long
        {
            /// <summary>
            /// Each flag but None must be a distinct power of two for the mask test in
            /// AlertSelectionToList. Any new value also needs an AlertEventDictionary entry.
            /// </summary>
            None = 0L,
            /// <summary>
            /// Flags combine with |; for example, LowBattery | CriticalBattery is 3, which
            /// AlertSelectionToList turns into 0x100 and 0x101.
            /// </summary>
            LowBattery = 1L,
            CriticalBattery = 2L,
            UserDatabaseCorrupt = 4L,
            ForcedDoorAlert = 8L,
            TamperAlert = 16L,
            MagneticTamperAlert = 32L,
            ReaderTamperAlert = 64L,
            /// <summary>The name the ENGAGE lock dialog uses for ForcedDoorAlert.</summary>
            DoorForced = ForcedDoorAlert,
        }
    }
}

/*
 * Carries a text message in a serializable data contract, usable as a fault payload for a missing
 * file.
 */
namespace TelmeVan.Common.DataContracts
{
    [System.Runtime.Serialization.DataContract]
    public class FileNotFoundFault
    {
        public FileNotFoundFault(string message)
        {
            Message = message;
        }
        [System.Runtime.Serialization.DataMember]
        public string Message { get; set; }
    }
}

/*
 * Message contract that carries the requested file name and its IDFileType in the message body.
 */
using System.ServiceModel;

namespace TelmeVan.Common.DataContracts
{
    [MessageContract]
    public class DownloadRequest
    {
        [MessageBodyMember]
        public string FileName;
        [MessageBodyMember]
        public IDFileType FileType;
    }
}

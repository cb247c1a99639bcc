/*
 * WCF message contract that sends file details as a must-understand header and the content as a
 * stream body. Dispose closes the stream and clears it, so repeat calls do nothing.
 */
using System;
using System.ServiceModel;
using System.IO;

namespace TelmeVan.Common.DataContracts
{ 
    [MessageContract]
    public class RemoteFileInfo : IDisposable
    {
        [MessageHeader(MustUnderstand=true)]
        public IDFileInfo FileInfo;
 
        [MessageBodyMember(Order = 1)]
        public Stream FileByteStream;
 
        public void Dispose()
        {
            if (FileByteStream != null)
            {
                FileByteStream.Close();
                FileByteStream = null;
            }
        }
    }
}

/*
 * Ties an SCP type id and a channel id to a port number, a TR string marked not for translation,
 * and an SIO driver number. All of these are fixed at construction.
 */
using System.ComponentModel;

namespace TelmeVan.LookupTables
{
    public class SCPChannelTable
    {
        /// <summary>
        /// scpTypeId, scpChannelId and port are adjacent ints, so the compiler doesn't check their
        /// order at a call site.
        /// </summary>
        public SCPChannelTable(
            int scpTypeId,
            int scpChannelId,
            int port, 
            [Localizable(false)]
            string tr, 
            int sioDriver)
        {
            SCPTypeId = scpTypeId;
            SCPChannelId = scpChannelId;
            Port = port;
            TR = tr;
            SIODriver = sioDriver;
        }

        public int SCPTypeId { get; private set; }
        public int SCPChannelId { get; private set; }
        public int Port { get; private set; }
        public string TR { get; private set; }
        public int SIODriver { get; private set; }
    }
}

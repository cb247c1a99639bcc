/*
 * Holds a card delete command for one SCP and converts it to a zero-padded BinaryFormatter byte
 * form. Deserialize can read that form back through CommandDataBinder. EnqueueCommand looks up the
 * cardholder for a details line and queues the bytes as DeleteCard_GeneralAccess. Equality depends
 * only on the card number and the SCP number.
 */
namespace TelmeVan.Access.Common
{
    using System.ComponentModel;
    using TelmeVan;
    using TelmeVan.Cardholders;
    using TelmeVan.Premisys;
    using TelmeVan.Extensions;
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Globalization;
    using System.IO;
    using System.Runtime.Serialization.Formatters.Binary;
    using System.Runtime.InteropServices;

    [Serializable, StructLayout(LayoutKind.Sequential, Pack=4)]
    public struct MERC_CMD_CARD_DELETE
    {
        public short SCPNumber;
        /// <summary>
        /// With Pack=4 this long starts at offset 4, after two padding bytes following the short.
        /// </summary>
        public long CardNumber;

        /// <summary>
        /// Serializes the this instance.
        /// </summary>
        /// <returns>The serialized bytes for the this instance.</returns>
        public byte[] Serialize()
        {
            MemoryStream stream = new MemoryStream(2048);
            BinaryFormatter formatter = new BinaryFormatter();

            formatter.Serialize(stream, this);

            long size = stream.Position;

            // Rounds the length up to the next multiple of 16. For example, 183 written bytes
            // become 192, and the extra bytes stay zero because Read copies only the 183 bytes the
            // stream holds.
            while ((size % 16) != 0)
            {
                size++;
            }

            byte[] buffer = new byte[size];

            // Rewinds before copying, since Serialize left Position at the end of the data.
            stream.Position = 0;
            stream.Read(buffer, 0, (int)size);

            return buffer;
        }

        /// <summary>
        /// Deserializes a this instance from the specified buffer.
        /// </summary>
        /// <param name="buffer">The buffer.</param>
        /// <returns>The this instance that was deserialized.</returns>
        public static MERC_CMD_CARD_DELETE Deserialize(byte[] buffer)
        {
            BinaryFormatter formatter = new BinaryFormatter();
            // Only MERC_CMD_CARD_DELETE and its nested types bind, so padded buffers from this
            // struct are read back while other command types raise SerializationException.
            formatter.Binder = new CommandDataBinder(typeof(MERC_CMD_CARD_DELETE));
            MemoryStream stream = new MemoryStream(buffer);

            MERC_CMD_CARD_DELETE obj = (MERC_CMD_CARD_DELETE)formatter.Deserialize(stream);

            return obj;
        }

        /// <summary>
        /// Determines whether the specified <see cref="System.Object"/> is equal to this instance.
        /// </summary>
        /// <param name="obj">The <see cref="System.Object"/> to compare with this instance.</param>
        /// <returns><c>true</c> if the specified <see cref="System.Object"/> is equal to this instance; otherwise, <c>false</c>.</returns>
        public override bool Equals(object obj)
        {
            bool isEqual = false;

            if (obj is MERC_CMD_CARD_DELETE)
            {
                MERC_CMD_CARD_DELETE anOtherConfig = (MERC_CMD_CARD_DELETE)obj;

                // Two deletes are equal exactly when both the card number and the SCP number
                // match.
                isEqual = ((this.CardNumber == anOtherConfig.CardNumber) &&
                           (this.SCPNumber == anOtherConfig.SCPNumber));
            }

            return isEqual;
        }
        [SuppressMessage("Microsoft.Globalization", "CA1305:SpecifyIFormatProvider", MessageId="System.Int32.ToString", Justification="System Resource Information :: Current Culture Specific"), Localizable(false)]
        public TelmeVan.Premisys.MercuryCommandQueue EnqueueCommand(out string controllerName, out string details, out byte[] commandData)
        {
            // A null result leaves the generic resource text in details.
            Cardholders.Cardholder cardholder =
                Cardholders.Cardholder.ReadByCard(this.CardNumber);

            // For example, card 4711 with no cardholder gives 'Card Delete: ', then the
            // UnknownQueueDetails text, then ' - (4711)'.
            details = string.Format(CultureInfo.CurrentCulture, "Card Delete: {0} - ({1})", TelmeVan.Access.Common.Properties.Resources.UnknownQueueDetails, this.CardNumber);
            // Placeholder, overwritten with the queue entry's controller name once Create returns.
            controllerName = "Unknown Controller";
            commandData = this.Serialize();

            if (cardholder != null)
            {
                details = string.Format(CultureInfo.CurrentCulture, "Card Delete: {0} - ({1})", cardholder.CommandQueueDetails, this.CardNumber);
            }

            // Queued as DeleteCard_GeneralAccess for the panel numbered by SCPNumber.
            TelmeVan.Premisys.MercuryCommandQueue queue = TelmeVan.Premisys.MercuryCommandQueue.Create(this.SCPNumber,
                                                                MercuryCommandQueue.PanelCommandType.DeleteCard_GeneralAccess, details, commandData);

            controllerName = queue.ControllerName;

            return queue;
        }

    }
}

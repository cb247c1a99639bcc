/*
 * Holds an add-or-edit card command for one SCP and converts it to and from a BinaryFormatter byte
 * form for a command queue. EnqueueCommand serializes the instance and builds a details line from
 * the cardholder found by card number. It then creates the queue entry through
 * MercuryCommandQueue.Create. Deserialize reverses Serialize, but CommandDataBinder lets it bind
 * only this struct and its nested types. Equals compares the scalar fields, the PIN and the three
 * short arrays.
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
    public struct MERC_CMD_CARD_CREATE
    {
        private const int MAX_PIN_EXTD = 15;
        /// <summary>
        /// Public and reused by the nested StringSizeConst128AsString as its byte length, so
        /// changing it changes both the access level count and each freeform entry.
        /// </summary>
        public const int MAX_ALVL_EXTD = 128;
        private const int MAX_ULVL = 8;
        private const int MAX_ACR_PER_SCP = 64;
        public int LastModified;                // Host Modified; set by host software
        public short scp_number;                // SCP ID number
        public short flags;                     // Flags
        public long card_number;                // Card Number
        public int issue_code;                  // Issue code data
        /// <summary>
        /// SizeConst is MAX_PIN_EXTD+1, which is 16, so a 15-digit PIN fits with its terminator
        /// when marshalled.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst=MAX_PIN_EXTD+1)]
        public string pin;                      //15 digit PIN
        /// <summary>
        /// MarshalAs sizes apply only to interop marshalling. Serialize stores alvl, user_level and
        /// alvl_prec at whatever length they hold, and nothing here checks them against the
        /// SizeConst values.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = MAX_ALVL_EXTD)]
        public short[] alvl;                    // 128 Access Levels data
        public short apb_loc;                   // APB data
        public short use_count;                 // use limit data
        public int act_time;
        public int dact_time;                   // Expiration date
        public ushort vac_date;                 // Vacation Date
        public short vac_days;                  // Vacation Days
        public ushort tmp_date;                 // Temporary Date
        public short tmp_days;                  // Temporary Days
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = MAX_ULVL)]
        public short[] user_level;              // 8 user levels
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = MAX_ACR_PER_SCP)]
        public short[] alvl_prec;
        public short asset_group;

        /// <summary>
        /// Eight entries of 128 bytes each when marshalled. Equals does not compare them.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 8)]
        public StringSizeConst128AsString[] freeform;
        /// <summary>
        /// Serializes the this instance.
        /// </summary>
        /// <returns>The serialized bytes for the this instance.</returns>
        public byte[] Serialize()
        {
            // 2048 is only a starting capacity; the stream grows if the formatter writes more.
            MemoryStream stream = new MemoryStream(2048);
            BinaryFormatter formatter = new BinaryFormatter();

            formatter.Serialize(stream, this);

            // After serializing, Position equals the number of bytes written, so the buffer is
            // exactly that long.
            long size = stream.Position;

            byte[] buffer = new byte[size];

            // Rewinds before copying the written bytes back out.
            stream.Position = 0;
            stream.Read(buffer, 0, (int)size);

            return buffer;
        }

        /// <summary>
        /// Deserializes a this instance from the specified buffer.
        /// </summary>
        /// <param name="buffer">The buffer.</param>
        /// <returns>The this instance that was deserialized.</returns>
        public static MERC_CMD_CARD_CREATE Deserialize(byte[] buffer)
        {
            BinaryFormatter formatter = new BinaryFormatter();
            // Only MERC_CMD_CARD_CREATE and types nested in it bind; any other type name in the
            // buffer raises SerializationException.
            formatter.Binder = new CommandDataBinder(typeof(MERC_CMD_CARD_CREATE));
            // A null buffer fails here with ArgumentNullException from the MemoryStream
            // constructor.
            MemoryStream stream = new MemoryStream(buffer);

            // The cast throws InvalidCastException if the root object is a nested type rather than
            // this struct.
            MERC_CMD_CARD_CREATE obj = (MERC_CMD_CARD_CREATE)formatter.Deserialize(stream);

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

            if (obj is MERC_CMD_CARD_CREATE)
            {
                MERC_CMD_CARD_CREATE anOtherConfig = (MERC_CMD_CARD_CREATE)obj;

                // The pin comparison is ordinal string equality, so a null pin equals only another
                // null pin.
                if ((this.act_time == anOtherConfig.act_time)
                    && (this.apb_loc == anOtherConfig.apb_loc)
                    && (this.asset_group == anOtherConfig.asset_group)
                    && (this.card_number == anOtherConfig.card_number)
                    && (this.dact_time == anOtherConfig.dact_time)
                    && (this.flags == anOtherConfig.flags)
                    && (this.issue_code == anOtherConfig.issue_code)
                    && (this.LastModified == anOtherConfig.LastModified)
                    && (this.pin == anOtherConfig.pin)
                    && (this.scp_number == anOtherConfig.scp_number)
                    && (this.tmp_date == anOtherConfig.tmp_date)
                    && (this.tmp_days == anOtherConfig.tmp_days)
                    && (this.use_count == anOtherConfig.use_count)
                    && (this.vac_date == anOtherConfig.vac_date)
                    && (this.vac_days == anOtherConfig.vac_days)
                    && (this.alvl.ElementsEqual(anOtherConfig.alvl))
                    && (this.alvl_prec.ElementsEqual(anOtherConfig.alvl_prec))
                    && (this.user_level.ElementsEqual(anOtherConfig.user_level)))
                {
                    isEqual = true;
                }
            }

            return isEqual;
        }
        [SuppressMessage("Microsoft.Globalization", "CA1305:SpecifyIFormatProvider", MessageId="System.Int32.ToString", Justification="System Resource Information :: Current Culture Specific"), Localizable(false)]
        public TelmeVan.Premisys.MercuryCommandQueue EnqueueCommand(out string controllerName, out string details, out byte[] commandData)
        {
            // A null result means no cardholder holds this card number, and the details line keeps
            // the generic resource text.
            Cardholders.Cardholder cardholder =
                Cardholders.Cardholder.ReadByCard(this.card_number);

            // For example, card 12345 with no cardholder gives 'Card Add/Edit: ', then the
            // UnknownQueueDetails text, then ' - (12345)'.
            details = string.Format(CultureInfo.CurrentCulture, "Card Add/Edit: {0} - ({1})", TelmeVan.Access.Common.Properties.Resources.UnknownQueueDetails, this.card_number);
            // Placeholder only; it is replaced by the queue entry's controller name once Create
            // returns.
            controllerName = "Unknown Controller";
            // The same serialized bytes go into the queue entry and back to the caller through
            // commandData.
            commandData = this.Serialize();

            if (cardholder != null)
            {
                details = string.Format(CultureInfo.CurrentCulture, "Card Add/Edit: {0} - ({1})", cardholder.CommandQueueDetails, this.card_number);
            }

            // Queued as AddEditCard_MxmAccess for the panel numbered by scp_number.
            TelmeVan.Premisys.MercuryCommandQueue queue = TelmeVan.Premisys.MercuryCommandQueue.Create(this.scp_number,
                                                                MercuryCommandQueue.PanelCommandType.AddEditCard_MxmAccess, details, commandData);

            controllerName = queue.ControllerName;

            return queue;
        }
        [Serializable]
        [StructLayout(LayoutKind.Sequential, Pack = 4)]
        public struct StringSizeConst128AsString
        {
            /// <summary>
            /// Each freeform entry is 128 bytes, using MAX_ALVL_EXTD as its length.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = MAX_ALVL_EXTD)]
            public byte[] Value;
        }
    }
}

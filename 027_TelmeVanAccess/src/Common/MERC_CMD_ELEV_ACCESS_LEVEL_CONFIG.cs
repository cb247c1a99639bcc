/*
 * Carries per-floor relay time zone settings for one elevator on one SCP, with the same serialize,
 * bound deserialize and enqueue steps as the card commands. Serialize pads the byte form to a
 * multiple of 16. Equals identifies a configuration only by SCP and elevator number.
 * EnqueueCommand queues it under the FireAlarmReport_MxEVP command type without any cardholder
 * lookup.
 */
using System;
using System.ComponentModel;
using TelmeVan.Premisys;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Runtime.Serialization.Formatters.Binary;

namespace TelmeVan.Access.Common
{
    [Serializable]
    [StructLayout(LayoutKind.Sequential, Pack = 4)]
    public struct MERC_CMD_ELEV_ACCESS_LEVEL_CONFIG
    {                   
        /// <summary>
        /// RelayTimeZones marshals as exactly this many shorts; BinaryFormatter does not check the
        /// array length.
        /// </summary>
        public const int MAX_FLOORS_PER_ACR = 128;

        public int LastModified;

        public short ScpNumber;                         
        public short ElevatorNumber;
                                                        

        [MarshalAs(UnmanagedType.ByValArray, SizeConst = MAX_FLOORS_PER_ACR)]
        public short[] RelayTimeZones;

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

            // Rounds up to a multiple of 16. For example, 530 written bytes give a 544-byte buffer
            // whose last 14 bytes stay zero, because Read copies only what the stream holds.
            while ((size % 16) != 0)
            {
                size++;
            }

            byte[] buffer = new byte[size];

            // Rewinds before copying, since serializing left Position at the end.
            stream.Position = 0;
            stream.Read(buffer, 0, (int)size);

            return buffer;
        }

        /// <summary>
        /// Deserializes a this instance from the specified buffer.
        /// </summary>
        /// <param name="buffer">The buffer.</param>
        /// <returns>The this instance that was deserialized.</returns>
        public static MERC_CMD_ELEV_ACCESS_LEVEL_CONFIG Deserialize(byte[] buffer)
        {
            BinaryFormatter formatter = new BinaryFormatter();
            // Only this struct and its nested types bind; any other type name in the buffer raises
            // SerializationException.
            formatter.Binder = new CommandDataBinder(typeof(MERC_CMD_ELEV_ACCESS_LEVEL_CONFIG));
            // A null buffer throws ArgumentNullException here.
            MemoryStream stream = new MemoryStream(buffer);

            MERC_CMD_ELEV_ACCESS_LEVEL_CONFIG obj = (MERC_CMD_ELEV_ACCESS_LEVEL_CONFIG)formatter.Deserialize(stream);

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

            if (obj is MERC_CMD_ELEV_ACCESS_LEVEL_CONFIG)
            {
                MERC_CMD_ELEV_ACCESS_LEVEL_CONFIG anOtherConfig = (MERC_CMD_ELEV_ACCESS_LEVEL_CONFIG)obj;

                // LastModified and RelayTimeZones are ignored, so two configurations for the same
                // elevator compare equal even when their time zones differ.
                isEqual = ((this.ElevatorNumber == anOtherConfig.ElevatorNumber) &&
                           (this.ScpNumber == anOtherConfig.ScpNumber));
            }

            return isEqual;
        }
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1305:SpecifyIFormatProvider", MessageId = "System.Int32.ToString", Justification = "System Resource Information :: Current Culture Specific"), Localizable(false)]
        public TelmeVan.Premisys.MercuryCommandQueue EnqueueCommand(out string controllerName, out string details, out byte[] commandData)
        {
            // The enum value formats as its member name. For example, elevator 3 gives 'Elevator
            // Access Level Config: FireAlarmReport_MxEVP - (3)', with no cardholder or resource
            // text.
            details = string.Format(CultureInfo.CurrentCulture, "Elevator Access Level Config: {0} - ({1})", MercuryCommandQueue.PanelCommandType.FireAlarmReport_MxEVP, ElevatorNumber);
            // Placeholder, replaced by the queue entry's controller name after Create.
            controllerName = "Unknown Controller";
            commandData = this.Serialize();

            // The command type passed here is the same FireAlarmReport_MxEVP value shown in
            // details.
            TelmeVan.Premisys.MercuryCommandQueue queue = TelmeVan.Premisys.MercuryCommandQueue.Create(this.ScpNumber,
                                                                MercuryCommandQueue.PanelCommandType.FireAlarmReport_MxEVP, details, commandData);

            controllerName = queue.ControllerName;

            return queue;
        }
    }
}

/*
 * Contracts for Sydero lock traffic. IDSyderoBleSecurityToken binds a device, a user, a lock
 * serial, a temporary key, a timestamp and a counter. IDSyderoServerCommand carries a sequence
 * number, a lock serial, a command tag, a raw payload and an optional relock delay. Each class has
 * a single constructor that stores its arguments as given.
 */
using TelmeVan.Sydero;
using System;
using System.Runtime.Serialization;

namespace TelmeVan.Common.DataContracts
{
    [DataContract]
    public class IDSyderoBleSecurityToken
    {
        [DataMember]
        public Guid DeviceId { get; set; }

        [DataMember]
        public Guid UserId { get; set; }

        [DataMember]
        public string LockSerial { get; set; }

        [DataMember]
        public string TempK { get; set; }

        [DataMember]
        public DateTime Timestamp { get; set; }

        [DataMember]
        public int Counter { get; set; }

        /// <summary>
        /// Values are stored unchecked, so null strings or a default Guid pass straight through.
        /// </summary>
        public IDSyderoBleSecurityToken(Guid deviceId, Guid userId, string lockSerial, string tempK, DateTime timestamp, int counter)
        {
            DeviceId = deviceId;
            UserId = userId;
            LockSerial = lockSerial;
            TempK = tempK;
            Timestamp = timestamp;
            Counter = counter;
        }
    }

    [DataContract]
    public class IDSyderoServerCommand
    {
        [DataMember]
        public ushort Sequence { get; set; }

        [DataMember]
        public string Serial { get; set; }

        [DataMember]
        public ServerCommandTagEnum ServerCommand { get; set; }
        
        [DataMember]
        public byte[] Payload { get; set; }

        /// <summary>
        /// Nullable, so a command can carry no relock delay at all.
        /// </summary>
        [DataMember]
        public int? RelockDelay { get; set; }

        /// <summary>
        /// Payload keeps the caller's array reference, so later changes to that array show up in
        /// the command.
        /// </summary>
        public IDSyderoServerCommand(ushort sequence, string serial, ServerCommandTagEnum serverCommand, byte[] payload, int? relockDelay)
        {
            Sequence = sequence;
            Serial = serial;
            ServerCommand = serverCommand;
            Payload = payload;
            RelockDelay = relockDelay;
        }
    }
}

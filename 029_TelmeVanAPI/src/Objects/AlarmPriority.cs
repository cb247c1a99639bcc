/*
 * Serializable alarm priority whose five boolean handling rules are unpacked from an integer bit
 * field. The three-argument constructor chains to the flags constructor and then sets Id and Name.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class AlarmPriority
    {
        #region Constructors

        public AlarmPriority() { }

        /// <summary>
        /// Each rule ANDs flags with one AlarmPriorities bit and tests the result for greater than
        /// zero. For example, flags holding only the AutoAck bit give AllowOneStepAcknowledge true
        /// and the other four rules false. Flags of 0 leave all five false.
        /// </summary>
        public AlarmPriority(int flags) 
        {
            this.AllowOneStepClear = this.AllowOneStepClear = (flags & (int)API.Enums.AlarmPriorities.Clear) > 0;
            this.AllowOneStepAcknowledge = (flags & (int)API.Enums.AlarmPriorities.AutoAck) > 0; 
            this.RequireUsernameAndPasswordToAcknowledge = this.RequireUsernameAndPasswordToAcknowledge = (flags & (int)API.Enums.AlarmPriorities.CredentialsOnAck) > 0;
            this.RequireUsernameAndPasswordToClear = this.RequireUsernameAndPasswordToClear = (flags & (int)API.Enums.AlarmPriorities.CredentialsOnClear) > 0;
            this.RequireNotes = this.RequireNotes = (flags & (int)API.Enums.AlarmPriorities.NotesOnAck) > 0;
        }

        public AlarmPriority(int id, string name, int flags) : this(flags)
        {
            this.Id = id;
            this.Name = name;            
        }
        #endregion

        #region Properties

        [DataMember]
        public int Id { get; set; }
        [DataMember]
        public string Name { get; set; }
        [DataMember]
        public bool AllowOneStepAcknowledge { get; set; }
        [DataMember]
        public bool AllowOneStepClear { get; set; }
        [DataMember]
        public bool RequireNotes { get; set; }
        [DataMember]
        public bool RequireUsernameAndPasswordToAcknowledge { get; set; }
        [DataMember]
        public bool RequireUsernameAndPasswordToClear { get; set; }
        #endregion
    }
}

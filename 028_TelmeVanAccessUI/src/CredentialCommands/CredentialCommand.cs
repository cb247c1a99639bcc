/*
 * A data-contract copy of Premisys.CredentialCommand that carries the same ten values across
 * serialization. The constructor copies every field in from the database entity, and ToDbObject
 * copies them back into a new entity. The two stay symmetric, so a field added to one must be
 * added to both, or it is silently dropped on one leg of the round trip.
 */
using System.Runtime.Serialization;

namespace TelmeVan.AccessUI.CredentialCommands
{
    [DataContract]
    public class CredentialCommand
    {
        [DataMember]
        public int CommandId { get; set; }
        [DataMember]
        public long CredentialNumber { get; set; }
        [DataMember]
        public short AssignmentType { get; set; }
        [DataMember]
        public short AssignmentId { get; set; }
        [DataMember]
        public short Command { get; set; }
        [DataMember]
        public long CredentialAssignment { get; set; }
        [DataMember]
        public int? AssignmentSiteCode { get; set; }
        [DataMember]
        public int? AssignmentIssueCode { get; set; }
        [DataMember]
        public short? AssignmentFormat { get; set; }
        [DataMember]
        public long CardHolder_ID { get; set; }

        /// <summary>
        /// Allows creating an empty instance, for example with an object initializer, without a
        /// database entity.
        /// </summary>
        public CredentialCommand()
        {
        }

        public CredentialCommand(Premisys.CredentialCommand command)
        {
            CommandId = command.CommandId;
            CredentialNumber = command.CredentialNumber;
            AssignmentType = command.AssignmentType;
            AssignmentId = command.AssignmentId;
            Command = command.Command;
            CredentialAssignment = command.CredentialAssignment;
            AssignmentSiteCode = command.AssignmentSiteCode;
            AssignmentIssueCode = command.AssignmentIssueCode;
            AssignmentFormat = command.AssignmentFormat;
            CardHolder_ID = command.CardHolder_ID;
        }

        /// <summary>
        /// Builds a fresh entity each time, so the result is not attached to any data context that
        /// loaded the original.
        /// </summary>
        public Premisys.CredentialCommand ToDbObject()
        {
            return new Premisys.CredentialCommand
            {
                CommandId = CommandId,
                CredentialNumber = CredentialNumber,
                AssignmentType = AssignmentType,
                AssignmentId = AssignmentId,
                Command = Command,
                CredentialAssignment = CredentialAssignment,
                AssignmentSiteCode = AssignmentSiteCode,
                AssignmentIssueCode = AssignmentIssueCode,
                AssignmentFormat = AssignmentFormat,
                CardHolder_ID = CardHolder_ID
            };
        }
    }
}

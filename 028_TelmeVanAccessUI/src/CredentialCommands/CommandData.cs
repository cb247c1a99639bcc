/*
 * Turns a CredentialCommand and a display name into two data-contract strings for display: a
 * localized command label and a description of what the command targets. The original command is
 * carried along unchanged.
 */
using System;
using System.Runtime.Serialization;

namespace TelmeVan.AccessUI.CredentialCommands
{
	[DataContract]
    public class CommandData
    {
	    [DataMember]
        public String CommandType { get; set; }
	    [DataMember]
        public String CredentialData { get; set; }
	    [DataMember]
        public CredentialCommand Command { get; set; }
        
        public CommandData(CredentialCommand command, String name)
        {
	        // AssignmentType 1 is shown as a door, and any other value as a door group.
	        var target = command.AssignmentType == 1 ? ResUI.CommandDoor : ResUI.CommandDoorGroup;
            switch (command.Command)
            {
                case 1:
                    {
                        CommandType = ResUI.CommandAdd;
                        CredentialData = target + ": " + name;
                        break;
                    }
                case 2:
                    {
                        CommandType = ResUI.CommandBlock;
                        // For example, Command 2 with CredentialAssignment 12345, AssignmentType 1
                        // and name "Lobby" gives "12345 -> " followed by the CommandDoor text and
                        // ": Lobby".
                        CredentialData = $"{command.CredentialAssignment} -> {target}: {name}";
                        break;
                    }
                case 3:
                    {
                        CommandType = ResUI.CommandReplace;
                        CredentialData = $"{command.CredentialAssignment} -> {target}: {name}";
                        break;
                    }
                // Unrecognized command codes get the unknown label and leave CredentialData null.
                default:
                    CommandType = ResUI.CommandUnknown;
                    break;
            }

            Command = command;
        }
    }
}

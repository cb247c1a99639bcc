/*
 * Numbers the two kinds of assignment target, Door and DoorGroup, from 1.
 */
namespace TelmeVan.AccessUI.CredentialCommands
{
    public enum AssignmentType 
    { 
        Door = 1, 
        DoorGroup = 2
    }
}

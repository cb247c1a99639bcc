/*
 * Receiver that is handed a command status reply through SetCmdStatus.
 */
namespace TelmeVan.Access.Common;

using TelmeVan.Access.Common.ReplyClasses;

public interface IMercuryCmdStatusReciever
{
    void SetCmdStatus(SCPReplyCmndStatus status);
}

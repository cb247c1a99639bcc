/*
 * Kinds of debug entry, numbered 0 to 6 in declaration order.
 */
namespace TelmeVan.Access.Common;

public enum APIDebugType
{
    Poll = 0,
    Command = 1,
    ACK = 2,
    Reply = 3,
    ReplyReturn = 4,
    Message = 5,
    AppCommand = 6
}

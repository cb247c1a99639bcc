/*
 * Names the single stored procedure ID_Command_011; the class has no other members.
 */
namespace TelmeVan.Common.DBConstant;

public class __Cmd_011
{
    public const string SPCommandSystemLevelSpecification = "ID_Command_011";
}

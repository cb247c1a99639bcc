namespace TelmeVan.Access.Common;

///<summary>
///Status of command.<br/><br/>
///ACS_OK: command succeeded<br/>
///ACS_REJECTED: explicit rejection from the panel<br/>
///ACS_FAILED: failed for any other reason
///</summary>
public enum CommandStatus : short
{
    /// <summary>
    /// Failed is zero, so a status left at its default reads as failed.
    /// </summary>
    Failed = 0,
    Ok = 1,
    Rejected = 2
}

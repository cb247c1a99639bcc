/*
 * Demand polling setting stored as a short, where 0 means enabled.
 */
namespace TelmeVan.Access.Common;

public enum DemandPollingMode : short
{
    Enabled = 0,
    Disabled = 1,
    Alternate = 2
}

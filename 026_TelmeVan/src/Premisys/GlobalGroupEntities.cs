namespace TelmeVan.Premisys
{
    // The PremiSys entities of the geographic time zones, week days, report and trigger types and the
    // global groups that group them. The access UI (028) names them only in its using aliases
    // (GlobalGroupActions, DoorGroupCollection, ElevatorGroupCollection, TriggerWizard) and reads no
    // member of them.

    public partial class GeoTimeZone
    {
    }

    public partial class GeoTimeZoneGlobalGroup
    {
    }

    public partial class GeoTimeZoneGlobalGroupTimeZoneGlobalGroup
    {
    }

    public partial class GlobalGroupActivationGroup
    {
    }

    public partial class GlobalGroupGlobalGroup
    {
    }

    public partial class HolidayGlobalGroup
    {
    }

    public partial class WeekDay
    {
    }

    public partial class WeekDayGlobalGroup
    {
    }

    public partial class ReportType
    {
    }

    public partial class TriggerType
    {
    }

    /// <summary>The result of the procedure that creates or updates a global group.</summary>
    public partial class CreateOrUpdateGlobalGroupResult
    {
    }

    /// <summary>The PremiSys table names; the gateway dialog imports it with using static.</summary>
    public static partial class Tables
    {
    }
}

// Namespaces that the parts import but whose types no part holds or needs: declared here so each
// of their "using" lines resolves. The aliases let GMS_Gate reach the AccessCard
// namespace by its short name, and settle GRG and FAG, which WEB_2_GMS_XSD names too.
global using AccessCard = Solrovia.GMS_API.AccessControl.AccessCard;
global using GRG = Solrovia.GMS_API.AccessControl.ReaderAccess.GRG;
global using FAG = Solrovia.GMS_API.AccessControl.FloorAccess.FAG;

namespace GMSMonitor { }
namespace Solrovia.DataAccess { }
namespace Solrovia.Peripheral.Common
{
    /// <summary>A setting that is not yet known, on or off.</summary>
    public enum eTwoStates { Undefined, Active, Inactive }
}
namespace Solrovia.Peripherals.Common { }
namespace Solrovia.GMS_API.AccessControl.Periodic { }
namespace Solrovia.GMS_API.Alarms { }
namespace Solrovia.GMS_API.CardAccess { }
namespace Solrovia.GMS_API.Common { }
namespace Solrovia.GMS_API.Counters { }
namespace Solrovia.GMS_API.Data.Message { }
namespace Solrovia.GMS_API.Database.Alarm { }
namespace Solrovia.GMS_API.Database.Area { }
namespace Solrovia.GMS_API.Database.Areas { }
namespace Solrovia.GMS_API.Database.Cctv { }
namespace Solrovia.GMS_API.Database.Common { }
namespace Solrovia.GMS_API.Database.DoorGroup { }
namespace Solrovia.GMS_API.Database.Firmware { }
namespace Solrovia.GMS_API.Database.Holidays { }
namespace Solrovia.GMS_API.Database.Inputs { }
namespace Solrovia.GMS_API.Database.KeyHolder { }
namespace Solrovia.GMS_API.Database.Outputs { }
namespace Solrovia.GMS_API.Database.Readers { }
namespace Solrovia.GMS_API.Database.Schedules { }
namespace Solrovia.GMS_API.Database.SystemFiles { }
namespace Solrovia.GMS_API.Databases.AccessControl { }
namespace Solrovia.GMS_API.Exceptions { }
namespace Solrovia.GMS_API.HostIO { }
namespace Solrovia.GMS_API.Live.Hardware { }
namespace Solrovia.GMS_API.Live.Status { }
namespace Solrovia.GMS_API.Log { }
namespace Solrovia.GMS_API.RestrictedAccess { }
namespace Solrovia.GMS_API.SiteComm.RawCommands { }
namespace Solrovia.GMS_API.Util { }
namespace Solrovia.GMS_API.Utils { }

// Built into ApiClient (001), not Solrovia.GMS_API: namespaces that 001 imports but whose types no
// part holds, and the aliases that reach the nested AccessControl namespaces by short name.
global using ReaderAccess = Solrovia.GMS_API.AccessControl.ReaderAccess;
global using FloorAccess = Solrovia.GMS_API.AccessControl.FloorAccess;

namespace Solrovia.Peripheral.Common.ObjectID { }
namespace Solrovia.GMS_API.Operators.Privileges { }
namespace Solrovia.GMS_API.RTUWrapper { }
namespace Solrovia.GMS_API.Data.AccessControl { }
namespace Solrovia.GMS_API.Data.Controller { }
namespace Solrovia.GMS_API.Data.Exceptions { }
namespace Solrovia.GMS_API.Data.APIClient { }
namespace Solrovia.GMS_API.Data.Staff { }
namespace Solrovia.GMS_API.Conversions { }
namespace Solrovia.GMS_API.Controller { }
namespace Solrovia.GMS_API.Database.RTU { }
namespace Solrovia.GMS_API.Database.APIClient { }

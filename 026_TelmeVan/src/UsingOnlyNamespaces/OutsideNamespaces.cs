// Namespaces of outside libraries (COM type libraries and a business layer) that the files of
// TelmeVan name only in using lines; no type of theirs is used, so they stand here empty.
namespace SKDPremisysLib { }
namespace TKPremisysLib_v1_3 { }
namespace IDSupervisor.Business { }

// Namespaces of TelmeVan that files name in using lines while no type of theirs is used in this
// assembly; they stand here empty so that those lines resolve.
namespace TelmeVan.Property { }
namespace TelmeVan.Reports { }
namespace TelmeVan.UI { }
namespace TelmeVan.Chart { }
namespace TelmeVan.Importing { }
namespace TelmeVan.Premisys.Business { }
namespace TelmeVan.Utilities.IO { }

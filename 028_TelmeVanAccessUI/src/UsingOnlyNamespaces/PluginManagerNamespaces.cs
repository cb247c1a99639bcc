// The plug-in manager's inter-module event namespace, which the card dialog names only in a using line
// while no type of it is used in this assembly; it stands here empty so that the line resolves.
namespace TelmeVan.PluginManager.Shared.InterModuleEvents.AccessUI { }

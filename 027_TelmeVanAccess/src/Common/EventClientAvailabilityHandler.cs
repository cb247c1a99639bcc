/*
 * Callback signature for changes in event client availability, carrying a bool.
 */
namespace TelmeVan.Access.Common;

public delegate void EventClientAvailabilityHandler(object sender, bool Avaliable);

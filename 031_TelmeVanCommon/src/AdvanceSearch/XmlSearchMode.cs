/*
 * Names two XML search modes: RawSelect and DynamicView.
 */
namespace TelmeVan.Common.AdvanceSearch
{
	public enum XmlSearchMode { RawSelect, DynamicView };
}

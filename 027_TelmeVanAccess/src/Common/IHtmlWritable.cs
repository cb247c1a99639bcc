/*
 * Internal contract, since it has no access modifier, for rendering HTML detail and summary
 * strings.
 */
namespace TelmeVan.Access.Common;

interface IHtmlWritable
{
        string WriteHtmlDetail();
        string WriteHtmlSummary();
}

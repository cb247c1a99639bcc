/*
 * A namespace ID paired with a source database ID, matchable against transaction filter fields.
 */
namespace TelmeVan.Access.Common.Services
{
    public interface INamespaceIDSourceDBIDPair
    {
        short NamespaceID
        {
            get;
        }

        short SourceDBID
        {
            get;
        }

        bool Matches(IAccessTransactionFilterFields fields);
    }
}

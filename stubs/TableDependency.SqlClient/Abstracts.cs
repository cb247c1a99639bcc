// Stand-in for the SqlTableDependency package's mapping and filter types: the types only, as
// nothing in this code base calls their members.
namespace TableDependency.SqlClient.Base.Abstracts
{
    public interface IModelToTableMapper<T> where T : class
    {
    }

    public interface ITableDependencyFilter
    {
    }
}

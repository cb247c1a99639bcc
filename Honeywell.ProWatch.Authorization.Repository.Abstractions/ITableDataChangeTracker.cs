namespace Honeywell.ProWatch.Authorization.Repository.Abstractions
{
    /// <summary>
    /// Watches one table of the ProWatch database and reports its changes for an entity.
    /// </summary>
    public interface ITableDataChangeTracker
    {
        string EntityName { get; }
        string TableName { get; }
        string ProgPermission { get; }
        string FuncPermission { get; }

        void Initialize(string connectionString);
        void Start();
        void Stop();
    }
}

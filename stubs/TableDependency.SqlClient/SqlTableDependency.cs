// Stand-in for the SqlTableDependency package (not served). The real library has SQL Server's
// Service Broker push every row change of a watched table; SQL Server does not run here, so this
// plain stand-in is that push: TableChanged and TableError hand a row change or an error of a
// table to every started dependency on that table, until it is stopped.
using System;
using System.Collections.Generic;
using TableDependency.SqlClient.Base.Abstracts;
using TableDependency.SqlClient.Base.Enums;
using TableDependency.SqlClient.Base.EventArgs;

namespace TableDependency.SqlClient
{
    public class SqlTableDependency<T> : IDisposable where T : class, new()
    {
        private static readonly List<SqlTableDependency<T>> Started = new List<SqlTableDependency<T>>();

        public SqlTableDependency(string connectionString, string tableName = null, IModelToTableMapper<T> mapper = null, ITableDependencyFilter filter = null)
        {
            TableName = tableName;
        }

        public event EventHandler<ErrorEventArgs> OnError;
        public event EventHandler<RecordChangedEventArgs<T>> OnChanged;

        public string TableName { get; }

        public void Start(int timeOut = 120, int watchDogTimeOut = 180)
        {
            lock (Started)
            {
                if (!Started.Contains(this))
                    Started.Add(this);
            }
        }

        public void Stop()
        {
            lock (Started)
            {
                Started.Remove(this);
            }
        }

        public void Dispose()
        {
            Stop();
        }

        public static void TableChanged(string tableName, T entity, ChangeType changeType)
        {
            foreach (var dependency in Watching(tableName))
                dependency.OnChanged?.Invoke(dependency, new RecordChangedEventArgs<T>(entity, changeType));
        }

        public static void TableError(string tableName, Exception error)
        {
            foreach (var dependency in Watching(tableName))
                dependency.OnError?.Invoke(dependency, new ErrorEventArgs(error));
        }

        private static List<SqlTableDependency<T>> Watching(string tableName)
        {
            lock (Started)
            {
                return Started.FindAll(d => string.Equals(d.TableName, tableName, StringComparison.OrdinalIgnoreCase));
            }
        }
    }
}

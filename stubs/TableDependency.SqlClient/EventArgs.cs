// Stand-in for the SqlTableDependency package's event arguments: the changed row as an entity,
// or the error met while watching.
using System;
using TableDependency.SqlClient.Base.Enums;

namespace TableDependency.SqlClient.Base.Enums
{
    public enum ChangeType
    {
        Insert,
        Update,
        Delete
    }
}

namespace TableDependency.SqlClient.Base.EventArgs
{
    public class RecordChangedEventArgs<T> : System.EventArgs where T : class
    {
        public RecordChangedEventArgs(T entity, ChangeType changeType)
        {
            Entity = entity;
            ChangeType = changeType;
        }

        public T Entity { get; }
        public ChangeType ChangeType { get; }
    }

    public class ErrorEventArgs : System.EventArgs
    {
        public ErrorEventArgs(Exception error)
        {
            Error = error;
        }

        public Exception Error { get; }
    }
}

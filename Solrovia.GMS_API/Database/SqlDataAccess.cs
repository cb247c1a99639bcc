/*
 * Thin wrappers over SqlCommand: every public method builds its command through Command, so each
 * connection is opened on demand and parameters are attached the same way. Overloads that take a
 * connection leave closing it to the caller, while ExecuteScalar without one disposes its own
 * connection after the value is read.
 */
using System.Data;
using System.Data.SqlClient;

namespace Solrovia.GMS_API.Database
{
	/// <summary>
	/// Runs SQL on the GMS database. The overloads without a connection open one through
	/// Connection.GetConnection(); a reader then closes it when the reader is closed.
	/// </summary>
	public static class SqlDataAccess
	{
		private static SqlCommand Command(SqlConnection connection, CommandType commandType, string commandText, SqlParameter[] parameters)
		{
			// A connection that is already open, such as the one GetSiteGroup reuses for its
			// second query, is used as it is.
			if (connection.State != ConnectionState.Open) connection.Open();
			SqlCommand command = new SqlCommand(commandText, connection);
			command.CommandType = commandType;
			// A null array adds nothing. A SqlParameter can belong to only one command's
			// collection, so passing the same instance to a second call throws ArgumentException.
			if (parameters != null) command.Parameters.AddRange(parameters);
			return command;
		}

		public static SqlDataReader ExecuteReader(SqlConnection connection, CommandType commandType, string commandText, params SqlParameter[] parameters)
		{
			return Command(connection, commandType, commandText, parameters).ExecuteReader();
		}

		public static SqlDataReader ExecuteReader(CommandType commandType, string commandText, params SqlParameter[] parameters)
		{
			return Command(Connection.GetConnection(), commandType, commandText, parameters).ExecuteReader(CommandBehavior.CloseConnection);
		}

		public static object ExecuteScalar(SqlConnection connection, CommandType commandType, string commandText, params SqlParameter[] parameters)
		{
			return Command(connection, commandType, commandText, parameters).ExecuteScalar();
		}

		public static object ExecuteScalar(CommandType commandType, string commandText, params SqlParameter[] parameters)
		{
			using (SqlConnection connection = Connection.GetConnection())
				return ExecuteScalar(connection, commandType, commandText, parameters);
		}

		public static int ExecuteNonQuery(SqlConnection connection, CommandType commandType, string commandText, params SqlParameter[] parameters)
		{
			return Command(connection, commandType, commandText, parameters).ExecuteNonQuery();
		}

		public static DataSet ExecuteDataset(SqlConnection connection, CommandType commandType, string commandText, params SqlParameter[] parameters)
		{
			DataSet dataSet = new DataSet();
			// Fill leaves an already open connection open, and Command has just opened it, so the
			// caller still owns the connection and must close it.
			new SqlDataAdapter(Command(connection, commandType, commandText, parameters)).Fill(dataSet);
			return dataSet;
		}
	}
}

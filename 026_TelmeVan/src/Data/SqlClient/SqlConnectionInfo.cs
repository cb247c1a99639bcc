/*
 * Holds SQL Server server, database, user and password values and produces a connection string
 * from them. The string is built lazily from a fixed format and cached. Each property setter
 * clears the cache, so the next ConnectionString read reflects the latest values.
 * CreateConnectionString exposes the same formatting without an instance.
 */
using TelmeVan.Data;

namespace TelmeVan.Data.SqlClient
{
    public class SqlConnectionInfo : ISqlConnectionInfo
    {
        #region Fields
        private string _server;
        private string _database;
        private string _userName;
        private string _password;
        /// <summary>
        /// Cached result; null means it must be rebuilt. The setters reset it, so it never lags
        /// behind the four fields.
        /// </summary>
        private string _connectionString;

        /// <summary>
        /// Arguments fill the placeholders in the order server, database, user, password. For
        /// example, ("srv", "db", "u", "p") gives "Data Source=srv;Initial Catalog=db;User
        /// Id=u;Password=p;".
        /// </summary>
        public const string ConnectionStringFormat = "Data Source={0};Initial Catalog={1};User Id={2};Password={3};";
        #endregion Fields

        #region Constructors
        /// <summary>
        /// Leaves every field null. string.Format renders null arguments as empty, giving "Data
        /// Source=;Initial Catalog=;User Id=;Password=;".
        /// </summary>
        public SqlConnectionInfo()
        {
        }

        public SqlConnectionInfo(string server, string database, string username, string password)
        {
            this.Server = server;
            this.Database = database;
            this.UserName = username;
            this.Password = password;
            _connectionString = null;
        }
        #endregion Constructors


        #region Properties
        public string Server
        {
            get { return _server; }

            set
            {
                _server = value;
                _connectionString = null;
            }
        }

        public string Database
        {
            get { return _database; }

            set
            {
                _database = value;
                _connectionString = null;
            }
        }

        public string UserName
        {
            get { return _userName; }

            set
            {
                _userName = value;
                _connectionString = null;
            }
        }

        public string Password
        {
            get { return _password; }

            set
            {
                _password = value;
                _connectionString = null;
            }
        }

        public string ConnectionString
        {
            get
            {
                // Built on the first read after any change, then reused until a setter clears it
                // again.
                if (_connectionString == null)
                {
                    _connectionString = ToConnectionString();
                }
                return _connectionString;
            }
        }
        #endregion Properties


        #region Methods
        private string ToConnectionString()
        {
            return CreateConnectionString(this.Server, this.Database, this.UserName, this.Password);
        }

        /// <summary>
        /// The instance path reaches this same method through ToConnectionString, so both produce
        /// identical text for the same values.
        /// </summary>
        public static string CreateConnectionString(string server, string database, string userName, string password)
        {
            return string.Format(ConnectionStringFormat, server, database, userName, password);
        }
        #endregion Methods
    }
}

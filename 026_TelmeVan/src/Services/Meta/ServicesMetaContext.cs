namespace TelmeVan.Services.Meta {
    /// <summary>
    /// ServicesMetaContext describes environmental state
    /// for services meta objects and their managers.
    /// </summary>
    public class ServicesMetaContext : IServicesMetaContext {
        /// <summary>
        /// Constructs a ServicesMetaContext typed object.
        /// </summary>
        /// <param name="databaseConnectionString"> connection string for database </param>
        public ServicesMetaContext(string databaseConnectionString) {
            DatabaseConnectionString = databaseConnectionString;
        }
        /// <summary>
        /// Connection string for database.
        /// </summary>
        public string DatabaseConnectionString { get; set; }
    }
}

/*
 * Holds placeholder constants, a table and column name, stored procedure names with the ID_
 * prefix, and a parameter prefix with its SQL type, following the naming the meta managers use;
 * the private constructor prevents instances.
 */
using System.Data.SqlClient;

using TelmeVan.Collections.Generic;
using TelmeVan.Data.SqlClient;

namespace TelmeVan.Services.Meta
{
	public class __ThisIsJustMyTemplate
	{
        public const string TableName = "";
        public const string _Column = "";

        public const string SPCreate = "ID_Create";
        public const string SPRead = "ID_Read";
        public const string SPUpdate = "ID_Update";
        public const string SPDelete = "ID_Delete";

        public const string _SPParam = "@";
        public const System.Data.SqlDbType _SPParamType = System.Data.SqlDbType.Int;

        private __ThisIsJustMyTemplate()
        {
        }
	}
}

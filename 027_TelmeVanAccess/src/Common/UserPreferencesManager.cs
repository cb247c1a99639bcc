using System.Data;
using System.IO;
using System.Web.Security;
using System;
using System.Threading;
using TelmeVan.Common.Security;

namespace TelmeVan.Access.Common
{
	/// <summary>
	/// Preferences kept in one XML file, one row per setting name and application user.
	/// </summary>
	public class UserPreferencesManager
	{
		const string _crossControllerTriggersConfirmation = "CrossControllerTriggersConfirmation";
		const string _crossControllerProceduresConfirmation = "CrossControllerProceduresConfirmation";
		const string _crossControllerActionGroupsConfirmation = "CrossControllerActionGroupsConfirmation";
		const string _crossControllerActionsConfirmation = "CrossControllerActionsConfirmation";

		const string _lastTransactionsNumberKey = "LastTransactionsNumber";
		const int _lastTransactionsNumberDefault = 1;

		const string _appFolderName = "TelmeVan";
		const string _fileName = "PremiSys.ini";
		private string _iniFilePath = null;

		const string _tableName = "Setting";
		const string _keyColumnName = "Key";
		const string _valueColumnName = "Value";
		const string _valueColumnUser = "User";
		private DataSet _dataSet = new DataSet("Preferences");

		private static UserPreferencesManager _userPreferencesManager = null;
		
		/// <summary>
		/// The file sits under the common application data folder, so every Windows account on the
		/// machine shares it, and rows are told apart by the application user. The table built here
		/// exists only in memory until the first SetValue writes the file.
		/// </summary>
		private UserPreferencesManager()
		{
			// determining file location
			string path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), _appFolderName);
			_iniFilePath = Path.Combine(path, _fileName);

			// now we can open file if it exists, or create it otherwise
			if (File.Exists(_iniFilePath))
			{
				// WriteXml here saves data without a schema, so on reload the column layout is
				// inferred from the data, not rebuilt as below.
				_dataSet.ReadXml(_iniFilePath);
			}
			else
			{
				// create table
				DataTable table = new DataTable(_tableName);
				
				// creating a key column
				DataColumn col = new DataColumn(_keyColumnName, typeof(string));
				col.AllowDBNull = false;
				// Key is unique on its own although rows are per user. A second user's row for the
				// same key can only be added because SetValue turns off constraint checking.
				col.Unique = true;
				col.Caption = _keyColumnName;
				table.Columns.Add(col);

				// creating a value column
				col = new DataColumn(_valueColumnName, typeof(string));
				col.AllowDBNull = false;
				col.Caption = _valueColumnName;
				table.Columns.Add(col);

				// creating a user column
				col = new DataColumn(_valueColumnUser, typeof(string));
				col.AllowDBNull = false;
				col.Caption = _valueColumnUser;
				table.Columns.Add(col);

				_dataSet.Tables.Add(table);
			}
		}

		/// <summary>
		/// Returns an UserPreferencesManager singleton.
		/// </summary>
		public static UserPreferencesManager Instance()
		{
			if (_userPreferencesManager == null)
			{
				_userPreferencesManager = new UserPreferencesManager();
			}

			return _userPreferencesManager;
		}

		#region Cross controller features preferences
		/// <summary>
		/// Returns whether cross controller triggers confirmation should to be shown.
		/// </summary>
		public bool HasCrossControllerTriggersConfirmation
		{
			get { return this.GetCroosControllerConfirmation(_crossControllerTriggersConfirmation); }
			set { this.SetValue(_crossControllerTriggersConfirmation, value); }
		}

		/// <summary>
		/// Returns whether cross controller procedures confirmation should to be shown.
		/// </summary>
		public bool HasCrossControllerProceduresConfirmation
		{
			get { return this.GetCroosControllerConfirmation(_crossControllerProceduresConfirmation); }
			set { this.SetValue(_crossControllerProceduresConfirmation, value); }
		}

		/// <summary>
		/// Returns whether cross controller action groups confirmation should to be shown.
		/// </summary>
		public bool HasCrossControllerActionGroupsConfirmation
		{
			get { return this.GetCroosControllerConfirmation(_crossControllerActionGroupsConfirmation); }
			set { this.SetValue(_crossControllerActionGroupsConfirmation, value); }
		}

		/// <summary>
		/// Returns whether cross controller actions confirmation should to be shown.
		/// </summary>
		public bool HasCrossControllerActionsConfirmation
		{
			get { return this.GetCroosControllerConfirmation(_crossControllerActionsConfirmation); }
			set { this.SetValue(_crossControllerActionsConfirmation, value); }
		}

		/// <summary>
		/// A missing setting means the confirmation is shown. Stored values are strings such as
		/// "True" and are parsed back with Convert.ToBoolean.
		/// </summary>
		private bool GetCroosControllerConfirmation(string crossControllerKey)
		{
			object value = this.GetValue(crossControllerKey);

			if (value == null)
			{
				return true;
			}

			return Convert.ToBoolean(value);
		}
		#endregion

		#region Last Transactions fields popup setting
		public int LastTransactionsNumber
		{
			get 
			{
				object value = this.GetValue(_lastTransactionsNumberKey);

				if (value == null)
				{
					return _lastTransactionsNumberDefault;
				}
				
				return Convert.ToInt32(value);
			}

			set { this.SetValue(_lastTransactionsNumberKey, value); }
		}
		#endregion

		#region DataTable management

		/// <summary>
		/// Returns a DataRow value for the given key in search.
		/// </summary>
		private object GetValue(string key)
		{
			DataTable dataTable = _dataSet.Tables[0];

			// search
			string userName = UserPreferencesManager.GetUserName();
			foreach (DataRow row in dataTable.Rows)
			{
				if ((string.Compare(key, row[_keyColumnName] as string) == 0) && (string.Compare(userName, row[_valueColumnUser] as string) == 0))
				{
					return row[_valueColumnName] == System.DBNull.Value ? null : row[_valueColumnName];
				}
			}

			return null;
		}

		/// <summary>
		/// Sets a DataRow value for a given key value pair.
		/// </summary>
		private void SetValue(string key, object value)
		{
			DataTable dataTable = _dataSet.Tables[_tableName];

			// prevent add row operation to be checked against table constraints, in order for the iteration to work fine
			this._dataSet.EnforceConstraints = false;

			// search
			DataRow row = null;
			string userName = UserPreferencesManager.GetUserName();
			foreach (DataRow tableRow in dataTable.Rows)
			{
				if ((string.Compare(key, tableRow[_keyColumnName] as string) == 0) && (string.Compare(userName, tableRow[_valueColumnUser] as string) == 0))
				{
					row = tableRow;
					break;
				}
			}

			// row not exist - add row
			if (row == null)
			{
				row = dataTable.NewRow();
				
				row[_keyColumnName] = key;
				row[_valueColumnName] = value;
				row[_valueColumnUser] = userName;

				dataTable.Rows.Add(row);
			}
			else
			{
				row[_valueColumnName] = value;
			}

			// write INI file
			dataTable.AcceptChanges();
			Directory.CreateDirectory(Path.GetDirectoryName(_iniFilePath));
			_dataSet.WriteXml(_iniFilePath);
		}
		#endregion

		#region User management
		/// <summary>
		/// The thread principal must be a RolePrincipal carrying an IDIdentity or the cast throws,
		/// so preferences can only be read or written after sign-in has set it. The identity is read
		/// through IPrincipal, which every runtime's RolePrincipal implements (Mono's is no ClaimsPrincipal).
		/// </summary>
		private static string GetUserName()
		{
			RolePrincipal principal = (RolePrincipal)Thread.CurrentPrincipal;
			IDIdentity identity = (IDIdentity)((System.Security.Principal.IPrincipal)principal).Identity;
			return identity.Name;
		}
		#endregion
	}
}

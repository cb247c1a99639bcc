/*
 * Holds one LINQ to SQL result row for a system user read by name. The row carries a Guid id,
 * login name, full name, salt and password text, optional activation and expiry times, screen
 * design and user type ids, and a UI culture string. Properties only read and write their Storage
 * fields, and nothing here checks the dates or the password.
 */
namespace TelmeVan.Premisys {

	public class ID_SysUserReadByNameResult
	{
		private global::System.Guid _User_ID;
		
		private string _Name;
		
		private string _FullName;
		
		private string _Salt;
		
		private string _Password;
		
		private global::System.Nullable<global::System.DateTime> _Activation;
		
		private global::System.Nullable<global::System.DateTime> _Expires;
		
		private global::System.Nullable<int> _ScreenDesign_ID;
		
		private global::System.Nullable<short> _UserType_ID;
		
		private string _UiCulture;
		
		public ID_SysUserReadByNameResult()
		{
		}
		
		/// <summary>
		/// UniqueIdentifier NOT NULL maps to Guid, a value type, so an unset instance holds
		/// Guid.Empty rather than null.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_User_ID", DbType="UniqueIdentifier NOT NULL")]
		public global::System.Guid User_ID
		{
			get
			{
				return this._User_ID;
			}
			set
			{
				if ((this._User_ID != value))
				{
					this._User_ID = value;
				}
			}
		}
		
		/// <summary>
		/// Name is the only string here marked CanBeNull=false, matching its NOT NULL column;
		/// FullName, Salt, Password and UiCulture may be null.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FullName", DbType="NVarChar(50)")]
		public string FullName
		{
			get
			{
				return this._FullName;
			}
			set
			{
				if ((this._FullName != value))
				{
					this._FullName = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Salt", DbType="NVarChar(50)")]
		public string Salt
		{
			get
			{
				return this._Salt;
			}
			set
			{
				if ((this._Salt != value))
				{
					this._Salt = value;
				}
			}
		}
		
		/// <summary>
		/// Salt and Password are separate nullable NVarChar columns of 50 and 100 characters,
		/// carried as plain strings with no transformation in this class.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Password", DbType="NVarChar(100)")]
		public string Password
		{
			get
			{
				return this._Password;
			}
			set
			{
				if ((this._Password != value))
				{
					this._Password = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Activation", DbType="DateTime")]
		public global::System.Nullable<global::System.DateTime> Activation
		{
			get
			{
				return this._Activation;
			}
			set
			{
				// Lifted != on Nullable<DateTime> compares ticks when both sides have values,
				// ignoring DateTimeKind, and treats two nulls as equal.
				if ((this._Activation != value))
				{
					this._Activation = value;
				}
			}
		}
		
		/// <summary>
		/// A null Expires or Activation means the column was NULL; the class gives that null no
		/// default meaning.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Expires", DbType="DateTime")]
		public global::System.Nullable<global::System.DateTime> Expires
		{
			get
			{
				return this._Expires;
			}
			set
			{
				if ((this._Expires != value))
				{
					this._Expires = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ScreenDesign_ID", DbType="Int")]
		public global::System.Nullable<int> ScreenDesign_ID
		{
			get
			{
				return this._ScreenDesign_ID;
			}
			set
			{
				if ((this._ScreenDesign_ID != value))
				{
					this._ScreenDesign_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserType_ID", DbType="SmallInt")]
		public global::System.Nullable<short> UserType_ID
		{
			get
			{
				return this._UserType_ID;
			}
			set
			{
				if ((this._UserType_ID != value))
				{
					this._UserType_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UiCulture", DbType="NVarChar(10)")]
		public string UiCulture
		{
			get
			{
				return this._UiCulture;
			}
			set
			{
				if ((this._UiCulture != value))
				{
					this._UiCulture = value;
				}
			}
		}
	}
}

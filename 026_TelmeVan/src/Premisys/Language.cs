/*
 * Maps rows of dbo.Language to change-tracked entities and offers one query,
 * GetAvailableLanguages, which runs the ID_LanguageLookup stored procedure and returns its result
 * rows rather than Language objects. Each mapped setter compares, raises PropertyChanging, assigns
 * and raises PropertyChanged, in that order, so a LINQ to SQL DataContext can record original
 * values before a column changes. The class holds no other state and has no lookup by key of its
 * own.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using SKDPremisysLib;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using TKPremisysLib_v1_3;
using System.ComponentModel;
using System.Data;
using Microsoft.VisualBasic;

namespace TelmeVan.Premisys
{
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Language")]
	public class Language : global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
	{
		/// <summary>
		/// A single empty-named args object is reused for every PropertyChanging raise, since the
		/// event only announces that the entity is about to change.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

		private short _Language_ID;

		private string _Name;

		private string _Description;

		private System.Nullable<int> _LCID;

		private string _LookupServer;

		private string _LookupDatabase;

		private string _LookupUser;

		private string _LookupPassword;

		private System.Nullable<bool> _Available;

		private string _CultureName;

		private System.Nullable<short> _ImageIndex;
		
		/// <summary>
		/// Opens a short-lived context and materializes the procedure's result with ToList before
		/// disposal; the using block disposes the context even if the call throws.
		/// </summary>
		public static List<ID_LanguageLookupResult> GetAvailableLanguages()
		{
			List<ID_LanguageLookupResult> rtn = null;

			using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				rtn = dataContext.ID_LanguageLookup().ToList();
			}

			return rtn;
		}

		public Language()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Language_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short Language_ID
		{
			get
			{
				return this._Language_ID;
			}
			set
			{
				if ((this._Language_ID != value))
				{
					this.SendPropertyChanging();
					this._Language_ID = value;
					this.SendPropertyChanged("Language_ID");
				}
			}
		}

		/// <summary>
		/// The NVarChar(50) limit lives in the mapping only, because the setter accepts a string of
		/// any length and the database applies the limit on submit.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				// For strings, != compares contents, so assigning an equal string raises nothing,
				// while null and an empty string count as different values.
				if ((this._Name != value))
				{
					this.SendPropertyChanging();
					this._Name = value;
					this.SendPropertyChanged("Name");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(150)")]
		public string Description
		{
			get
			{
				return this._Description;
			}
			set
			{
				if ((this._Description != value))
				{
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LCID", DbType="Int")]
		public System.Nullable<int> LCID
		{
			get
			{
				return this._LCID;
			}
			set
			{
				// The lifted comparison makes null differ from any number, so changing LCID from 5
				// to null raises both events once.
				if ((this._LCID != value))
				{
					this.SendPropertyChanging();
					this._LCID = value;
					this.SendPropertyChanged("LCID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LookupServer", DbType="NVarChar(100)")]
		public string LookupServer
		{
			get
			{
				return this._LookupServer;
			}
			set
			{
				if ((this._LookupServer != value))
				{
					this.SendPropertyChanging();
					this._LookupServer = value;
					this.SendPropertyChanged("LookupServer");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LookupDatabase", DbType="NVarChar(100)")]
		public string LookupDatabase
		{
			get
			{
				return this._LookupDatabase;
			}
			set
			{
				if ((this._LookupDatabase != value))
				{
					this.SendPropertyChanging();
					this._LookupDatabase = value;
					this.SendPropertyChanged("LookupDatabase");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LookupUser", DbType="NVarChar(50)")]
		public string LookupUser
		{
			get
			{
				return this._LookupUser;
			}
			set
			{
				if ((this._LookupUser != value))
				{
					this.SendPropertyChanging();
					this._LookupUser = value;
					this.SendPropertyChanged("LookupUser");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LookupPassword", DbType="NVarChar(50)")]
		public string LookupPassword
		{
			get
			{
				return this._LookupPassword;
			}
			set
			{
				if ((this._LookupPassword != value))
				{
					this.SendPropertyChanging();
					this._LookupPassword = value;
					this.SendPropertyChanged("LookupPassword");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Available", DbType="Bit")]
		public System.Nullable<bool> Available
		{
			get
			{
				return this._Available;
			}
			set
			{
				// A Bit column without NOT NULL maps to Nullable<bool>, so a row may hold true,
				// false or null, and setting it from null to false still notifies.
				if ((this._Available != value))
				{
					this.SendPropertyChanging();
					this._Available = value;
					this.SendPropertyChanged("Available");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CultureName", DbType="NVarChar(50)")]
		public string CultureName
		{
			get
			{
				return this._CultureName;
			}
			set
			{
				if ((this._CultureName != value))
				{
					this.SendPropertyChanging();
					this._CultureName = value;
					this.SendPropertyChanged("CultureName");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ImageIndex", DbType="SmallInt")]
		public System.Nullable<short> ImageIndex
		{
			get
			{
				return this._ImageIndex;
			}
			set
			{
				if ((this._ImageIndex != value))
				{
					this.SendPropertyChanging();
					this._ImageIndex = value;
					this.SendPropertyChanged("ImageIndex");
				}
			}
		}

		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;

		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				// Listeners receive the shared empty args, so they cannot tell which column is
				// changing; only PropertyChanged names it.
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				// A new args object per raise carries the exact name passed by the setter, and
				// that name must match the property for listeners to react to the right member.
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}

/*
 * Maps one row of dbo.CardHolders_Detail to a LINQ to SQL entity. The row holds a person's name,
 * contact details, address, physical description, dates, photo and signature, school details,
 * department and card status. Each public property is bound by its Column attribute to the private
 * field named in Storage, and LINQ to SQL fills those fields directly when it reads rows, so the
 * setters run only when other code assigns values. No column is marked as a primary key, and LINQ
 * to SQL will not insert, update or delete rows for a mapping without one, so a DataContext can
 * query this class but not write it back. The setters raise no change notifications.
 */
using System;
using System.Data;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Data.SqlTypes;
using System.Linq.Expressions;
namespace TelmeVan.Premisys
{
	[Table(Name="dbo.CardHolders_Detail")]
	public class CardHolder
	{
		/// <summary>
		/// Leaves every field at its default: null for strings, Binary and nullable members, and 0
		/// for CardHolder_ID.
		/// </summary>
		public CardHolder()
		{}
		/// <summary>
		/// IsDbGenerated marks the value as produced by the database identity, so whatever is
		/// assigned here is not sent as an inserted value; AutoSync.Always asks LINQ to SQL to read
		/// the column back after writes.
		/// </summary>
		[Column(Storage="_CardHolder_ID", AutoSync=AutoSync.Always, DbType="BigInt NOT NULL IDENTITY", IsDbGenerated=true)]
		public long CardHolder_ID
		{
			get
			{
				return _CardHolder_ID;
			}
			set
			{
				// String != compares contents ordinally, so reassigning an equal string held in
				// another instance leaves the field untouched; every setter below uses the same
				// guard.
				if ((_CardHolder_ID != value))
				{
					_CardHolder_ID = value;
				}
			}
		}
		[Column(Storage="_FirstName", DbType="NVarChar(50)")]
		public string FirstName
		{
			get
			{
				return _FirstName;
			}
			set
			{
				if ((_FirstName != value))
				{
					_FirstName = value;
				}
			}
		}
		/// <summary>
		/// The setter does not enforce the NVarChar(3) limit, or any other column length in this
		/// class; a four-letter value is stored in the field unchanged.
		/// </summary>
		[Column(Storage="_MI", DbType="NVarChar(3)")]
		public string MI
		{
			get
			{
				return _MI;
			}
			set
			{
				if ((_MI != value))
				{
					_MI = value;
				}
			}
		}
		[Column(Storage="_LastName", DbType="NVarChar(50)")]
		public string LastName
		{
			get
			{
				return _LastName;
			}
			set
			{
				if ((_LastName != value))
				{
					_LastName = value;
				}
			}
		}
		/// <summary>
		/// Null means no employee number and is distinct from 0: with the lifted != operator, null
		/// != 0 is true, so setting 0 over null assigns, while setting null over null does not.
		/// </summary>
		[Column(Storage="_EmployeeNumber", DbType="Int")]
		public System.Nullable<int> EmployeeNumber
		{
			get
			{
				return _EmployeeNumber;
			}
			set
			{
				if ((_EmployeeNumber != value))
				{
					_EmployeeNumber = value;
				}
			}
		}
		[Column(Storage="_JobTitle", DbType="NVarChar(50)")]
		public string JobTitle
		{
			get
			{
				return _JobTitle;
			}
			set
			{
				if ((_JobTitle != value))
				{
					_JobTitle = value;
				}
			}
		}
		[Column(Storage="_Address", DbType="NVarChar(255)")]
		public string Address
		{
			get
			{
				return _Address;
			}
			set
			{
				if ((_Address != value))
				{
					_Address = value;
				}
			}
		}
		[Column(Storage="_City", DbType="NVarChar(50)")]
		public string City
		{
			get
			{
				return _City;
			}
			set
			{
				if ((_City != value))
				{
					_City = value;
				}
			}
		}
		[Column(Storage="_Province", DbType="NVarChar(20)")]
		public string Province
		{
			get
			{
				return _Province;
			}
			set
			{
				if ((_Province != value))
				{
					_Province = value;
				}
			}
		}
		[Column(Storage="_PostalCode", DbType="NVarChar(10)")]
		public string PostalCode
		{
			get
			{
				return _PostalCode;
			}
			set
			{
				if ((_PostalCode != value))
				{
					_PostalCode = value;
				}
			}
		}
		[Column(Storage="_Country", DbType="NVarChar(50)")]
		public string Country
		{
			get
			{
				return _Country;
			}
			set
			{
				if ((_Country != value))
				{
					_Country = value;
				}
			}
		}
		[Column(Storage="_Company", DbType="NVarChar(50)")]
		public string Company
		{
			get
			{
				return _Company;
			}
			set
			{
				if ((_Company != value))
				{
					_Company = value;
				}
			}
		}
		[Column(Storage="_Office", DbType="NVarChar(50)")]
		public string Office
		{
			get
			{
				return _Office;
			}
			set
			{
				if ((_Office != value))
				{
					_Office = value;
				}
			}
		}
		[Column(Storage="_Assistant", DbType="NVarChar(50)")]
		public string Assistant
		{
			get
			{
				return _Assistant;
			}
			set
			{
				if ((_Assistant != value))
				{
					_Assistant = value;
				}
			}
		}
		[Column(Storage="_HomePhone", DbType="NVarChar(50)")]
		public string HomePhone
		{
			get
			{
				return _HomePhone;
			}
			set
			{
				if ((_HomePhone != value))
				{
					_HomePhone = value;
				}
			}
		}
		[Column(Storage="_Fax", DbType="NVarChar(50)")]
		public string Fax
		{
			get
			{
				return _Fax;
			}
			set
			{
				if ((_Fax != value))
				{
					_Fax = value;
				}
			}
		}
		[Column(Storage="_WorkPhone", DbType="NVarChar(50)")]
		public string WorkPhone
		{
			get
			{
				return _WorkPhone;
			}
			set
			{
				if ((_WorkPhone != value))
				{
					_WorkPhone = value;
				}
			}
		}
		[Column(Storage="_EmailAddress", DbType="NVarChar(50)")]
		public string EmailAddress
		{
			get
			{
				return _EmailAddress;
			}
			set
			{
				if ((_EmailAddress != value))
				{
					_EmailAddress = value;
				}
			}
		}
		[Column(Storage="_Pager", DbType="NVarChar(50)")]
		public string Pager
		{
			get
			{
				return _Pager;
			}
			set
			{
				if ((_Pager != value))
				{
					_Pager = value;
				}
			}
		}
		[Column(Storage="_MobilePhone", DbType="NVarChar(50)")]
		public string MobilePhone
		{
			get
			{
				return _MobilePhone;
			}
			set
			{
				if ((_MobilePhone != value))
				{
					_MobilePhone = value;
				}
			}
		}
		/// <summary>
		/// Null stands for no date of birth; SQL datetime covers a narrower range than
		/// System.DateTime, so DateTime.MinValue cannot be stored in this column.
		/// </summary>
		[Column(Storage="_DateOfBirth", DbType="DateTime")]
		public System.Nullable<System.DateTime> DateOfBirth
		{
			get
			{
				return _DateOfBirth;
			}
			set
			{
				if ((_DateOfBirth != value))
				{
					_DateOfBirth = value;
				}
			}
		}
		[Column(Storage="_Sex", DbType="NVarChar(50)")]
		public string Sex
		{
			get
			{
				return _Sex;
			}
			set
			{
				if ((_Sex != value))
				{
					_Sex = value;
				}
			}
		}
		/// <summary>
		/// Height and Weight are free text of up to 50 characters with no unit or number parsing,
		/// so "180" and "180 cm" are both kept exactly as given.
		/// </summary>
		[Column(Storage="_Height", DbType="NVarChar(50)")]
		public string Height
		{
			get
			{
				return _Height;
			}
			set
			{
				if ((_Height != value))
				{
					_Height = value;
				}
			}
		}
		[Column(Storage="_Weight", DbType="NVarChar(50)")]
		public string Weight
		{
			get
			{
				return _Weight;
			}
			set
			{
				if ((_Weight != value))
				{
					_Weight = value;
				}
			}
		}
		[Column(Storage="_HairColor", DbType="NVarChar(50)")]
		public string HairColor
		{
			get
			{
				return _HairColor;
			}
			set
			{
				if ((_HairColor != value))
				{
					_HairColor = value;
				}
			}
		}
		[Column(Storage="_EyeColor", DbType="NVarChar(50)")]
		public string EyeColor
		{
			get
			{
				return _EyeColor;
			}
			set
			{
				if ((_EyeColor != value))
				{
					_EyeColor = value;
				}
			}
		}
		/// <summary>
		/// Nothing in this class stamps LastEditDate when other properties change; it holds only
		/// what a caller or the database supplies.
		/// </summary>
		[Column(Storage="_LastEditDate", DbType="DateTime")]
		public System.Nullable<System.DateTime> LastEditDate
		{
			get
			{
				return _LastEditDate;
			}
			set
			{
				if ((_LastEditDate != value))
				{
					_LastEditDate = value;
				}
			}
		}
		/// <summary>
		/// StartDate and EndDate are independent nullable values; the class does not check that
		/// EndDate falls after StartDate, and either can be null on its own.
		/// </summary>
		[Column(Storage="_StartDate", DbType="DateTime")]
		public System.Nullable<System.DateTime> StartDate
		{
			get
			{
				return _StartDate;
			}
			set
			{
				if ((_StartDate != value))
				{
					_StartDate = value;
				}
			}
		}
		[Column(Storage="_EndDate", DbType="DateTime")]
		public System.Nullable<System.DateTime> EndDate
		{
			get
			{
				return _EndDate;
			}
			set
			{
				if ((_EndDate != value))
				{
					_EndDate = value;
				}
			}
		}
		/// <summary>
		/// Image columns use UpdateCheck.Never so they are left out of the original-value
		/// comparison LINQ to SQL builds for optimistic concurrency, because SQL Server cannot
		/// compare image or ntext values with =; Signature and Notes are marked the same way.
		/// </summary>
		[Column(Storage="_Photo", DbType="Image", UpdateCheck=UpdateCheck.Never)]
		public System.Data.Linq.Binary Photo
		{
			get
			{
				return _Photo;
			}
			set
			{
				if ((_Photo != value))
				{
					_Photo = value;
				}
			}
		}
		/// <summary>
		/// PhotoShare is a separate string column; the class does not tie it to the Photo bytes, so
		/// either can be set or null independently of the other.
		/// </summary>
		[Column(Storage="_PhotoShare", DbType="NVarChar(255)")]
		public string PhotoShare
		{
			get
			{
				return _PhotoShare;
			}
			set
			{
				if ((_PhotoShare != value))
				{
					_PhotoShare = value;
				}
			}
		}
		[Column(Storage="_Signature", DbType="Image", UpdateCheck=UpdateCheck.Never)]
		public System.Data.Linq.Binary Signature
		{
			get
			{
				return _Signature;
			}
			set
			{
				if ((_Signature != value))
				{
					_Signature = value;
				}
			}
		}
		[Column(Storage="_SignatureShare", DbType="NVarChar(255)")]
		public string SignatureShare
		{
			get
			{
				return _SignatureShare;
			}
			set
			{
				if ((_SignatureShare != value))
				{
					_SignatureShare = value;
				}
			}
		}
		/// <summary>
		/// Stored as text of up to 20 characters, so dashes or spaces are kept as entered; no
		/// format is checked here.
		/// </summary>
		[Column(Storage="_SSN", DbType="NVarChar(20)")]
		public string SSN
		{
			get
			{
				return _SSN;
			}
			set
			{
				if ((_SSN != value))
				{
					_SSN = value;
				}
			}
		}
		[Column(Storage="_Credentials", DbType="NVarChar(50)")]
		public string Credentials
		{
			get
			{
				return _Credentials;
			}
			set
			{
				if ((_Credentials != value))
				{
					_Credentials = value;
				}
			}
		}
		[Column(Storage="_PreferredName", DbType="NVarChar(50)")]
		public string PreferredName
		{
			get
			{
				return _PreferredName;
			}
			set
			{
				if ((_PreferredName != value))
				{
					_PreferredName = value;
				}
			}
		}
		[Column(Storage="_Notes", DbType="NText", UpdateCheck=UpdateCheck.Never)]
		public string Notes
		{
			get
			{
				return _Notes;
			}
			set
			{
				if ((_Notes != value))
				{
					_Notes = value;
				}
			}
		}
		/// <summary>
		/// Null and 0 are different states for this count, and the class has no increment, so
		/// changing it means assigning a whole new value.
		/// </summary>
		[Column(Storage="_LostBadgeCount", DbType="Int")]
		public System.Nullable<int> LostBadgeCount
		{
			get
			{
				return _LostBadgeCount;
			}
			set
			{
				if ((_LostBadgeCount != value))
				{
					_LostBadgeCount = value;
				}
			}
		}
		[Column(Storage="_HomeRoomNo", DbType="NVarChar(50)")]
		public string HomeRoomNo
		{
			get
			{
				return _HomeRoomNo;
			}
			set
			{
				if ((_HomeRoomNo != value))
				{
					_HomeRoomNo = value;
				}
			}
		}
		/// <summary>
		/// HomeRoomNo, SchoolBusNo, SchoolIDNo and Grade are all NVarChar(50) text, so values that
		/// contain letters, such as "12B", fit without conversion.
		/// </summary>
		[Column(Storage="_SchoolBusNo", DbType="NVarChar(50)")]
		public string SchoolBusNo
		{
			get
			{
				return _SchoolBusNo;
			}
			set
			{
				if ((_SchoolBusNo != value))
				{
					_SchoolBusNo = value;
				}
			}
		}
		[Column(Storage="_SchoolIDNo", DbType="NVarChar(50)")]
		public string SchoolIDNo
		{
			get
			{
				return _SchoolIDNo;
			}
			set
			{
				if ((_SchoolIDNo != value))
				{
					_SchoolIDNo = value;
				}
			}
		}
		[Column(Storage="_Grade", DbType="NVarChar(50)")]
		public string Grade
		{
			get
			{
				return _Grade;
			}
			set
			{
				if ((_Grade != value))
				{
					_Grade = value;
				}
			}
		}
		[Column(Storage="_EmergencyContact", DbType="NVarChar(50)")]
		public string EmergencyContact
		{
			get
			{
				return _EmergencyContact;
			}
			set
			{
				if ((_EmergencyContact != value))
				{
					_EmergencyContact = value;
				}
			}
		}
		[Column(Storage="_ContactPhoneNo", DbType="NVarChar(50)")]
		public string ContactPhoneNo
		{
			get
			{
				return _ContactPhoneNo;
			}
			set
			{
				if ((_ContactPhoneNo != value))
				{
					_ContactPhoneNo = value;
				}
			}
		}
		/// <summary>
		/// Name binds this property to the Department_Name column, whose name differs from the
		/// property's; Storage still points at the private field.
		/// </summary>
		[Column(Name="Department_Name", Storage="_DepartmentName", DbType="nvarchar(50)")]
		public string DepartmentName
		{
			get
			{
				return _DepartmentName;
			}
			set
			{
				if ((_DepartmentName != value))
				{
					_DepartmentName = value;
				}
			}
		}
		/// <summary>
		/// Mapped the same way as DepartmentName, to Department_Description, and allows up to 100
		/// characters.
		/// </summary>
		[Column(Name="Department_Description", Storage="_DepartmentDescription", DbType="nvarchar(100)")]
		public string DepartmentDescription
		{
			get
			{
				return _DepartmentDescription;
			}
			set
			{
				if ((_DepartmentDescription != value))
				{
					_DepartmentDescription = value;
				}
			}
		}
		/// <summary>
		/// Three states: true, false and null; a caller testing == true treats null as not active,
		/// and a test of == false also rejects null.
		/// </summary>
		[Column(Storage="_CardIsActive", DbType="bit")]
		public System.Nullable<bool> CardIsActive
		{
			get
			{
				return _CardIsActive;
			}
			set
			{
				if ((_CardIsActive != value))
				{
					_CardIsActive = value;
				}
			}
		}
		/// <summary>
		/// Backing fields named by each Column's Storage value; LINQ to SQL looks them up by name,
		/// so renaming one without updating its attribute breaks the mapping.
		/// </summary>
		private long _CardHolder_ID;
		private string _FirstName;
		private string _MI;
		private string _LastName;
		private System.Nullable<int> _EmployeeNumber;
		private string _JobTitle;
		private string _Address;
		private string _City;
		private string _Province;
		private string _PostalCode;
		private string _Country;
		private string _Company;
		private string _Office;
		private string _Assistant;
		private string _HomePhone;
		private string _Fax;
		private string _WorkPhone;
		private string _EmailAddress;
		private string _Pager;
		private string _MobilePhone;
		private System.Nullable<System.DateTime> _DateOfBirth;
		private string _Sex;
		private string _Height;
		private string _Weight;
		private string _HairColor;
		private string _EyeColor;
		private System.Nullable<System.DateTime> _LastEditDate;
		private System.Nullable<System.DateTime> _StartDate;
		private System.Nullable<System.DateTime> _EndDate;
		private System.Data.Linq.Binary _Photo;
		private string _PhotoShare;
		private System.Data.Linq.Binary _Signature;
		private string _SignatureShare;
		private string _SSN;
		private string _Credentials;
		private string _PreferredName;
		private string _Notes;
		private System.Nullable<int> _LostBadgeCount;
		private string _HomeRoomNo;
		private string _SchoolBusNo;
		private string _SchoolIDNo;
		private string _Grade;
		private string _EmergencyContact;
		private string _ContactPhoneNo;
		private string _DepartmentName;
		private string _DepartmentDescription;
		private System.Nullable<bool> _CardIsActive;
	}
}

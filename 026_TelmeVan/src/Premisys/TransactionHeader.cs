/*
 * Maps rows of dbo.TransactionHeader to a LINQ to SQL entity and adds static helpers that count,
 * delete and export those rows. Each scalar property writes a backing field named in its Column
 * attribute and raises PropertyChanging before and PropertyChanged after a real change, which is
 * how a DataContext's change tracker learns of edits. The 23 one-to-one references and the
 * TypeEngages set all join on Transaction_ID, and their setters update both ends of each link
 * together. The static members work through short-lived data contexts or SqlConnections, built
 * from the configured SystemDBConnStr or, in the UsingWindowsAuthenticationConnection variants,
 * from a fixed integrated-security string. Purge counts matching rows before running a raw DELETE,
 * and Archive runs a stored procedure over a date window and writes the result with its schema to
 * an XML file. Warning 1591, missing XML documentation on public members, is turned off for the
 * file and restored at its end.
 */
#pragma warning disable 1591

namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Data.SqlClient;
	using System.Linq;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;
	using TelmeVan.Extensions;

	/// <summary>
	/// Binds the class to dbo.TransactionHeader. Because the class implements
	/// INotifyPropertyChanging, a DataContext can track edits through events instead of keeping a
	/// copy of every loaded row to compare on SubmitChanges.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TransactionHeader")]
	public class TransactionHeader : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		/// <summary>
		/// LINQ to SQL fills these backing fields directly through each Column attribute's Storage
		/// name. Loading a row therefore sets them without running the property setters and without
		/// raising any events.
		/// </summary>
		private long _Transaction_ID;
		
		/// <summary>
		/// Nullable fields mirror columns declared without NOT NULL. The non-nullable ones, such as
		/// _SCP_ID and _NameSpace_ID, mirror NOT NULL columns and start at zero on a new object.
		/// </summary>
		private System.Nullable<short> _SITE_ID;
		
		private System.Nullable<short> _Channel_ID;
		
		private short _SCP_ID;
		
		private string _SITE_Name;
		
		private System.Nullable<long> _Serial_Number;
		
		private string _SCP_Name;
		
		private string _Channel_Name;
		
		private System.Nullable<System.DateTime> _Trans_Time;
		
		private System.Nullable<short> _Source_ID;
		
		private short _NameSpace_ID;
		
		private System.Nullable<System.DateTime> _GMT_Time;
		
		private System.Nullable<short> _Tran_Code;
		
		/// <summary>
		/// _Record_Time is the only non-nullable DateTime. It is the column that the static counts,
		/// purges and first and last date lookups compare against.
		/// </summary>
		private System.DateTime _Record_Time;
		
		private short _SourceType_ID;
		
		private System.Nullable<short> _Source_DB_ID;
		
		private short _TransactionType_ID;
		
		private string _Source_Name;
		
		private System.Nullable<long> _CardHolder_ID;
		
		private System.Nullable<long> _Card_Number;
		
		private string _CardHolder_Name;
		
		private System.Nullable<short> _SystemGeneratedFlag;
		
		/// <summary>
		/// Each EntityRef holds at most one related entity of the named type, joined on
		/// Transaction_ID. Until it is loaded or assigned it holds nothing.
		/// </summary>
		private EntityRef<TypeACR> _TypeACR;
		
		private EntityRef<TypeActivate> _TypeActivate;
		
		private EntityRef<TypeArea> _TypeArea;
		
		private EntityRef<TypeASCII> _TypeASCII;
		
		private EntityRef<TypeAsset> _TypeAsset;
		
		private EntityRef<TypeBio1> _TypeBio1;
		
		private EntityRef<TypeCardBcd> _TypeCardBcd;
		
		private EntityRef<TypeCardBin> _TypeCardBin;
		
		private EntityRef<TypeCardFull> _TypeCardFull;
		
		private EntityRef<TypeCardID> _TypeCardID;
		
		private EntityRef<TypeCO> _TypeCO;
		
		private EntityRef<TypeCosDoor> _TypeCosDoor;
		
		private EntityRef<TypeDefault> _TypeDefault;
		
		private EntityRef<TypeMPG> _TypeMPG;
		
		private EntityRef<TypeProcedure> _TypeProcedure;
		
		private EntityRef<TypeREX> _TypeREX;
		
		private EntityRef<TypeSioComm> _TypeSioComm;
		
		private EntityRef<TypeSioDiag> _TypeSioDiag;
		
		private EntityRef<TypeSy> _TypeSy;
		
		private EntityRef<TypeSysComm> _TypeSysComm;
		
		private EntityRef<TypeUseLimit> _TypeUseLimit;
		
		private EntityRef<TypeUserCmnd> _TypeUserCmnd;
		
		private EntityRef<TypeUserCmndX> _TypeUserCmndX;
		
		/// <summary>
		/// _TypeEngages is the only to-many link. It can hold any number of TypeEngage entities
		/// that share this Transaction_ID.
		/// </summary>
		private EntitySet<TypeEngage> _TypeEngages;

        /// <summary>
        /// One shared instance with an empty property name is reused for every PropertyChanging
        /// raise, so no new args object is allocated per setter call.
        /// </summary>
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

        /// <summary>
        /// Integrated Security=SSPI makes SQL Server authenticate with the Windows identity of the
        /// running process rather than a SQL login. Only the methods whose names end in
        /// UsingWindowsAuthenticationConnection read this constant; every other static member uses
        /// the configured SystemDBConnStr.
        /// </summary>
        private const string WindowsAuthenticationConnectionString = @"Data Source=(local)\TELMEVAN;Initial Catalog=PremiSys;Integrated Security=SSPI;";
	
		/// <summary>
		/// The constructor only prepares relationship storage, and scalar fields keep their
		/// language defaults. A new instance therefore has Record_Time equal to DateTime.MinValue,
		/// which is earlier than the 1753 lower limit of SQL Server's DateTime type, so it must be
		/// set before the row is inserted.
		/// </summary>
		public TransactionHeader()
		{
			// default(EntityRef<T>) holds no entity and reports HasLoadedOrAssignedValue as false,
			// and the association setters below test exactly that state.
			this._TypeACR = default(EntityRef<TypeACR>);
			this._TypeActivate = default(EntityRef<TypeActivate>);
			this._TypeArea = default(EntityRef<TypeArea>);
			this._TypeASCII = default(EntityRef<TypeASCII>);
			this._TypeAsset = default(EntityRef<TypeAsset>);
			this._TypeBio1 = default(EntityRef<TypeBio1>);
			this._TypeCardBcd = default(EntityRef<TypeCardBcd>);
			this._TypeCardBin = default(EntityRef<TypeCardBin>);
			this._TypeCardFull = default(EntityRef<TypeCardFull>);
			this._TypeCardID = default(EntityRef<TypeCardID>);
			this._TypeCO = default(EntityRef<TypeCO>);
			this._TypeCosDoor = default(EntityRef<TypeCosDoor>);
			this._TypeDefault = default(EntityRef<TypeDefault>);
			this._TypeMPG = default(EntityRef<TypeMPG>);
			this._TypeProcedure = default(EntityRef<TypeProcedure>);
			this._TypeREX = default(EntityRef<TypeREX>);
			this._TypeSioComm = default(EntityRef<TypeSioComm>);
			this._TypeSioDiag = default(EntityRef<TypeSioDiag>);
			this._TypeSy = default(EntityRef<TypeSy>);
			this._TypeSysComm = default(EntityRef<TypeSysComm>);
			this._TypeUseLimit = default(EntityRef<TypeUseLimit>);
			this._TypeUserCmnd = default(EntityRef<TypeUserCmnd>);
			this._TypeUserCmndX = default(EntityRef<TypeUserCmndX>);
			// The two callbacks fire whenever an entity enters or leaves the set, whether through
			// Add, Remove or Assign. This keeps each TypeEngage's back reference in step with its
			// membership in the set.
			this._TypeEngages = new EntitySet<TypeEngage>(new Action<TypeEngage>(this.attach_TypeEngages), new Action<TypeEngage>(this.detach_TypeEngages));
		}
		
		/// <summary>
		/// Transaction_ID is an identity primary key. IsDbGenerated keeps it out of the INSERT, and
		/// AutoSync.OnInsert copies the value that SQL Server generated back into _Transaction_ID
		/// after SubmitChanges inserts the row. Every association below uses it as both ThisKey and
		/// OtherKey.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", AutoSync=AutoSync.OnInsert, DbType="BigInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public long Transaction_ID
		{
			get
			{
				return this._Transaction_ID;
			}
			set
			{
				// Because of this equality test, assigning the current value raises no events and
				// marks nothing as changed. For example, setting 42 when the field already holds
				// 42 does nothing.
				if ((this._Transaction_ID != value))
				{
					// PropertyChanging is raised before the field is written so that a listening
					// change tracker can record the old state. Raising it after the write would
					// let the original value be lost.
					this.SendPropertyChanging();
					this._Transaction_ID = value;
					this.SendPropertyChanged("Transaction_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt")]
		public System.Nullable<short> SITE_ID
		{
			get
			{
				return this._SITE_ID;
			}
			set
			{
				// The comparison of two Nullable<short> values is lifted. Null against null counts
				// as equal and skips the events, while null against 5, or 5 against null, counts
				// as a change.
				if ((this._SITE_ID != value))
				{
					this.SendPropertyChanging();
					this._SITE_ID = value;
					this.SendPropertyChanged("SITE_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt")]
		public System.Nullable<short> Channel_ID
		{
			get
			{
				return this._Channel_ID;
			}
			set
			{
				if ((this._Channel_ID != value))
				{
					this.SendPropertyChanging();
					this._Channel_ID = value;
					this.SendPropertyChanged("Channel_ID");
				}
			}
		}
		
		/// <summary>
		/// SCP_ID maps a NOT NULL SmallInt to a plain short. It can never hold null, and a fresh
		/// object carries 0 unless it is set.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID
		{
			get
			{
				return this._SCP_ID;
			}
			set
			{
				if ((this._SCP_ID != value))
				{
					this.SendPropertyChanging();
					this._SCP_ID = value;
					this.SendPropertyChanged("SCP_ID");
				}
			}
		}
		
		/// <summary>
		/// String != compares by value, so assigning an equal string from another source raises
		/// nothing, while null and the empty string count as different. The NVarChar(255) length
		/// exists only in DbType; the setter checks nothing.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_Name", DbType="NVarChar(255)")]
		public string SITE_Name
		{
			get
			{
				return this._SITE_Name;
			}
			set
			{
				if ((this._SITE_Name != value))
				{
					this.SendPropertyChanging();
					this._SITE_Name = value;
					this.SendPropertyChanged("SITE_Name");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Serial_Number", DbType="BigInt")]
		public System.Nullable<long> Serial_Number
		{
			get
			{
				return this._Serial_Number;
			}
			set
			{
				if ((this._Serial_Number != value))
				{
					this.SendPropertyChanging();
					this._Serial_Number = value;
					this.SendPropertyChanged("Serial_Number");
				}
			}
		}
		
		/// <summary>
		/// SCP_Name is stored separately from SCP_ID, and nothing here keeps the two consistent
		/// with each other.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_Name", DbType="NVarChar(255)")]
		public string SCP_Name
		{
			get
			{
				return this._SCP_Name;
			}
			set
			{
				if ((this._SCP_Name != value))
				{
					this.SendPropertyChanging();
					this._SCP_Name = value;
					this.SendPropertyChanged("SCP_Name");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_Name", DbType="NVarChar(255)")]
		public string Channel_Name
		{
			get
			{
				return this._Channel_Name;
			}
			set
			{
				if ((this._Channel_Name != value))
				{
					this.SendPropertyChanging();
					this._Channel_Name = value;
					this.SendPropertyChanged("Channel_Name");
				}
			}
		}
		
		/// <summary>
		/// Trans_Time and GMT_Time are both nullable and are set independently; this class never
		/// derives one from the other.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Trans_Time", DbType="DateTime")]
		public System.Nullable<System.DateTime> Trans_Time
		{
			get
			{
				return this._Trans_Time;
			}
			set
			{
				if ((this._Trans_Time != value))
				{
					this.SendPropertyChanging();
					this._Trans_Time = value;
					this.SendPropertyChanged("Trans_Time");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Source_ID", DbType="SmallInt")]
		public System.Nullable<short> Source_ID
		{
			get
			{
				return this._Source_ID;
			}
			set
			{
				if ((this._Source_ID != value))
				{
					this.SendPropertyChanging();
					this._Source_ID = value;
					this.SendPropertyChanged("Source_ID");
				}
			}
		}
		
		/// <summary>
		/// NameSpace_ID is a NOT NULL SmallInt, so like SCP_ID it is a plain short and defaults to
		/// 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt NOT NULL")]
		public short NameSpace_ID
		{
			get
			{
				return this._NameSpace_ID;
			}
			set
			{
				if ((this._NameSpace_ID != value))
				{
					this.SendPropertyChanging();
					this._NameSpace_ID = value;
					this.SendPropertyChanged("NameSpace_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GMT_Time", DbType="DateTime")]
		public System.Nullable<System.DateTime> GMT_Time
		{
			get
			{
				return this._GMT_Time;
			}
			set
			{
				if ((this._GMT_Time != value))
				{
					this.SendPropertyChanging();
					this._GMT_Time = value;
					this.SendPropertyChanged("GMT_Time");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Tran_Code", DbType="SmallInt")]
		public System.Nullable<short> Tran_Code
		{
			get
			{
				return this._Tran_Code;
			}
			set
			{
				if ((this._Tran_Code != value))
				{
					this.SendPropertyChanging();
					this._Tran_Code = value;
					this.SendPropertyChanged("Tran_Code");
				}
			}
		}
		
		/// <summary>
		/// DateTime != compares ticks only. Two values for the same instant but with different Kind
		/// count as equal and raise no events.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Record_Time", DbType="DateTime NOT NULL")]
		public System.DateTime Record_Time
		{
			get
			{
				return this._Record_Time;
			}
			set
			{
				if ((this._Record_Time != value))
				{
					this.SendPropertyChanging();
					this._Record_Time = value;
					this.SendPropertyChanged("Record_Time");
				}
			}
		}
		
		/// <summary>
		/// SourceType_ID and TransactionType_ID are both NOT NULL SmallInts mapped to plain shorts,
		/// so neither can hold null.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceType_ID", DbType="SmallInt NOT NULL")]
		public short SourceType_ID
		{
			get
			{
				return this._SourceType_ID;
			}
			set
			{
				if ((this._SourceType_ID != value))
				{
					this.SendPropertyChanging();
					this._SourceType_ID = value;
					this.SendPropertyChanged("SourceType_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Source_DB_ID", DbType="SmallInt")]
		public System.Nullable<short> Source_DB_ID
		{
			get
			{
				return this._Source_DB_ID;
			}
			set
			{
				if ((this._Source_DB_ID != value))
				{
					this.SendPropertyChanging();
					this._Source_DB_ID = value;
					this.SendPropertyChanged("Source_DB_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt NOT NULL")]
		public short TransactionType_ID
		{
			get
			{
				return this._TransactionType_ID;
			}
			set
			{
				if ((this._TransactionType_ID != value))
				{
					this.SendPropertyChanging();
					this._TransactionType_ID = value;
					this.SendPropertyChanged("TransactionType_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Source_Name", DbType="NVarChar(255)")]
		public string Source_Name
		{
			get
			{
				return this._Source_Name;
			}
			set
			{
				if ((this._Source_Name != value))
				{
					this.SendPropertyChanging();
					this._Source_Name = value;
					this.SendPropertyChanged("Source_Name");
				}
			}
		}
		
		/// <summary>
		/// CardHolder_ID, Card_Number and CardHolder_Name are separate columns; the class does not
		/// link them to each other or to any entity.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_ID", DbType="BigInt")]
		public System.Nullable<long> CardHolder_ID
		{
			get
			{
				return this._CardHolder_ID;
			}
			set
			{
				if ((this._CardHolder_ID != value))
				{
					this.SendPropertyChanging();
					this._CardHolder_ID = value;
					this.SendPropertyChanged("CardHolder_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Number", DbType="BigInt")]
		public System.Nullable<long> Card_Number
		{
			get
			{
				return this._Card_Number;
			}
			set
			{
				if ((this._Card_Number != value))
				{
					this.SendPropertyChanging();
					this._Card_Number = value;
					this.SendPropertyChanged("Card_Number");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_Name", DbType="NVarChar(255)")]
		public string CardHolder_Name
		{
			get
			{
				return this._CardHolder_Name;
			}
			set
			{
				if ((this._CardHolder_Name != value))
				{
					this.SendPropertyChanging();
					this._CardHolder_Name = value;
					this.SendPropertyChanged("CardHolder_Name");
				}
			}
		}
		
		/// <summary>
		/// SystemGeneratedFlag is a nullable SmallInt rather than a bit. It can hold null or any
		/// short value, and this class gives none of those values special meaning.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SystemGeneratedFlag", DbType="SmallInt")]
		public System.Nullable<short> SystemGeneratedFlag
		{
			get
			{
				return this._SystemGeneratedFlag;
			}
			set
			{
				if ((this._SystemGeneratedFlag != value))
				{
					this.SendPropertyChanging();
					this._SystemGeneratedFlag = value;
					this.SendPropertyChanged("SystemGeneratedFlag");
				}
			}
		}
		
		/// <summary>
		/// With IsForeignKey=false and Transaction_ID as both ThisKey and OtherKey, this is the
		/// parent side of a one-to-one link: the TypeACR entity carries the key, and IsUnique says
		/// at most one exists per header.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeACR", Storage="_TypeACR", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeACR TypeACR
		{
			get
			{
				// Reading Entity can trigger a deferred load from the database when the object was
				// materialized by a DataContext with deferred loading on.
				return this._TypeACR.Entity;
			}
			set
			{
				// When the reference has never been loaded or assigned, as on a new object, the
				// second test lets even a null-to-null assignment through. The setter then runs
				// and marks the reference as assigned.
				TypeACR previousValue = this._TypeACR.Entity;
				if (((previousValue != value) 
							|| (this._TypeACR.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						// This side is cleared before the old child is told. If the child's setter
						// then calls back into this property, previousValue is null and no second
						// detach happens.
						this._TypeACR.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeACR.Entity = value;
					if ((value != null))
					{
						// The child is pointed back here only when it is non-null, so assigning
						// null detaches the old child and leaves nothing attached.
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeACR");
				}
			}
		}
		
		/// <summary>
		/// TypeActivate follows the same one-to-one pattern as TypeACR: the child carries the
		/// Transaction_ID key, and both ends are updated together.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeActivate", Storage="_TypeActivate", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeActivate TypeActivate
		{
			get
			{
				return this._TypeActivate.Entity;
			}
			set
			{
				TypeActivate previousValue = this._TypeActivate.Entity;
				if (((previousValue != value) 
							|| (this._TypeActivate.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeActivate.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeActivate.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeActivate");
				}
			}
		}
		
		/// <summary>
		/// For example, if H2.TypeArea = A is set while A is linked to another header H1, this
		/// setter detaches only H2's previous child and does not touch H1 itself.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeArea", Storage="_TypeArea", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeArea TypeArea
		{
			get
			{
				return this._TypeArea.Entity;
			}
			set
			{
				TypeArea previousValue = this._TypeArea.Entity;
				if (((previousValue != value) 
							|| (this._TypeArea.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeArea.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeArea.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeArea");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeASCII", Storage="_TypeASCII", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeASCII TypeASCII
		{
			get
			{
				return this._TypeASCII.Entity;
			}
			set
			{
				TypeASCII previousValue = this._TypeASCII.Entity;
				if (((previousValue != value) 
							|| (this._TypeASCII.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeASCII.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeASCII.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeASCII");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeAsset", Storage="_TypeAsset", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeAsset TypeAsset
		{
			get
			{
				return this._TypeAsset.Entity;
			}
			set
			{
				TypeAsset previousValue = this._TypeAsset.Entity;
				if (((previousValue != value) 
							|| (this._TypeAsset.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeAsset.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeAsset.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeAsset");
				}
			}
		}
		
		/// <summary>
		/// The TypeBio1 link uses the same key pair and the same detach-then-attach order as the
		/// links above.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeBio1", Storage="_TypeBio1", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeBio1 TypeBio1
		{
			get
			{
				return this._TypeBio1.Entity;
			}
			set
			{
				TypeBio1 previousValue = this._TypeBio1.Entity;
				if (((previousValue != value) 
							|| (this._TypeBio1.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeBio1.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeBio1.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeBio1");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeCardBcd", Storage="_TypeCardBcd", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeCardBcd TypeCardBcd
		{
			get
			{
				return this._TypeCardBcd.Entity;
			}
			set
			{
				TypeCardBcd previousValue = this._TypeCardBcd.Entity;
				if (((previousValue != value) 
							|| (this._TypeCardBcd.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeCardBcd.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeCardBcd.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeCardBcd");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeCardBin", Storage="_TypeCardBin", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeCardBin TypeCardBin
		{
			get
			{
				return this._TypeCardBin.Entity;
			}
			set
			{
				TypeCardBin previousValue = this._TypeCardBin.Entity;
				if (((previousValue != value) 
							|| (this._TypeCardBin.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeCardBin.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeCardBin.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeCardBin");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeCardFull", Storage="_TypeCardFull", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeCardFull TypeCardFull
		{
			get
			{
				return this._TypeCardFull.Entity;
			}
			set
			{
				TypeCardFull previousValue = this._TypeCardFull.Entity;
				if (((previousValue != value) 
							|| (this._TypeCardFull.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeCardFull.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeCardFull.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeCardFull");
				}
			}
		}
		
		/// <summary>
		/// For TypeCardID, as for every one-to-one link here, SendPropertyChanging fires once per
		/// effective assignment, before either the old or the new child is touched.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeCardID", Storage="_TypeCardID", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeCardID TypeCardID
		{
			get
			{
				return this._TypeCardID.Entity;
			}
			set
			{
				TypeCardID previousValue = this._TypeCardID.Entity;
				if (((previousValue != value) 
							|| (this._TypeCardID.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeCardID.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeCardID.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeCardID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeCO", Storage="_TypeCO", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeCO TypeCO
		{
			get
			{
				return this._TypeCO.Entity;
			}
			set
			{
				TypeCO previousValue = this._TypeCO.Entity;
				if (((previousValue != value) 
							|| (this._TypeCO.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeCO.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeCO.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeCO");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeCosDoor", Storage="_TypeCosDoor", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeCosDoor TypeCosDoor
		{
			get
			{
				return this._TypeCosDoor.Entity;
			}
			set
			{
				TypeCosDoor previousValue = this._TypeCosDoor.Entity;
				if (((previousValue != value) 
							|| (this._TypeCosDoor.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeCosDoor.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeCosDoor.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeCosDoor");
				}
			}
		}
		
		/// <summary>
		/// Assigning the same TypeDefault instance again is skipped once the reference has been
		/// loaded or assigned, so no events repeat.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeDefault", Storage="_TypeDefault", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeDefault TypeDefault
		{
			get
			{
				return this._TypeDefault.Entity;
			}
			set
			{
				TypeDefault previousValue = this._TypeDefault.Entity;
				if (((previousValue != value) 
							|| (this._TypeDefault.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeDefault.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeDefault.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeDefault");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeMPG", Storage="_TypeMPG", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeMPG TypeMPG
		{
			get
			{
				return this._TypeMPG.Entity;
			}
			set
			{
				TypeMPG previousValue = this._TypeMPG.Entity;
				if (((previousValue != value) 
							|| (this._TypeMPG.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeMPG.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeMPG.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeMPG");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeProcedure", Storage="_TypeProcedure", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeProcedure TypeProcedure
		{
			get
			{
				return this._TypeProcedure.Entity;
			}
			set
			{
				TypeProcedure previousValue = this._TypeProcedure.Entity;
				if (((previousValue != value) 
							|| (this._TypeProcedure.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeProcedure.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeProcedure.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeProcedure");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeREX", Storage="_TypeREX", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeREX TypeREX
		{
			get
			{
				return this._TypeREX.Entity;
			}
			set
			{
				TypeREX previousValue = this._TypeREX.Entity;
				if (((previousValue != value) 
							|| (this._TypeREX.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeREX.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeREX.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeREX");
				}
			}
		}
		
		/// <summary>
		/// TypeSioComm uses the same unique, non-foreign-key association on Transaction_ID as the
		/// other one-to-one links.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeSioComm", Storage="_TypeSioComm", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeSioComm TypeSioComm
		{
			get
			{
				return this._TypeSioComm.Entity;
			}
			set
			{
				TypeSioComm previousValue = this._TypeSioComm.Entity;
				if (((previousValue != value) 
							|| (this._TypeSioComm.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeSioComm.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeSioComm.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeSioComm");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeSioDiag", Storage="_TypeSioDiag", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeSioDiag TypeSioDiag
		{
			get
			{
				return this._TypeSioDiag.Entity;
			}
			set
			{
				TypeSioDiag previousValue = this._TypeSioDiag.Entity;
				if (((previousValue != value) 
							|| (this._TypeSioDiag.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeSioDiag.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeSioDiag.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeSioDiag");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeSy", Storage="_TypeSy", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeSy TypeSy
		{
			get
			{
				return this._TypeSy.Entity;
			}
			set
			{
				TypeSy previousValue = this._TypeSy.Entity;
				if (((previousValue != value) 
							|| (this._TypeSy.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeSy.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeSy.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeSy");
				}
			}
		}
		
		/// <summary>
		/// TypeSysComm is tracked separately from TypeSioComm. Each has its own EntityRef and its
		/// own notifications.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeSysComm", Storage="_TypeSysComm", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeSysComm TypeSysComm
		{
			get
			{
				return this._TypeSysComm.Entity;
			}
			set
			{
				TypeSysComm previousValue = this._TypeSysComm.Entity;
				if (((previousValue != value) 
							|| (this._TypeSysComm.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeSysComm.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeSysComm.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeSysComm");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeUseLimit", Storage="_TypeUseLimit", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeUseLimit TypeUseLimit
		{
			get
			{
				return this._TypeUseLimit.Entity;
			}
			set
			{
				TypeUseLimit previousValue = this._TypeUseLimit.Entity;
				if (((previousValue != value) 
							|| (this._TypeUseLimit.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeUseLimit.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeUseLimit.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeUseLimit");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeUserCmnd", Storage="_TypeUserCmnd", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeUserCmnd TypeUserCmnd
		{
			get
			{
				return this._TypeUserCmnd.Entity;
			}
			set
			{
				TypeUserCmnd previousValue = this._TypeUserCmnd.Entity;
				if (((previousValue != value) 
							|| (this._TypeUserCmnd.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeUserCmnd.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeUserCmnd.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeUserCmnd");
				}
			}
		}
		
		/// <summary>
		/// TypeUserCmndX is the last of the 23 one-to-one links; it keeps both ends in step in the
		/// same way.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeUserCmndX", Storage="_TypeUserCmndX", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsUnique=true, IsForeignKey=false)]
		public TypeUserCmndX TypeUserCmndX
		{
			get
			{
				return this._TypeUserCmndX.Entity;
			}
			set
			{
				TypeUserCmndX previousValue = this._TypeUserCmndX.Entity;
				if (((previousValue != value) 
							|| (this._TypeUserCmndX.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						this._TypeUserCmndX.Entity = null;
						previousValue.TransactionHeader = null;
					}
					this._TypeUserCmndX.Entity = value;
					if ((value != null))
					{
						value.TransactionHeader = this;
					}
					this.SendPropertyChanged("TypeUserCmndX");
				}
			}
		}
		
		/// <summary>
		/// There is no IsUnique on this association, so it is one-to-many: TypeEngage entities hold
		/// this header's Transaction_ID as their key.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeEngage", Storage="_TypeEngages", ThisKey="Transaction_ID", OtherKey="Transaction_ID")]
		public EntitySet<TypeEngage> TypeEngages
		{
			get
			{
				return this._TypeEngages;
			}
			set
			{
				// Assign copies the given entities into the existing set rather than replacing the
				// field. The attach and detach callbacks wired in the constructor therefore keep
				// running for each entity that is added or removed.
				this._TypeEngages.Assign(value);
			}
		}
		
		/// <summary>
		/// With no subscribers, SendPropertyChanging and SendPropertyChanged raise nothing.
		/// </summary>
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// It always passes the shared empty-name args, so listeners learn that something on this
		/// object is about to change but not which property. Because the method is virtual, a
		/// subclass can override it.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		/// <summary>
		/// A new PropertyChangedEventArgs is built for each call and carries the exact property
		/// name that the setter passed.
		/// </summary>
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}

		
        #region "TransactionHeader_TypeEngage"
		
		/// <summary>
		/// Runs when a TypeEngage joins TypeEngages. PropertyChanging is raised first so the
		/// tracker can note this header before the child is re-pointed at it.
		/// </summary>
		private void attach_TypeEngages(TypeEngage entity)
		{
			this.SendPropertyChanging();
			entity.TransactionHeader = this;
		}
		
		/// <summary>
		/// Runs when a TypeEngage leaves the set. The child's TransactionHeader is set to null, so
		/// it no longer refers to any header.
		/// </summary>
		private void detach_TypeEngages(TypeEngage entity)
		{
			this.SendPropertyChanging();
			entity.TransactionHeader = null;
		}
        #endregion

        #region Static Member

        /// <summary>
        /// Returns the date of the earliest transaction record
        /// </summary>
        public static DateTime FirstRecordDate
        {
            // Each read opens and disposes its own PremisysDataContext and sends two queries, one
            // for Any and one for the minimum. Reading it repeatedly costs two round trips every
            // time.
            get
            {
                // The local clock supplies the result when the table is empty: the StartOfDay of
                // the current date and time.
                DateTime dt = DateTime.Now.StartOfDay();

                using (var dc = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
                {
                    // CommandTimeout is in seconds, so 10 * 60 gives 600 seconds, or ten minutes,
                    // for each query on this context.
                    dc.CommandTimeout = 10 * 60;

                    // Min over a non-nullable DateTime throws when there are no rows, so the Any
                    // check stops Min from running on an empty table.
                    if (dc.TransactionHeaders.Any())
                    {
                        // Only the minimum is computed on the server; StartOfDay is applied to the
                        // returned value in memory afterwards.
                        dt = dc.TransactionHeaders.Select(th => th.Record_Time).Min().StartOfDay();
                    }
                }

                return dt;
            }
        }

        /// <summary>
        /// Returns the date of the latest transaction record
        /// </summary>
        public static DateTime LastRecordDate
        {
            get
            {
                // The result for an empty table is the EndOfDay of the current local date and
                // time.
                DateTime dt = DateTime.Now.EndOfDay();

                using (var dc = new PremisysDataContext (global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
                {
                    dc.CommandTimeout = 10 * 60;

                    // As in FirstRecordDate, Any guards Max, which would throw on an empty table.
                    if (dc.TransactionHeaders.Any())
                    {
                        // Max is computed on the server, and EndOfDay is then applied to the
                        // single returned DateTime.
                        dt = dc.TransactionHeaders.Select(th => th.Record_Time).Max().EndOfDay();
                    }
                }

                return dt;
            }
        }

        /// <summary>
        /// Returns the count of available transaction records
        /// </summary>
        public static int Count()
        {
            int recordCount = 0;

            using (var dc = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                // This becomes one SQL COUNT over the whole table with no filter. The command
                // timeout is not raised here, so the context's default applies.
                recordCount = dc.TransactionHeaders.Count();
            }

            return recordCount;
        }

        /// <summary>
        /// Returns the count of available transaction records using the Windows Authentication connection
        /// </summary>
        public static int CountUsingWindowsAuthenticationConnection()
        {
            int recordCount = 0;

            // Same as Count(), but built on the fixed integrated-security string rather than on
            // the configured SystemDBConnStr.
            using (var dc = new PremisysDataContext(WindowsAuthenticationConnectionString))
            {
                recordCount = dc.TransactionHeaders.Count();
            }

            return recordCount;
        }

        /// <summary>
        /// Returns the count of available records that are earlier than the provided date
        /// </summary>
        /// <param name="beforeDate"></param>
        public static int Count(DateTime beforeDate)
        {
            int recordCount = 0;

            using (var dc = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                // The test is strict: a row whose Record_Time equals beforeDate.StartOfDay() is
                // not counted, and only strictly earlier rows are.
                recordCount = dc.TransactionHeaders.Count(th => th.Record_Time < beforeDate.StartOfDay());
            }

            return recordCount;
        }

        /// <summary>
        /// Returns the count of available records that occur between the provided dates
        /// </summary>
        /// <param name="startDate"></param>
        /// <param name="endDate"></param>
        public static int Count(DateTime startDate, DateTime endDate)
        {
            int recordCount = 0;

            using (var dc = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                // Both ends are inclusive, so rows exactly at startDate.StartOfDay() or exactly at
                // endDate.EndOfDay() are counted. If endDate.EndOfDay() is earlier than
                // startDate.StartOfDay(), no row can pass both tests and the count is 0.
                recordCount = dc.TransactionHeaders.Count(th => th.Record_Time >= startDate.StartOfDay() && th.Record_Time <= endDate.EndOfDay());
            }

            return recordCount;
        }

        /// <summary>
        /// Purges all transaction records from the system
        /// </summary>
        public static int Purge()
        {
            // The count is taken first, on a separate context, and it is what the method returns.
            // The DELETE's own affected-row count is not used.
            int result = TransactionHeader.Count();

            // Delete the all transaction records
            using (var dc = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                // Any exception from the DELETE leaves through the catch, so the caller sees the
                // failure instead of a count.
                try
                {
                    // Increase the query execution timeout
                    dc.CommandTimeout = 10 * 60;

                    // A raw DELETE goes around the DataContext's change tracking. Entities already
                    // loaded in other contexts are not told that their rows are gone.
                    dc.ExecuteCommand(@"DELETE FROM TransactionHeader");
                }
                catch
                {
                    result = 0;
                    throw;
                }
            }

            return result;
        }

        /// <summary>
        /// Purges all transaction records from the system using the the Windows Authentication connection
        /// </summary>
        public static int PurgeAllTransactionsUsingWindowsAuthenticationConnection()
        {
            using (var dc = new PremisysDataContext(WindowsAuthenticationConnectionString))
            {
                // Unlike Purge(), this returns the rows-affected figure from ExecuteCommand for
                // the DELETE itself, and it leaves the command timeout at the context's default.
                return dc.ExecuteCommand(@"DELETE FROM TransactionHeader");
            }
        }

        /// <summary>
        /// Purges all transaction records from the system that are earlier than the provided date
        /// </summary>
        /// <param name="beforeDate"></param>
        public static int Purge(DateTime beforeDate)
        {
            // The returned figure comes from Count(beforeDate), computed before the delete and
            // apart from it.
            int result = TransactionHeader.Count(beforeDate);

            // Delete the transaction records earlier than the provided date
            using (var dc = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                try
                {
                    // Increase the query execution timeout
                    dc.CommandTimeout = 10 * 60;

                    // ExecuteCommand turns {0} into a SQL parameter that holds beforeDate.Date, so
                    // the date is never formatted into the SQL text. Date drops the time of day:
                    // for beforeDate at 15:30, rows stamped before midnight at the start of that
                    // day are deleted and that day's rows stay.
                    dc.ExecuteCommand("DELETE FROM TransactionHeader WHERE Record_Time < {0}",
                        beforeDate.Date);
                }
                catch
                {
                    result = 0;
                    throw;
                }
            }

            return result;
        }

        /// <summary>
        /// Purges all transaction records from the system that occur between the provided dates
        /// </summary>
        /// <param name="firstDate"></param>
        /// <param name="lastDate"></param>
        public static int Purge(DateTime firstDate, DateTime lastDate)
        {
            // Count(firstDate, lastDate) runs first on its own context. If the DELETE then fails,
            // the exception escapes and this figure is never returned.
            int result = TransactionHeader.Count(firstDate, lastDate);

            // Delete the transaction records between the provided dates
            using (var dc = new PremisysDataContext(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                try
                {
                    // Increase the query execution timeout
                    dc.CommandTimeout = 10 * 60;

                    // BETWEEN includes both bounds. The lower bound is midnight at the start of
                    // firstDate's day and the upper bound is the end of lastDate's day, matching
                    // the window used by Count.
                    dc.ExecuteCommand("DELETE FROM TransactionHeader WHERE Record_Time"
                        + " BETWEEN {0}"
                        + " AND {1}",
                        firstDate.Date, lastDate.EndOfDay()
                        );
                }
                catch
                {
                    // Because throw has no operand, the original exception is rethrown with its
                    // stack trace intact.
                    result = 0;
                    throw;
                }
            }

            return result;
        }

        /// <summary>
        /// Archive all transaction records to xml file.
        /// </summary>
        /// <param name="fileName"></param>
        public static void Archive(string fileName)
        {
            // The bounds come from FirstRecordDate and LastRecordDate, each with its own context,
            // so an empty table gives a window around today. Three connections open one after
            // another: two for the bounds and one inside the private overload, which applies
            // StartOfDay and EndOfDay once more.
            Archive(fileName, TransactionHeader.FirstRecordDate.StartOfDay(), TransactionHeader.LastRecordDate.EndOfDay());
        }

        /// <summary>
        /// Archive all transaction records using the the Windows Authentication connection to xml file
        /// </summary>
        /// <param name="fileName"></param>
        public static void ArchiveUsingWindowsAuthenticationConnection(string fileName)
        {
            // The bounds are computed as in FirstRecordDate and LastRecordDate, but over the
            // integrated-security string and without raising the command timeout. The 600-second
            // limit therefore applies only to the stored procedure below.
            DateTime firstRecordDate = DateTime.Now.StartOfDay();
            using (var dc = new PremisysDataContext(WindowsAuthenticationConnectionString))
            {
                if (dc.TransactionHeaders.Any())
                {
                    firstRecordDate = dc.TransactionHeaders.Select(th => th.Record_Time).Min().StartOfDay();
                }
            }

            DateTime lastRecordDate = DateTime.Now.EndOfDay();
            // A second, separate context is opened for the upper bound, so the two bounds come
            // from two independent queries.
            using (var dc = new PremisysDataContext(WindowsAuthenticationConnectionString))
            {
                if (dc.TransactionHeaders.Any())
                {
                    lastRecordDate = dc.TransactionHeaders.Select(th => th.Record_Time).Max().EndOfDay();
                }
            }

            // A plain SqlConnection is used here because the procedure's output is read through a
            // SqlDataAdapter into a DataSet, not through the entity mapping.
            using (var conn = new SqlConnection(WindowsAuthenticationConnectionString))
            {
                // The connection is open before Fill, so Fill leaves it open and the using block
                // closes it. Given a closed connection, the adapter would open and close it
                // itself.
                conn.Open();

                // The DataSet name becomes the root element of the written XML.
                using (var ds = new DataSet("ArchiveTransactions"))
                {
                    // ID_TransMaintRead is called as a stored procedure with the two bounds. Fill
                    // adds one table per result set it returns, named Table, Table1 and so on.
                    using (var cmd = new SqlCommand("ID_TransMaintRead", conn))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        // SqlCommand.CommandTimeout is also in seconds, so this gives 600.
                        cmd.CommandTimeout = 10 * 60;
                        // AddWithValue infers the parameter type from the .NET value, and a
                        // DateTime maps to SqlDbType.DateTime.
                        cmd.Parameters.AddWithValue("@StartDate", firstRecordDate.StartOfDay());
                        cmd.Parameters.AddWithValue("@EndDate", lastRecordDate.EndOfDay());

                        using (var myDA = new SqlDataAdapter(cmd))
                        {
                            // Fill loads every returned row into memory before anything is
                            // written, so memory use grows with the size of the window.
                            myDA.Fill(ds);
                        }
                    }

                    // Write the DataSet to disk as XML with schema
                    ds.WriteXml(fileName, XmlWriteMode.WriteSchema);
                }
            }
        }

        /// <summary>
        /// Archive all transaction records that occur between the provided dates to xml file.
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="firstDate"></param>
        /// <param name="lastDate"></param>
        private static void Archive(string fileName, DateTime firstDate, DateTime lastDate)
        {
            // Opens a connection from the configured SystemDBConnStr. The rest of the body matches
            // the integrated-security variant step for step.
            using (var conn = new SqlConnection(global::TelmeVan.AppContext.One.Settings.SystemDBConnStr))
            {
                conn.Open();

                // WriteXml with WriteSchema writes an inline XSD ahead of the data, so ReadXml can
                // later load the file back with its column types.
                using (var ds = new DataSet("ArchiveTransactions"))
                {
                    using (var cmd = new SqlCommand("ID_TransMaintRead", conn))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.CommandTimeout = 10 * 60;
                        // StartOfDay and EndOfDay are applied here again, so a caller can pass any
                        // time within the first and last days.
                        cmd.Parameters.AddWithValue("@StartDate", firstDate.StartOfDay());
                        cmd.Parameters.AddWithValue("@EndDate", lastDate.EndOfDay());

                        using (var myDA = new SqlDataAdapter(cmd))
                        {
                            // Each result set of the procedure becomes one table in ds, and all of
                            // them are written to the same file.
                            myDA.Fill(ds);
                        }
                    }

                    // Write the DataSet to disk as XML with schema
                    ds.WriteXml(fileName, XmlWriteMode.WriteSchema);
                }
            }
        }

		#endregion
	}
}
#pragma warning restore 1591

/*
 * Maps four SQL Server tables to LINQ to SQL entity classes: blocked credentials, credential
 * commands, NDE audit messages and resident door groups. Each class keeps its columns in private
 * fields. The property setters raise PropertyChanging and then PropertyChanged, but only when the
 * new value differs, so a DataContext can see edits and save them. Identity columns are filled in
 * by the database and read back into the entity after insert. CredentialCommand is the only class
 * with an association: it links to Card through the composite key (CredentialNumber,
 * CardHolder_ID), which the Card setter keeps in step and which is locked once a Card is loaded or
 * assigned.
 */
namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Collections.Generic;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	/// <summary>
	/// One row of dbo.BlockedCredentials, keyed by a database-generated identity, with no
	/// associations to other entities.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.BlockedCredentials")]
	public class BlockedCredential : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		/// <summary>
		/// Shared by every instance and every property, so each PropertyChanging event carries an
		/// empty name. Listeners learn only that this entity is about to change, not which member.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _BlockedCredentialsId;
		
		private long _CredentialAssignment;
		
		private System.Nullable<int> _AssignmentSiteCode;
		
		private System.Nullable<short> _AssignmentFormat;
		
		private short _AssignmentId;
		
		private int _UserId;
    
		public BlockedCredential()
		{
		}
		
		/// <summary>
		/// The value is produced by the database IDENTITY column and copied back after insert
		/// (AutoSync.OnInsert), so a value set before insert is not what gets stored.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BlockedCredentialsId", AutoSync=AutoSync.OnInsert, DbType="BigInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public long BlockedCredentialsId
		{
			get
			{
				return this._BlockedCredentialsId;
			}
			set
			{
				// Assigning the value already held raises no events, so a DataContext does not
				// record a modification.
				if ((this._BlockedCredentialsId != value))
				{
					this.SendPropertyChanging();
					this._BlockedCredentialsId = value;
					this.SendPropertyChanged("BlockedCredentialsId");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CredentialAssignment", DbType="BigInt NOT NULL")]
		public long CredentialAssignment
		{
			get
			{
				return this._CredentialAssignment;
			}
			set
			{
				if ((this._CredentialAssignment != value))
				{
					this.SendPropertyChanging();
					this._CredentialAssignment = value;
					this.SendPropertyChanged("CredentialAssignment");
				}
			}
		}
		
		/// <summary>
		/// The comparison is lifted over Nullable&lt;int&gt;: null to null counts as unchanged,
		/// while null to 0 counts as a change and notifies.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AssignmentSiteCode", DbType="Int")]
		public System.Nullable<int> AssignmentSiteCode
		{
			get
			{
				return this._AssignmentSiteCode;
			}
			set
			{
				if ((this._AssignmentSiteCode != value))
				{
					this.SendPropertyChanging();
					this._AssignmentSiteCode = value;
					this.SendPropertyChanged("AssignmentSiteCode");
				}
			}
		}
		
		/// <summary>The ENGAGE issue code of the credential; null when it has none.</summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(DbType="Int")]
		public System.Nullable<int> AssignmentIssueCode { get; set; }
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AssignmentFormat", DbType="SmallInt")]
		public System.Nullable<short> AssignmentFormat
		{
			get
			{
				return this._AssignmentFormat;
			}
			set
			{
				if ((this._AssignmentFormat != value))
				{
					this.SendPropertyChanging();
					this._AssignmentFormat = value;
					this.SendPropertyChanged("AssignmentFormat");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AssignmentId", DbType="SmallInt NOT NULL")]
		public short AssignmentId
		{
			get
			{
				return this._AssignmentId;
			}
			set
			{
				if ((this._AssignmentId != value))
				{
					this.SendPropertyChanging();
					this._AssignmentId = value;
					this.SendPropertyChanged("AssignmentId");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserId")]
		public int UserId
		{
			get
			{
				return this._UserId;
			}
			set
			{
				if ((this._UserId != value))
				{
					this.SendPropertyChanging();
					this._UserId = value;
					this.SendPropertyChanged("UserId");
				}
			}
		}
		
		/// <summary>
		/// Part of INotifyPropertyChanging and INotifyPropertyChanged. A DataContext subscribes to
		/// these to track changes on the entities it has attached.
		/// </summary>
		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// Must run before a field is overwritten, so listeners can capture the old state. The
		/// AssignmentIssueCode auto-property never calls this or SendPropertyChanged, so edits to
		/// it raise no events.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		/// <summary>
		/// Sends the property's name after the field holds its new value, allocating fresh event
		/// args on each call.
		/// </summary>
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
	
	/// <summary>
	/// One row of dbo.CredentialCommands. Besides its own columns it references a Card through two
	/// foreign-key columns.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.CredentialCommands")]
	public class CredentialCommand : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _CommandId;
		
		private long _CredentialNumber;
		
		private short _AssignmentType;
		
		private short _AssignmentId;
		
		private short _Command;
		
		private long _CredentialAssignment;
		
		private System.Nullable<int> _AssignmentSiteCode;
		
		private System.Nullable<short> _AssignmentFormat;
		
		private long _CardHolder_ID;
		
		/// <summary>
		/// Holds the associated Card, or nothing. Its HasLoadedOrAssignedValue flag decides whether
		/// the foreign-key setters may still change the key columns.
		/// </summary>
		private EntityRef<Card> _Card;
    
		public CredentialCommand()
		{
			// Starts with an empty reference that is neither loaded nor assigned, so
			// CredentialNumber and CardHolder_ID can be set freely until a Card is attached.
			this._Card = default(EntityRef<Card>);
		}
		
		/// <summary>
		/// Identity key generated by the database and read back after insert.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CommandId", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int CommandId
		{
			get
			{
				return this._CommandId;
			}
			set
			{
				if ((this._CommandId != value))
				{
					this.SendPropertyChanging();
					this._CommandId = value;
					this.SendPropertyChanged("CommandId");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CredentialNumber", DbType="BigInt NOT NULL")]
		public long CredentialNumber
		{
			get
			{
				return this._CredentialNumber;
			}
			set
			{
				if ((this._CredentialNumber != value))
				{
					// Once a Card has been loaded or assigned, the key columns must follow that
					// Card. Changing this value directly throws, so change the key by assigning a
					// different Card instead.
					if (this._Card.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.SendPropertyChanging();
					this._CredentialNumber = value;
					this.SendPropertyChanged("CredentialNumber");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AssignmentType", DbType="SmallInt NOT NULL")]
		public short AssignmentType
		{
			get
			{
				return this._AssignmentType;
			}
			set
			{
				if ((this._AssignmentType != value))
				{
					this.SendPropertyChanging();
					this._AssignmentType = value;
					this.SendPropertyChanged("AssignmentType");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AssignmentId", DbType="SmallInt NOT NULL")]
		public short AssignmentId
		{
			get
			{
				return this._AssignmentId;
			}
			set
			{
				if ((this._AssignmentId != value))
				{
					this.SendPropertyChanging();
					this._AssignmentId = value;
					this.SendPropertyChanged("AssignmentId");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Command", DbType="SmallInt NOT NULL")]
		public short Command
		{
			get
			{
				return this._Command;
			}
			set
			{
				if ((this._Command != value))
				{
					this.SendPropertyChanging();
					this._Command = value;
					this.SendPropertyChanged("Command");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CredentialAssignment", DbType="BigInt NOT NULL")]
		public long CredentialAssignment
		{
			get
			{
				return this._CredentialAssignment;
			}
			set
			{
				if ((this._CredentialAssignment != value))
				{
					this.SendPropertyChanging();
					this._CredentialAssignment = value;
					this.SendPropertyChanged("CredentialAssignment");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AssignmentSiteCode", DbType="Int")]
		public System.Nullable<int> AssignmentSiteCode
		{
			get
			{
				return this._AssignmentSiteCode;
			}
			set
			{
				if ((this._AssignmentSiteCode != value))
				{
					this.SendPropertyChanging();
					this._AssignmentSiteCode = value;
					this.SendPropertyChanged("AssignmentSiteCode");
				}
			}
		}
		
		/// <summary>The ENGAGE issue code of the credential; null when it has none.</summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(DbType="Int")]
		public System.Nullable<int> AssignmentIssueCode { get; set; }
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AssignmentFormat", DbType="SmallInt")]
		public System.Nullable<short> AssignmentFormat
		{
			get
			{
				return this._AssignmentFormat;
			}
			set
			{
				if ((this._AssignmentFormat != value))
				{
					this.SendPropertyChanging();
					this._AssignmentFormat = value;
					this.SendPropertyChanged("AssignmentFormat");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_ID", DbType="BigInt NOT NULL")]
		public long CardHolder_ID
		{
			get
			{
				return this._CardHolder_ID;
			}
			set
			{
				if ((this._CardHolder_ID != value))
				{
					// Same guard as for CredentialNumber: CardHolder_ID is the second half of the
					// composite foreign key to Card.
					if (this._Card.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.SendPropertyChanging();
					this._CardHolder_ID = value;
					this.SendPropertyChanged("CardHolder_ID");
				}
			}
		}
		
		/// <summary>
		/// Joins (CredentialNumber, CardHolder_ID) to Card's (Card_Number, CardHolder_ID). With
		/// DeleteOnNull, setting Card to null marks this command for deletion on submit, and the
		/// database cascades deletes from Card.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="Card_CredentialCommand", Storage="_Card", ThisKey="CredentialNumber,CardHolder_ID", OtherKey="Card_Number,CardHolder_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public Card Card
		{
			get
			{
				return this._Card.Entity;
			}
			set
			{
				// Keeps both sides of the relation and the key fields consistent: it detaches from
				// the old Card's CredentialCommands, attaches to the new one, then copies or
				// clears the keys.
				Card previousValue = this._Card.Entity;
				// The second test lets a first assignment run even when the value equals the
				// current empty Entity, such as null. That marks the reference as assigned and
				// zeroes the keys.
				if (((previousValue != value) 
							|| (this._Card.HasLoadedOrAssignedValue == false)))
				{
					this.SendPropertyChanging();
					if ((previousValue != null))
					{
						// Entity is cleared before removing from the old collection. If the
						// removal assigns Card back to null, the setter then finds no change on an
						// already-assigned reference and returns without recursing.
						this._Card.Entity = null;
						previousValue.CredentialCommands.Remove(this);
					}
					this._Card.Entity = value;
					if ((value != null))
					{
						value.CredentialCommands.Add(this);
						// Writes the backing fields directly, because the public setters would
						// throw now that the reference is assigned. For example, a Card with
						// Card_Number 5 and CardHolder_ID 7 leaves this command with
						// CredentialNumber 5 and CardHolder_ID 7.
						this._CredentialNumber = value.Card_Number;
						this._CardHolder_ID = value.CardHolder_ID;
					}
					else
					{
						// With no Card, both key fields drop to 0 rather than keeping the old
						// Card's numbers.
						this._CredentialNumber = default(long);
						this._CardHolder_ID = default(long);
					}
					this.SendPropertyChanged("Card");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// Raised before the field changes, with the shared unnamed args, as in the other entity
		/// classes.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
	
	/// <summary>
	/// One row of dbo.NdeAuditMessages: a received message with a read flag, an event code, a lock
	/// serial number and a numeric time, keyed by an identity.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.NdeAuditMessages")]
	public class NdeAuditMessage : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _MessageId;
		
		private System.DateTime _ReceiveTime;
		
		private bool _ReadFlag;
		
		private string _Event;
		
		private string _LockSerialNumber;
		
		private long _Time;
		public NdeAuditMessage()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MessageId", AutoSync=AutoSync.OnInsert, DbType="BigInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public long MessageId
		{
			get
			{
				return this._MessageId;
			}
			set
			{
				if ((this._MessageId != value))
				{
					this.SendPropertyChanging();
					this._MessageId = value;
					this.SendPropertyChanged("MessageId");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ReceiveTime", DbType="DateTime NOT NULL")]
		public System.DateTime ReceiveTime
		{
			get
			{
				return this._ReceiveTime;
			}
			set
			{
				// DateTime inequality compares ticks only, so two values that differ only in Kind
				// count as equal and raise no events.
				if ((this._ReceiveTime != value))
				{
					this.SendPropertyChanging();
					this._ReceiveTime = value;
					this.SendPropertyChanged("ReceiveTime");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ReadFlag", DbType="Bit NOT NULL")]
		public bool ReadFlag
		{
			get
			{
				return this._ReadFlag;
			}
			set
			{
				if ((this._ReadFlag != value))
				{
					this.SendPropertyChanging();
					this._ReadFlag = value;
					this.SendPropertyChanged("ReadFlag");
				}
			}
		}
		
		/// <summary>
		/// Limited to 10 characters in the column and required (CanBeNull=false). C# string !=
		/// compares contents, so assigning an equal string raises no events.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Event", DbType="NVarChar(10) NOT NULL", CanBeNull=false)]
		public string Event
		{
			get
			{
				return this._Event;
			}
			set
			{
				if ((this._Event != value))
				{
					this.SendPropertyChanging();
					this._Event = value;
					this.SendPropertyChanged("Event");
				}
			}
		}
		
		/// <summary>
		/// Required column of up to 34 characters. A longer value is not checked here and only
		/// meets the limit when the database is written.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LockSerialNumber", DbType="NVarChar(34) NOT NULL", CanBeNull=false)]
		public string LockSerialNumber
		{
			get
			{
				return this._LockSerialNumber;
			}
			set
			{
				if ((this._LockSerialNumber != value))
				{
					this.SendPropertyChanging();
					this._LockSerialNumber = value;
					this.SendPropertyChanged("LockSerialNumber");
				}
			}
		}
		
		/// <summary>
		/// Stored as a bigint separate from ReceiveTime. Nothing here converts between the two.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Time", DbType="BigInt NOT NULL")]
		public long Time
		{
			get
			{
				return this._Time;
			}
			set
			{
				if ((this._Time != value))
				{
					this.SendPropertyChanging();
					this._Time = value;
					this.SendPropertyChanged("Time");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;
		
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
	
	/// <summary>
	/// One row of dbo.ResidentDoorGroups, with a manually set primary key plus a database-generated
	/// identity column that is not the key.
	/// </summary>
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ResidentDoorGroups")]
	public class ResidentDoorGroup : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _ResidentScheduleId;
		
		private short _ResidentDoorGroupId;
		
		private short _ResidentDoorGroupNoTourId;
		public ResidentDoorGroup()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ResidentScheduleId", DbType="SmallInt NOT NULL")]
		public short ResidentScheduleId
		{
			get
			{
				return this._ResidentScheduleId;
			}
			set
			{
				if ((this._ResidentScheduleId != value))
				{
					this.SendPropertyChanging();
					this._ResidentScheduleId = value;
					this.SendPropertyChanged("ResidentScheduleId");
				}
			}
		}
		
		/// <summary>
		/// The primary key is not generated, so the caller must set a value that is unique in the
		/// table before insert.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ResidentDoorGroupId", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short ResidentDoorGroupId
		{
			get
			{
				return this._ResidentDoorGroupId;
			}
			set
			{
				if ((this._ResidentDoorGroupId != value))
				{
					this.SendPropertyChanging();
					this._ResidentDoorGroupId = value;
					this.SendPropertyChanged("ResidentDoorGroupId");
				}
			}
		}

		/// <summary>
		/// An identity that is not the key. AutoSync.Always refreshes it from the database after
		/// every insert and update, which overwrites any value set in code.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ResidentDoorGroupNoTourId", AutoSync=AutoSync.Always, DbType="SmallInt NOT NULL IDENTITY", IsDbGenerated=true)]
		public short ResidentDoorGroupNoTourId
		{
			get
			{
				return this._ResidentDoorGroupNoTourId;
			}
			set
			{
				if ((this._ResidentDoorGroupNoTourId != value))
				{
					this.SendPropertyChanging();
					this._ResidentDoorGroupNoTourId = value;
					this.SendPropertyChanged("ResidentDoorGroupNoTourId");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// Identical to the other entities' notification helpers; nothing is raised when no handler
		/// is attached.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}

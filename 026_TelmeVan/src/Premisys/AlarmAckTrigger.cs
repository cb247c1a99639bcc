/*
 * Maps one row of the dbo.AlarmAckTrigger table to an object through LINQ to SQL attributes. The
 * static Read method opens a PremisysDataContext, queries for the row whose key matches, and
 * returns the entity or null. Every mapped property setter raises PropertyChanging before storing
 * a new value and PropertyChanged after it, which lets a DataContext tracking the entity detect
 * edits. The NamespaceId and Id overrides expose a fixed value and the primary key, both as Int16,
 * to the AccessUIBase base class.
 */
using System;
using System.Data;
using System.Linq;
using System.Data.Linq.Mapping;
using System.Data.Linq;
using System.ComponentModel;
using System.Data.SqlClient;

namespace TelmeVan.Premisys
{
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.AlarmAckTrigger")]
    public class AlarmAckTrigger: AccessUIBase, System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	{
	    /// <summary>
	    /// Returned by NamespaceId for every instance, regardless of which row is loaded.
	    /// </summary>
	    private const Int16 _namespaceId = 94;

        public override Int16 NamespaceId
        {
            get { return _namespaceId; }
        }

        /// <summary>
        /// Narrows the int key to Int16, so keys above 32767 cannot be represented; in an unchecked
        /// context 40000 becomes -25536.
        /// </summary>
        public override Int16 Id
        {
            get { return (Int16)AlarmAckTrigger_ID; }
        }

     	private int _AlarmAckTrigger_ID;
		
		private System.Nullable<short> _SourceType_ID;
		
		private System.Nullable<short> _SourceItemDBID;
		
		private System.Nullable<short> _TransactionType_ID;
		
		private System.Nullable<short> _TransactionCode;
		
		private System.Nullable<int> _TimePeriod_ID;
		
		private System.Nullable<int> _PriorityLevel_ID;
		
		private System.Nullable<int> _AlarmAckInstruction_ID;
		
		private System.Guid _UserID;
		
		private string _SoundFile;
		
    /// <param name="alarmAckTriggerId"> Int16, Required, Primary Key
    /// </param>
    public static AlarmAckTrigger Read(Int16 alarmAckTriggerId)
    {
        AlarmAckTrigger myResult = null;
           
        // Each call builds and disposes its own context from the configured system connection
        // string, so the returned entity is not tracked by any live context.
        using (PremisysDataContext myDB = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
        {
            // FirstOrDefault yields null when no row has the key; the primary key guarantees at
            // most one match.
            myResult = (from t in myDB.AlarmAckTriggers          
                        where t.AlarmAckTrigger_ID == alarmAckTriggerId
                        select t).FirstOrDefault<AlarmAckTrigger>();
	    }
	        
        return myResult;    
    }	
		
	public AlarmAckTrigger()
	{
	}

    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckTrigger_ID", DbType="Int NOT NULL", IsPrimaryKey=true)]
	public int AlarmAckTrigger_ID
	{
		get
		{
			return this._AlarmAckTrigger_ID;
		}
		set
		{
			// Skips both events when the value is unchanged, so reassigning the same key neither
			// notifies listeners nor marks the entity as modified.
			if ((this._AlarmAckTrigger_ID != value))
			{
                // The changing notification must come before the assignment so that a tracker can
                // capture the old value first.
                this.SendPropertyChanging();
				this._AlarmAckTrigger_ID = value;
                this.SendPropertyChanged("AlarmAckTrigger_ID");
			}
		}
	}
	
	public event System.ComponentModel.PropertyChangingEventHandler PropertyChanging;
	
	public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceType_ID", DbType="SmallInt")]
	public System.Nullable<short> SourceType_ID
	{
		get
		{
			return this._SourceType_ID;
		}
		set
		{
			// Nullable comparison treats null and any value as different, but two nulls as equal;
			// null to 5 raises events, while null to null does not.
			if ((this._SourceType_ID != value))
			{
                this.SendPropertyChanging();
				this._SourceType_ID = value;
                this.SendPropertyChanged("SourceType_ID");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceItemDBID", DbType="SmallInt")]
	public System.Nullable<short> SourceItemDBID
	{
		get
		{
			return this._SourceItemDBID;
		}
		set
		{
			if ((this._SourceItemDBID != value))
			{
                this.SendPropertyChanging();
				this._SourceItemDBID = value;
                this.SendPropertyChanged("SourceItemDBID");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt")]
	public System.Nullable<short> TransactionType_ID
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
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionCode", DbType="SmallInt")]
	public System.Nullable<short> TransactionCode
	{
		get
		{
			return this._TransactionCode;
		}
		set
		{
			if ((this._TransactionCode != value))
			{
                this.SendPropertyChanging();
				this._TransactionCode = value;
                this.SendPropertyChanged("TransactionCode");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TimePeriod_ID", DbType="Int")]
	public System.Nullable<int> TimePeriod_ID
	{
		get
		{
			return this._TimePeriod_ID;
		}
		set
		{
			if ((this._TimePeriod_ID != value))
			{
                this.SendPropertyChanging();
				this._TimePeriod_ID = value;
                this.SendPropertyChanged("TimePeriod_ID");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PriorityLevel_ID", DbType="Int")]
	public System.Nullable<int> PriorityLevel_ID
	{
		get
		{
			return this._PriorityLevel_ID;
		}
		set
		{
			if ((this._PriorityLevel_ID != value))
			{
                this.SendPropertyChanging();
				this._PriorityLevel_ID = value;
                this.SendPropertyChanged("PriorityLevel_ID");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AlarmAckInstruction_ID", DbType="Int")]
	public System.Nullable<int> AlarmAckInstruction_ID
	{
		get
		{
			return this._AlarmAckInstruction_ID;
		}
		set
		{
			if ((this._AlarmAckInstruction_ID != value))
			{
                this.SendPropertyChanging();
				this._AlarmAckInstruction_ID = value;
                this.SendPropertyChanged("AlarmAckInstruction_ID");
			}
		}
	}
	
	/// <summary>
	/// Stored as NOT NULL, so unlike the other identifiers this is a plain Guid and can never be
	/// null.
	/// </summary>
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserID", DbType="UniqueIdentifier NOT NULL")]
	public System.Guid UserID
	{
		get
		{
			return this._UserID;
		}
		set
		{
			if ((this._UserID != value))
			{
                this.SendPropertyChanging();
				this._UserID = value;
                this.SendPropertyChanged("UserID");
			}
		}
	}
	
	[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SoundFile", DbType="NVarChar(255)")]
	public string SoundFile
	{
		get
		{
			return this._SoundFile;
		}
		set
		{
			// String inequality compares text, so assigning an equal string held in a different
			// instance raises no events.
			if ((this._SoundFile != value))
			{
                this.SendPropertyChanging();
				this._SoundFile = value;
                this.SendPropertyChanged("SoundFile");
			}
		}
	}
	
    /// <summary>
    /// Passes one shared args object carrying an empty property name, so handlers learn that
    /// something is about to change but not which property.
    /// </summary>
    protected virtual void SendPropertyChanging()
    {
        if ((this.PropertyChanging != null))
        {
            this.PropertyChanging(this, emptyChangingEventArgs);
        }
    }
    
    /// <summary>
    /// Unlike the changing event, a new args object is created for each call, so the specific
    /// property name reaches handlers.
    /// </summary>
    protected virtual void SendPropertyChanged(String propertyName)
    {
        if ((this.PropertyChanged != null))
        {
            this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }
    }

    /// <summary>
    /// Created once and reused by every SendPropertyChanging call on every instance.
    /// </summary>
    private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
}

}

using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using DravoVia.ProWatch.PWDataModel.DataContracts;

namespace DravoVia.ProWatch.PWDataModel.StatusContracts
{
	/// <summary>
	/// Object used to hold general status information about the result of an operation.
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
	public class PwStatus
	{
	    #region Constants
        /// <summary>
        /// Public consts are compiled into calling assemblies. Changing these values needs those
        /// callers rebuilt.
        /// </summary>
        public const int NO_RECORDS_FOUND = -1;
        public const string NO_RECORDS_FOUND_TEXT = "No records found"; 
        #endregion

		#region Fields

		private pwTransStatus mTransStatus;
		private string mTransStatusText;
		/// <summary>
		/// Int16 caps TransNumber at 32767. The int counts in derived types, such as BadgeCount,
		/// can go higher.
		/// </summary>
		private Int16 mTransNumber;

		#endregion

		#region Constructors

		/// <summary>
		/// A status built this way reports Success, because the enum's 0 value is Success. It keeps
		/// that value until TransStatus is set.
		/// </summary>
		public PwStatus()
		{
		}

		/// <summary>
		/// The derived status types reach this constructor through their own constructors, as
		/// PwStatusAddBadge does.
		/// </summary>
		public PwStatus(pwTransStatus status, string statusText)
		{
			TransStatus = status;
			TransStatusText = statusText;
		}

		#endregion

		/// <summary>
		/// Status of an operation.
		/// </summary>
		[DataMember]
		public pwTransStatus TransStatus
		{
			// If a message lacks TransStatus, the field stays 0 and reads as Success, since
			// IsRequired is not set.
			get { return mTransStatus; }
			set { mTransStatus = value; }
		}

		/// <summary>
		/// Text status of an operation.
		/// </summary>
		[DataMember]
		public string TransStatusText
		{
			get { return mTransStatusText; }
			set { mTransStatusText = value; }
		}

		/// <summary>
		/// Number of items returned in select queries.
		/// </summary>
		[DataMember]
		public Int16 TransNumber
		{
			// No Order is set anywhere in this type, so the members go out as TransNumber,
			// TransStatus, TransStatusText. Derived-type members follow after them.
			get { return mTransNumber; }
			set { mTransNumber = value; }
		}

		#region Methods

		#endregion

		/// <summary>
		/// The result of an operation, either Success or failed.
		/// </summary>
		[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
		public enum pwTransStatus
		{
			/// <summary>
			/// EnumMember makes values travel by name, Success or Fail, not by number. Renaming a
			/// member breaks clients, while changing its number only affects code.
			/// </summary>
			[System.Runtime.Serialization.EnumMember]
			Success = 0,
			[System.Runtime.Serialization.EnumMember]
			Fail = 1
		}
	}

	/// <summary>
	/// Object used to hold the status of a card add operation.
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
	public class PwStatusCard : PwStatus
	{
		/// <summary>
		/// Id of the added card if successful.
		/// </summary>
		[DataMember]
		public String CardNo;

        /// <summary>
        /// Indicates if the card was added to the database.
        /// </summary>
        [DataMember]
        public bool CardAdded;

        /// <summary>
        /// Indicates if the card was updated in the database.
        /// </summary>
        [DataMember]
        public bool CardUpdated;

        /// <summary>
        /// Indicates if the card was downloaded to the panels.
        /// </summary>
        [DataMember]
        public bool CardDownloaded;

        #region Constructors

        #endregion

    }

	/// <summary>
	/// Object used to hold the status of a badge add operation.
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
	public class PwStatusAddBadge : PwStatus
	{
		/// <summary>
		/// Id of the added badge if the badge was successfully added.
		/// </summary>
		[DataMember]
		public String BadgeID;

		/// <summary>
		/// List of the auto increment values used in this badge ID.
		/// </summary>
		[DataMember]
		public List<PwStatusAutoInc> AutoIncValues;

		/// <summary>
		/// Status of idividual cards being added to the badge.
		/// </summary>
		[DataMember]
		public List<PwStatusCard> CardStatus;

        #region Constructors

        /// <summary>
        /// Lists such as AutoIncValues and CardStatus stay null until assigned. A null list is
        /// written as nil, not as empty.
        /// </summary>
        public PwStatusAddBadge()
        {
        }

        /// <summary>
        /// This passes status and text to the base, leaving BadgeID and both lists unset.
        /// </summary>
        public PwStatusAddBadge(pwTransStatus status, string statusText)
            : base(status, statusText)
        {
        }

        #endregion   
    }

	/// <summary>
	/// Object used to hold the auto increment value information.
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
	public class PwStatusAutoInc
	{
		/// <summary>
		/// Name of the badge template column that is using this auto increment value.
		/// </summary>
		[DataMember]
		public string ColumnName;

		/// <summary>
		/// Auto increment value used to generate a badge id.
		/// </summary>
		[DataMember]
		public int AutoIncValue;
	}

	/// <summary>
	/// Object used to hold the status of an operation to add a resource
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
	public class PwStatusAddResource : PwStatus
	{
		/// <summary>
		/// Id of the newly added resource.
		/// </summary>
		[DataMember]
		public String ResourceID;
	}

	/// <summary>
	/// Object used to hold the status of an operation to get an array of areas.
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
	public class PwStatusGetAreas : PwStatus
	{
		/// <summary>
		/// Array of resutl areas.
		/// </summary>
		[DataMember]
        public List<PwArea> Areas;
	}

	/// <summary>
	/// Object used to hold the status of an operation to get an array of badge assets.
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
	public class PwStatusGetBadgeAssets : PwStatus
	{
		/// <summary>
		/// Array of Badge Assets.
		/// </summary>
		[DataMember]
        public List<PwBadgeAsset> BadgeAssets;
	}

	/// <summary>
	/// Object used to hold the status of an operation to get an array of assets.
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
	public class PwStatusGetAssets : PwStatus
	{
		/// <summary>
		/// Array of resutl assets.
		/// </summary>
		[DataMember]
        public List<PwAsset> Assets;
	}

	/// <summary>
	/// Oprjcet used to hold the status of an operation to get an array of badges.
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
	public class PwStatusGetBadge : PwStatus
	{
		/// <summary>
		/// Array of badges.
		/// </summary>
		[DataMember]
        public List<PwBadge> BadgeResults;

		/// <summary>
		/// Total count of badges.  It should be the sum of all the page counts
		/// that this operation ruturns.
		/// </summary>
		[DataMember]
		public int BadgeCount;
	}

	/// <summary>
	/// Object used to hold the status of an operation to get an array of areas.
	/// </summary>
	[DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/StatusContracts")]
	public class PwStatusGetAreaOcc : PwStatus
	{
		/// <summary>
		/// Array of result occupants.
		/// </summary>
		[DataMember]
        public List<PwAreaOccupant> Occupants;

		/// <summary>
		/// Total count of occupants.  It should be the sum of all the page counts
		/// that this operation ruturns.
		/// </summary>
		[DataMember]
		public int OccupancyCount;
	}
}

#pragma warning disable 1591

namespace TelmeVan.Cardholders
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.BadgeType")]
	public class BadgeType : INotifyPropertyChanging, INotifyPropertyChanged
	{
        public const string DISPLAY_MEMBER = "Description";
        public const string VALUE_MEMBER = "BadgeType_ID";

        #region static members
        public static BadgeType Create(string description)
        {
            BadgeType badgeType = null;

            using (CardholdersDataContext db = new CardholdersDataContext(global::TelmeVan.AppContext.One.Settings.CardholdersDBConnStr))
            {
                badgeType = new BadgeType();
                badgeType.Description = description;
                db.BadgeTypes.InsertOnSubmit(badgeType);
                db.SubmitChanges();
            }

            return badgeType;
        }
        public static void Update(short badgeTypeId, string description)
        {
            using (CardholdersDataContext db = new CardholdersDataContext(global::TelmeVan.AppContext.One.Settings.CardholdersDBConnStr))
            {
                var badgeType = db.BadgeTypes.Where(type => type.BadgeType_ID == badgeTypeId).FirstOrDefault();
                if (badgeType != null)
                {
                    badgeType.Description = description;
                    db.SubmitChanges();
                }
            }
        }
        public static BadgeType Read(short badgeTypeId)
        {
            BadgeType badgeType = null;

            using (CardholdersDataContext db = new CardholdersDataContext(global::TelmeVan.AppContext.One.Settings.CardholdersDBConnStr))
            {
                badgeType = db.BadgeTypes.Where(type => type.BadgeType_ID == badgeTypeId).FirstOrDefault();
            }

            return badgeType;
        }
        public static BadgeType Read(string description)
        {
            BadgeType badgeType = null;

            using (CardholdersDataContext db = new CardholdersDataContext(global::TelmeVan.AppContext.One.Settings.CardholdersDBConnStr))
            {
                badgeType = db.BadgeTypes.Where(type => type.Description.ToUpper() == description.ToUpper()).FirstOrDefault();
            }

            return badgeType;
        }
        public static void Delete(short badgeTypeId)
        {
            using (CardholdersDataContext db = new CardholdersDataContext(global::TelmeVan.AppContext.One.Settings.CardholdersDBConnStr))
            {
                var cardholderCards = db.Cardholder_Cards.Where(card => card.BadgeType_ID == badgeTypeId);
                foreach (Cardholder_Card cardholderCard in cardholderCards)
                {
                    cardholderCard.BadgeType_ID = null;
                }
                var badgeTypes = db.BadgeTypes.Where(badgeType => badgeType.BadgeType_ID == badgeTypeId);
                db.BadgeTypes.DeleteAllOnSubmit(badgeTypes);
                db.SubmitChanges();
            }
        }
        public static System.Collections.ObjectModel.Collection<BadgeType> Enumerate()
        {
            System.Collections.ObjectModel.Collection<BadgeType> badgeTypes
                = new System.Collections.ObjectModel.Collection<BadgeType>();
            using (CardholdersDataContext db = new CardholdersDataContext(global::TelmeVan.AppContext.One.Settings.CardholdersDBConnStr))
            {
                var bt = db.BadgeTypes.Select(badgeType => badgeType);
                foreach (BadgeType badgeType in bt)
                {
                    badgeTypes.Add(badgeType);
                }
            }
            return badgeTypes;
        }
        #endregion

        public bool InUse()
        {
            bool inUse = false;

            using (CardholdersDataContext db = new CardholdersDataContext(global::TelmeVan.AppContext.One.Settings.CardholdersDBConnStr))
            {
                var cardholders = db.Cardholder_Cards.Where(card => card.BadgeType_ID == this.BadgeType_ID);
                int cardholdersCount = cardholders.Count();
                inUse = (cardholdersCount > 0);
            }

            return inUse;
        }
        public override string ToString()
        { return Description; }

        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

        private short _BadgeType_ID;
        private string _Description;
        private EntitySet<Cardholder_Card> _Cardholder_Cards;


        public BadgeType()
		{
			this._Cardholder_Cards = new EntitySet<Cardholder_Card>(new Action<Cardholder_Card>(this.attach_Cardholder_Cards), new Action<Cardholder_Card>(this.detach_Cardholder_Cards));
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeType_ID", AutoSync=AutoSync.OnInsert, DbType="SmallInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public short BadgeType_ID
		{
			get
			{
				return this._BadgeType_ID;
			}
			set
			{
				if ((this._BadgeType_ID != value))
				{
					this.SendPropertyChanging();
					this._BadgeType_ID = value;
					this.SendPropertyChanged("BadgeType_ID");
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(25) NOT NULL", CanBeNull=false)]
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

		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="BadgeType_Cardholder_Card", Storage="_Cardholder_Cards", ThisKey="BadgeType_ID", OtherKey="BadgeType_ID")]
		public EntitySet<Cardholder_Card> Cardholder_Cards
		{
			get
			{
				return this._Cardholder_Cards;
			}
			set
			{
				this._Cardholder_Cards.Assign(value);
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
		
		private void attach_Cardholder_Cards(Cardholder_Card entity)
		{
			this.SendPropertyChanging();
			entity.BadgeType = this;
		}
		
		private void detach_Cardholder_Cards(Cardholder_Card entity)
		{
			this.SendPropertyChanging();
			entity.BadgeType = null;
		}
	}
}
#pragma warning restore 1591

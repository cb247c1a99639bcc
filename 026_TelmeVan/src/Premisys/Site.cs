/*
 * Maps the dbo.Site table to an entity that LINQ to SQL can track: each setter raises
 * PropertyChanging before and PropertyChanged after a real change. Enumerate, Read and the
 * Channels property each take PremisysDataContextWrapper.DataContext inside a using block, dispose
 * it before returning, and materialise their results with ToList or FirstOrDefault so the results
 * can be used afterwards. EnumerateChannels chains Read and then Channels, which runs two separate
 * queries.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	[Table(Name = "dbo.Site")]
	public class Site : AccessUIBase, INotifyPropertyChanging, INotifyPropertyChanged
	{
		private short _SITE_ID;
		private bool _CheckInRequired;
		private short _AccessDeactivationHours;

		/// <summary>
		/// NamespaceId returns this constant 1 for every Site, while Id returns SITE_ID.
		/// </summary>
		private const short _namespaceId = 1;

		public Site()
		{
		}

		[Column(Storage = "_SITE_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]
		public short SITE_ID
		{
			get
			{
				return _SITE_ID;
			}
			set
			{
				if ((_SITE_ID != value))
				{
					// Changing is raised before the field is written so a listener can still see
					// the old value; because of the equality check above, assigning the same id
					// raises neither event.
					this.SendPropertyChanging();
					_SITE_ID = value;
					this.SendPropertyChanged("SITE_ID");
				}
			}
		}

		[Column(Storage = "_CheckInRequired", DbType = "Bit NOT NULL")]
		public bool CheckInRequired
		{
			get
			{
				return _CheckInRequired;
			}
			set
			{
				if ((_CheckInRequired != value))
				{
					this.SendPropertyChanging();
					_CheckInRequired = value;
					this.SendPropertyChanged("CheckInRequired");
				}
			}
		}

		[Column(Storage = "_AccessDeactivationHours", DbType = "SmallInt NOT NULL")]
		public short AccessDeactivationHours
		{
			get
			{
				return _AccessDeactivationHours;
			}
			set
			{
				if ((_AccessDeactivationHours != value))
				{
					this.SendPropertyChanging();
					_AccessDeactivationHours = value;
					this.SendPropertyChanged("AccessDeactivationHours");
				}
			}
		}

		#region Notify Property Changed Support
		public event PropertyChangingEventHandler PropertyChanging;

		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// The handler is copied to a local first, so a subscriber removed on another thread
		/// between the null check and the call cannot cause a NullReferenceException.
		/// </summary>
		protected virtual void SendPropertyChanging()
		{
			PropertyChangingEventHandler handler = this.PropertyChanging;
			if((handler != null))
			{
				// Every change passes the same shared args object with an empty property name, so
				// PropertyChanging here reports only that something is about to change.
				handler(this, emptyChangingEventArgs);
			}
		}

		protected virtual void SendPropertyChanged(String propertyName)
		{
			PropertyChangedEventHandler handler = this.PropertyChanged;
			if((handler != null))
			{
				handler(this, new PropertyChangedEventArgs(propertyName));
			}
		}
		#endregion

		public override short NamespaceId
		{
			get { return _namespaceId; }
		}

		public override short Id
		{
			get { return this.SITE_ID; }
		}

		#region static procedures
		/// <summary>
		/// Returns every Site row; ToList runs the query before the using block disposes the
		/// context, so the list does not depend on that context.
		/// </summary>
		public static List<Site> Enumerate()
		{
			List<Site> results = new List<Site>();

			using (var dbr = PremisysDataContextWrapper.DataContext)
			{
				results = dbr.Sites.ToList();
			}

			return results;
		}

		/// <summary>
		/// Returns the first Site whose SITE_ID equals siteId, or null when none matches; SITE_ID
		/// is the primary key, so at most one row qualifies.
		/// </summary>
		public static Site Read(short siteId)
		{
			Site result = null;

			using (var dbr = PremisysDataContextWrapper.DataContext)
			{
				result = dbr.Sites.FirstOrDefault(s => s.SITE_ID == siteId);
			}

			return result;
		}

		/// <summary>
		/// Each get runs a fresh query and returns a new list, so repeated reads cost one database
		/// call each and do not reuse the context that loaded this Site.
		/// </summary>
		public List<Channel> Channels
		{
			get
			{
				List<Channel> result;

				using (var dbr = PremisysDataContextWrapper.DataContext)
				{
					result = dbr.Channels.Where(ch => ch.SITE_ID == this.SITE_ID).ToList();
				}

				return result;
			}
		}

		/// <summary>
		/// Returns an empty list rather than null when no site has siteId; for example, siteId 99
		/// with no such row gives Count 0. Otherwise it returns that site's Channels.
		/// </summary>
		public static List<Channel> EnumerateChannels(short siteId)
		{
			List<Channel> result = new List<Channel>();

			Site site = Read(siteId);
			if (site != null)
			{
				result = site.Channels;
			}

			return result;
		}
		#endregion

		/// <summary>
		/// This is static and shared by every Site instance, and only SendPropertyChanging uses it.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
	}
}

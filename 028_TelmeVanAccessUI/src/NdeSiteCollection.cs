/*
 * Holds the top-level list of NDE sites. Sites are read from the link node's children when one is
 * given; otherwise every NdeSites row is read. AddChild takes the next NDE_SITE_ID.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Extensions;
using Constant = TelmeVan.Access.Common.Constant;

namespace TelmeVan.AccessUI
{
	public class NdeSiteCollection : AccessBOCollection
	{
		public NdeSiteCollection(LinkNode nodeCurrent, int maxIndex)
			: base(nodeCurrent, maxIndex)
		{
			Read();
		}

		/// <summary>
		/// This is the root collection, with node 0, no parent and the "MaxShort" limit key.
		/// </summary>
		public NdeSiteCollection() : base(0, null, "MaxShort")
		{
			ReadCreateIfAbsent();
		}

		public override int MenuMask
		{
			get
			{
				int menues = 0x02;
				// Adding is allowed only below MaxIndex. With MaxIndex 5, a Count of 4 gives 0x03,
				// and a Count of 5 gives only 0x02.
				if (Count < MaxIndex)
				{
					menues |= 0x01;
				}
				return menues;
			}
		}

		public NdeSite this[int index]
		{
			get { return (NdeSite)List[index]; }
			set { List[index] = value; }
		}

		public override object AddChild()
		{
			NdeSite newItem = null;

			try
			{
				var newId = FindNextDatabaseID("NdeSite", "NDE_SITE_ID");
				// -1 means no ID was available, and null is returned with nothing added.
				if (newId != -1)
				{
					newItem = new NdeSite(newId, this);
					Add(newItem);
				}
			}
			catch (IDDataException exception)
			{
				if (AppContext.One.ExHandler.Handle(exception))
				{
					throw;
				}
			}
			catch (Exception argEx)
			{
				argEx.WriteToTrace();
				var userEx = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, argEx);
				if (AppContext.One.ExHandler.Handle(userEx))
				{
					throw userEx;
				}
			}

			return newItem;
		}

		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			// In this branch each child node is wrapped directly and the database is not queried.
			if (_linkNode != null)
			{
				foreach (LinkNode node in _linkNode.Children)
				{
					Add(new NdeSite(node));
				}
			}
			else
			{
				using (var dataContext =
					new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
				{
					var sites = dataContext.NdeSites.ToList();
					foreach (var site in sites)
					{
						Add(new NdeSite((int)site.NDE_SITE_ID, this));
					}
				}
			}
		}
	}
}

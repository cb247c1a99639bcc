/*
 * Holds the lock children of one NDE site node and lets the user add or delete them. Reading takes
 * every Nodes row under this node in either lock namespace and builds an EngageLock or
 * EngageRmruLock to match. AddChild adds a lock only after four checks pass: the site key is
 * configured, an AccessControlReader ID is found, a device is picked in the discovery dialog, and
 * a license is free for that device family. Failures go to AppContext.One.ExHandler, and the
 * exception is rethrown only when Handle returns true.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.AccessUI.Properties;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Extensions;
using Constant = TelmeVan.Access.Common.Constant;
using ResUI = TelmeVan.Access.Common.ResUI;

namespace TelmeVan.AccessUI
{
	using Resources = TelmeVan.AccessUI.Properties.Resources;
	public class NdeLockCollection : AccessBOCollection
	{
		/// <summary>
		/// Reads at once from the given link node.
		/// </summary>
		public NdeLockCollection(LinkNode nodeCurrent, int maxIndex) : base(nodeCurrent, maxIndex)
		{
			Read();
		}

		/// <summary>
		/// The parent must be an NdeSite, or the cast throws; its Node_ID becomes this collection's
		/// node, and "MaxNdeLocks" is passed as the limit key.
		/// </summary>
		public NdeLockCollection(object parent)
			: base((int)((NdeSite)parent).Node_ID, parent, "MaxNdeLocks")
		{
			base.ReadCreateIfAbsent();
		}

		public override int MenuMask
		{
			// Fixed at 0x03 whatever Count is, unlike the site and time zone collections, which
			// test Count against MaxIndex.
			get { return 0x03; }
		}

		public EngageLock this[int index]
		{
			get { return (EngageLock)List[index]; }
			set { List[index] = value; }
		}

		public override object AddChild()
		{
			EngageLock newItem = null;

			try
			{
				if (EngageLock.NdeSiteKeyConfigured())
				{
					// -1 means no ID was found; nothing is shown or added and null is returned.
					var newId = FindNextDatabaseID("AccessControlReader", "ACR_ID");
					if (newId != -1)
					{
						using (OfflineDiscoveryDialog discoveryForm = new OfflineDiscoveryDialog())
						{
							var dr = discoveryForm.ShowDialog();
							if (dr == DialogResult.OK)
							{
								var selectedDevice = discoveryForm.SelectedDevice;
								// A null selection or a failed license check leaves newItem null,
								// so an OK from the dialog can still add nothing.
								if (selectedDevice != null
									&& IsLicenseAvailable(selectedDevice.DeviceType))
								{
									// The three RMRU device types get an EngageRmruLock, and every
									// other type gets a plain EngageLock; IsLicenseAvailable
									// splits the types the same way.
									var newLock = (selectedDevice.DeviceType == WcfClient.CornwallService.EngageDeviceType.RmruLock
									|| selectedDevice.DeviceType == WcfClient.CornwallService.EngageDeviceType.DiRmruLock
									|| selectedDevice.DeviceType == WcfClient.CornwallService.EngageDeviceType.DoRmruLock)
										? new EngageRmruLock(newId, this) as EngageLock : new EngageLock(newId, this) as EngageLock;
									newLock.DeviceId = selectedDevice.SerialNumberShort;
									newLock.DeviceType = selectedDevice.DeviceType;
									newLock.Name = selectedDevice.FriendlyName;
									newLock.ManualAdd = discoveryForm.ManualAdd;
									newItem = newLock;
								}

								if (newItem != null)
								{
									Add(newItem);
								}
							}
						}
					}
				}
				else
				{
					MessageBox.Show(
						Resources.NdeLockCollection_AddChild_, TelmeVan.Properties.Resources.Site_Key_Required, MessageBoxButtons.OK,
						MessageBoxIcon.Warning);
				}
			}
			catch (IDDataException exception)
			{
				// When Handle returns false, the exception is swallowed and newItem is returned;
				// it may be null or an item that was already added.
				if (AppContext.One.ExHandler.Handle(exception))
				{
					throw;
				}
			}
			catch (Exception argEx)
			{
				// Any other failure is traced and then wrapped in AccessAddChildException before
				// it reaches the handler.
				argEx.WriteToTrace();
				var userEx = new AccessAddChildException(Constant.ExceptionFailAccessBoCollectionAddChild, argEx);
				if (AppContext.One.ExHandler.Handle(userEx))
				{
					throw userEx;
				}
			}

			return newItem;
		}

		/// <summary>
		/// Free licenses are the total minus the locks already counted, and fewer than 1 refuses
		/// the add after a message box. Example: with 10 licenses, 10 in use gives 0 and a refusal,
		/// while 9 in use gives 1 and the add goes ahead.
		/// </summary>
		private static bool IsLicenseAvailable(WcfClient.CornwallService.EngageDeviceType deviceType)
		{
			switch (deviceType)
			{
				case WcfClient.CornwallService.EngageDeviceType.RmruLock:
				case WcfClient.CornwallService.EngageDeviceType.DiRmruLock:
				case WcfClient.CornwallService.EngageDeviceType.DoRmruLock:
					if (AppContext.One.TotalRmruLockLicenses - Lookup.GetRmruLockCount() < 1)
					{
						MessageBox.Show(
							Resources.All_of_your_ENGAGE_Exit_device_licenses_have_been_used__Please_contact_your_authorized_TelmeVan_reseller_to_add_additional_licenses, ResUI.License_Error);
						return false;
					}
					return true;
				default:
					if (AppContext.One.TotalNdeLockLicenses - Lookup.GetNdeLockCount() < 1)
					{
						MessageBox.Show(
							Resources.ConfigHW_PerformAddClick_All_of_your_NDE_Lock_licenses_have_been_used__Please_contact_your_authorized_TelmeVan_reseller_to_add_additional_licenses, ResUI.License_Error);
						return false;
					}
					return true;
			}
		}

		protected override void ReadCollectionObjects(SqlConnection connection)
		{
			using (var dataContext =
				new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				var interfaceNodes = (
					from s in dataContext.Nodes
					where (s.NameSpace_ID == Lookup.NAMESPACE_ENGAGELOCK
							|| s.NameSpace_ID == Lookup.NAMESPACE_ENGAGERMRULOCK)
						  && s.Parent_Node_ID == Node_ID
					select new { s.Node_ID, s.NameSpace_ID }).ToList();

				// The lock cache is loaded before the lock objects are built, and it is cleared
				// once they are all added.
				EngageLock.Cache.LoadData();
				foreach(var node in interfaceNodes)
				{
					// The query allows only these two namespaces, so no row falls through the
					// switch.
					switch (node.NameSpace_ID)
					{
						case Lookup.NAMESPACE_ENGAGELOCK:
							Add(new EngageLock(node.Node_ID, this));
							break;
						case Lookup.NAMESPACE_ENGAGERMRULOCK:
							Add(new EngageRmruLock(node.Node_ID, this));
							break;
					}
				}
				EngageLock.Cache.ClearData();
			}
		}

		public override DeleteDialogResult DeleteDialog()
		{
			DeleteDialogResult result = new DeleteDialogResult();

			try
			{
				using (ComponentCollectionDeletionForm form = new ComponentCollectionDeletionForm(this))
				{
					// The deletion form is shown only when it lists related items, and children
					// are deleted only on OK; otherwise the base dialog decides.
					if (form.RelatedItemsView.Rows.Count > 0)
					{
						form.ShowDialog();
						result = form.DeleteDialogResult;
						if (result.Result == DialogResult.OK)
						{
							DeleteChildren();
						}
					}
					else
					{
						result = base.DeleteDialog();
					}
				}
			}
			catch (DeleteDataException exception)
			{
				if (AppContext.One.ExHandler.Handle(exception))
				{
					throw;
				}
			}
			catch (Exception argEx)
			{
				var userEx = new DeleteDataException(argEx, Constant.ExceptionFailAccessBoDelete, GetType().Name);
				if (AppContext.One.ExHandler.Handle(userEx))
				{
					throw userEx;
				}
			}

			return result;
		}
	}
}

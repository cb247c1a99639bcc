/*
 * Defines an ActionsBase subclass that carries only the designer pattern. The constructor builds
 * an empty component container and sets font autoscaling and the caption, and Dispose releases
 * that container before the base class cleanup.
 */
using System.Data.Linq;
using TelmeVan.Access.Common;
using System.Windows.Forms;
using TelmeVan.BusinessObject;
using TelmeVan.Report.UI;
using TelmeVan.Scheduling.UI;
using GeoTimeZone = TelmeVan.Premisys.GeoTimeZone;
using ReportType = TelmeVan.Premisys.ReportType;
using GeoTimeZoneGlobalGroup = TelmeVan.Premisys.GeoTimeZoneGlobalGroup;
using GeoTimeZoneGlobalGroupTimeZoneGlobalGroup = TelmeVan.Premisys.GeoTimeZoneGlobalGroupTimeZoneGlobalGroup;
using GlobalGroup = TelmeVan.Premisys.GlobalGroup;
using GlobalGroupActivationGroup = TelmeVan.Premisys.GlobalGroupActivationGroup;
using GlobalGroupGlobalGroup = TelmeVan.Premisys.GlobalGroupGlobalGroup;
using Holiday = TelmeVan.Premisys.Holiday;
using HolidayGlobalGroup = TelmeVan.Premisys.HolidayGlobalGroup;
using WeekDay = TelmeVan.Premisys.WeekDay;
using WeekDayGlobalGroup = TelmeVan.Premisys.WeekDayGlobalGroup;

namespace TelmeVan.AccessUI.ActionsDialogs.Global
{
	public class GlobalGroupActions : ActionsBase
	{
		#region Component Designer generated code
		// Required by Designer
		private System.ComponentModel.IContainer components = null;
		public GlobalGroupActions()
		{
			//This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}
		protected override void Dispose(bool disposing)
		{
			// Owned components are released only on an explicit dispose, while base.Dispose runs
			// in either case.
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose (disposing);
		}
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Text = "GlobalGroupActions";
		}
		#endregion
	}
}

/*
 * Classifies report types for the report screens. One check says whether a report is shown in the
 * generic viewer, and the other says whether it supports save-as. The two sets mostly overlap:
 * TransactionList supports only save-as, while CardHolderSummary, AlarmAck, SiteInfo, Muster,
 * NdeHoliday, TransactionArchive and both FilterAccessRights reports are generic but have no
 * save-as.
 */
namespace TelmeVan
{
	public static class ReportEnumExtensions
	{
		/// <summary>
		/// Determines if the report type is displayed in generic report viewer
		/// </summary>
		/// <param name="reportType"></param>
		/// <returns></returns>
		public static bool IsGenericReport(this ReportsEnum reportType)
		{
			// Any value not listed here, including a member added to the enum later, reaches
			// default and returns false.
			switch (reportType)
			{
				case ReportsEnum.CardHoldersDetails:
				case ReportsEnum.CardHolderSummary:
				case ReportsEnum.AlarmAck:
				case ReportsEnum.SiteInfo:
				case ReportsEnum.CardHoldersAccessRights:
				case ReportsEnum.ReadersAccessRights:
				case ReportsEnum.PrintJournal:
				case ReportsEnum.RackArmorUsage:
				case ReportsEnum.Muster:
				case ReportsEnum.NdeBatteryLife:
				case ReportsEnum.NdeHoliday:
				case ReportsEnum.AccessGroupJournal:
				case ReportsEnum.CardJournal:
				case ReportsEnum.TransactionArchive:
				case ReportsEnum.FilterAccessRightsCardholder:
				case ReportsEnum.FilterAccessRightsReaders:
				case ReportsEnum.NdeLastSyncTime:
				case ReportsEnum.EngageLockSummary:
				case ReportsEnum.ResidentActivity:
					return true;
				default:
					return false;
			}
		}
		public static bool IsReportWithSaveAsFunctionality(this ReportsEnum reportType)
		{
			// A report missing from this list gets false, so a new report needs an entry here as
			// well as in IsGenericReport if both are meant to apply.
			switch (reportType)
			{
				case ReportsEnum.CardHoldersDetails:
				case ReportsEnum.TransactionList:
				case ReportsEnum.CardHoldersAccessRights:
				case ReportsEnum.ReadersAccessRights:
				case ReportsEnum.PrintJournal:
				case ReportsEnum.RackArmorUsage:
				case ReportsEnum.NdeBatteryLife:
				case ReportsEnum.AccessGroupJournal:
				case ReportsEnum.CardJournal:
				case ReportsEnum.NdeLastSyncTime:
				case ReportsEnum.EngageLockSummary:
				case ReportsEnum.ResidentActivity:
					return true;
				default:
					return false;
			}
		}
	}
}

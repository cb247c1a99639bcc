/*
 * Each command fills one item of the WebToGmsCommand XML and, through CreateResponseObject,
 * chooses the reply class that reads GMS's answer. Card, point, logon, key-holder, staff,
 * site-mode, metrics and common commands differ only in the item they build and the OperationType
 * they set, working through the inherited Command, Cardrec, Cardcmd, RTUcmd, OperationType,
 * m_operatorID and m_timestamp. A derived constructor body runs after its base's, so a value it
 * sets, such as OperationType, replaces the base's. FromTask copies a scheduled application task
 * into its XML form. YearlySchedule, one of the schedule kinds it reads, is defined at the end.
 */
using System;
using Solrovia.GMS_API.AccessControl.Cardholder;
using Solrovia.GMS_API.Data;
using Solrovia.Data.SystemTaskRunApplication;
using WEB_2_GMS_XSD;

namespace Solrovia.GMS_API.Web2GMS
{
	// The commands of GMS_Gate that the Web2GMS part does not hold: each fills one element of
	// WebToGmsCommand and names the reply it expects.

	public class WebToGms_AddSignatureCommand : WebToGms_CardCommand
	{
		public WebToGms_AddSignatureCommand(int operatorID, string operatorLocation, CardholderID chID, byte[] imageData)
			: base(operatorID, operatorLocation, new AccessCard.CardInfo(chID.CardID))
		{
			// Fills Cardrec from the card's ID, then marks only the signature as added and
			// attaches the image, which the XML carries as base64 and labels as JPEG.
			InitXmlCardInfo(new AccessCard.CardInfo(chID.CardID));
			Cardrec.CardholderSignatureAdded = true;
			Cardrec.CardholderSignature = new ImageType { imageBytes = imageData, imageFormat = ImageTypeImageFormat.jpeg };
			// The record goes into the card command before the card command goes into
			// Command.Item, nesting CARDREC inside CardCommand inside WebToGmsCommand.
			Cardcmd.Item = Cardrec;
			Command.Item = Cardcmd;
			OperationType = OperationType.Modify;
		}
	}

	/// <summary>An RTU point command: the point, what to do and for how long.</summary>
	public class WebToGms_PointActionCommand : WebToGms_RTUPointCommand
	{
		public WebToGms_PointActionCommand(int operatorID, string operatorLocation, RTU.PointID pointID,
			PointType pointType, PointAction action, int duration)
			: base(operatorID, operatorLocation, pointID, pointType)
		{
			// The cast relies on the base constructor having put a PointCommand (Input, Output or
			// Reader) into RTUcmd.Item; any other item throws InvalidCastException.
			PointCommand point = (PointCommand)RTUcmd.Item;
			point.Action = action;
			point.Duration = duration;
			// Status only reads the point and goes as Get. Every other action goes as Modify, e.g.
			// WebToGms_SoakInputCommand with 30 sends operation Modify and Duration 30.
			OperationType = action == PointAction.Status ? OperationType.Get : OperationType.Modify;
		}
	}

	public class WebToGms_GetInputStatusCommand : WebToGms_PointActionCommand
	{
		/// <summary>
		/// Status commands pass a duration of 0, which is still written in the XML.
		/// </summary>
		public WebToGms_GetInputStatusCommand(int op, string loc, RTU.PointID p) : base(op, loc, p, PointType.eInputPoint, PointAction.Status, 0) { }
	}

	public class WebToGms_GetOutputStatusCommand : WebToGms_PointActionCommand
	{
		public WebToGms_GetOutputStatusCommand(int op, string loc, RTU.PointID p) : base(op, loc, p, PointType.eOutputPoint, PointAction.Status, 0) { }
	}

	public class WebToGms_GetReaderStatusCommand : WebToGms_PointActionCommand
	{
		public WebToGms_GetReaderStatusCommand(int op, string loc, RTU.PointID p) : base(op, loc, p, PointType.eReaderPoint, PointAction.Status, 0) { }
	}

	public class WebToGms_ResetInputCommand : WebToGms_PointActionCommand
	{
		public WebToGms_ResetInputCommand(int op, string loc, RTU.PointID p) : base(op, loc, p, PointType.eInputPoint, PointAction.Reset, 0) { }
	}

	public class WebToGms_DeisolateInputCommand : WebToGms_PointActionCommand
	{
		public WebToGms_DeisolateInputCommand(int op, string loc, RTU.PointID p, int duration) : base(op, loc, p, PointType.eInputPoint, PointAction.Deisolate, duration) { }
	}

	public class WebToGms_IsolateInputCommand : WebToGms_PointActionCommand
	{
		public WebToGms_IsolateInputCommand(int op, string loc, RTU.PointID p, int duration) : base(op, loc, p, PointType.eInputPoint, PointAction.Isolate, duration) { }
	}

	public class WebToGms_UnSoakInputCommand : WebToGms_PointActionCommand
	{
		public WebToGms_UnSoakInputCommand(int op, string loc, RTU.PointID p) : base(op, loc, p, PointType.eInputPoint, PointAction.UnSoak, 0) { }
	}

	public class WebToGms_SoakInputCommand : WebToGms_PointActionCommand
	{
		public WebToGms_SoakInputCommand(int op, string loc, RTU.PointID p, int duration) : base(op, loc, p, PointType.eInputPoint, PointAction.Soak, duration) { }
	}

	public class WebToGms_SetOutputCommand : WebToGms_PointActionCommand
	{
		public WebToGms_SetOutputCommand(int op, string loc, RTU.PointID p, int duration) : base(op, loc, p, PointType.eOutputPoint, PointAction.Set, duration) { }
	}

	public class WebToGms_ClearOutputCommand : WebToGms_PointActionCommand
	{
		public WebToGms_ClearOutputCommand(int op, string loc, RTU.PointID p, int duration) : base(op, loc, p, PointType.eOutputPoint, PointAction.Clear, duration) { }
	}

	public class WebToGms_DeisolateOutputCommand : WebToGms_PointActionCommand
	{
		/// <summary>
		/// Output isolate and deisolate take no duration and send 0, unlike the input isolate and
		/// deisolate commands.
		/// </summary>
		public WebToGms_DeisolateOutputCommand(int op, string loc, RTU.PointID p) : base(op, loc, p, PointType.eOutputPoint, PointAction.Deisolate, 0) { }
	}

	public class WebToGms_IsolateOutputCommand : WebToGms_PointActionCommand
	{
		public WebToGms_IsolateOutputCommand(int op, string loc, RTU.PointID p) : base(op, loc, p, PointType.eOutputPoint, PointAction.Isolate, 0) { }
	}

	public class WebToGms_AccessReaderCommand : WebToGms_PointActionCommand
	{
		public WebToGms_AccessReaderCommand(int op, string loc, RTU.PointID p, int duration) : base(op, loc, p, PointType.eReaderPoint, PointAction.Access, duration) { }
	}

	public class WebToGms_RestoreReaderCommand : WebToGms_PointActionCommand
	{
		public WebToGms_RestoreReaderCommand(int op, string loc, RTU.PointID p, int duration) : base(op, loc, p, PointType.eReaderPoint, PointAction.Restore, duration) { }
	}

	public class WebToGms_LockReaderCommand : WebToGms_PointActionCommand
	{
		public WebToGms_LockReaderCommand(int op, string loc, RTU.PointID p, int duration) : base(op, loc, p, PointType.eReaderPoint, PointAction.Lock, duration) { }
	}

	public class WebToGms_UnlockReaderCommand : WebToGms_PointActionCommand
	{
		public WebToGms_UnlockReaderCommand(int op, string loc, RTU.PointID p, int duration) : base(op, loc, p, PointType.eReaderPoint, PointAction.Unlock, duration) { }
	}

	public class WebToGms_RequestLogonCommand : WebToGms_Command
	{
		public WebToGms_RequestLogonCommand(string loginName, string password, int locationID, bool bDenyIfLogged)
			: base(-1, locationID.ToString())
		{
			Command.Item = new Logon { LoginName = loginName, Password = password, DenyIfLogged = bDenyIfLogged };
		}

		/// <summary>
		/// The reply's IDResult carries the operator index, which OperatorIndex returns after
		/// GetOperationResult has run.
		/// </summary>
		public override Gms2WebResponse CreateResponseObject() { return new Gms2WebResponse_RequestLogonCmd(m_operatorID, m_timestamp); }
	}

	public class WebToGms_LogoutCommand : WebToGms_Command
	{
		public WebToGms_LogoutCommand(int operatorID, int locationID) : base(operatorID, locationID.ToString())
		{
			Command.Item = new Logout();
		}

		/// <summary>
		/// Logout gets the plain reply, read through GetCommonOperationResult.
		/// </summary>
		public override Gms2WebResponse CreateResponseObject() { return new Gms2WebResponse(m_operatorID, m_timestamp); }
	}

	public class WebToGms_KeyHolderCommand : WebToGms_Command
	{
		public WebToGms_KeyHolderCommand(int operatorID, string operatorLocation, KeyHolder keyHolder, OperationType operation)
			: base(operatorID, operatorLocation)
		{
			Command.Item = keyHolder;
			OperationType = operation;
		}

		/// <summary>
		/// Every key-holder operation, Get included, is answered with the key-holder reply, whose
		/// KeyHolderInfo is filled only when GMS sends a KeyHolderResult.
		/// </summary>
		public override Gms2WebResponse CreateResponseObject() { return new Gms2WebResponse_KeyHolderCmd(m_operatorID, m_timestamp); }
	}

	public class WebToGms_GetKeyHolderInfoCommand : WebToGms_KeyHolderCommand
	{
		/// <summary>
		/// The ID goes out zero-padded by KeyHolderUniqueID.ToString, e.g. "00012/001/003". Name
		/// and Position stay null and write no element, and StaffID goes out as 0.
		/// </summary>
		public WebToGms_GetKeyHolderInfoCommand(int op, string loc, KeyHolderUniqueID id)
			: base(op, loc, new KeyHolder { KeyHolderID = id.ToString() }, OperationType.Get) { }
	}

	public class WebToGms_DeleteKeyHolderCommand : WebToGms_KeyHolderCommand
	{
		public WebToGms_DeleteKeyHolderCommand(int op, string loc, KeyHolderUniqueID id)
			: base(op, loc, new KeyHolder { KeyHolderID = id.ToString() }, OperationType.Delete) { }
	}

	public class WebToGms_ModifyKeyHolderCommand : WebToGms_KeyHolderCommand
	{
		public WebToGms_ModifyKeyHolderCommand(int op, string loc, KeyHolderInfo info)
			: base(op, loc, new KeyHolder { KeyHolderID = info.KeyHolderID.ToString(), Name = info.Name, Position = info.Position, StaffID = info.StaffID }, OperationType.Modify) { }
	}

	public class WebToGms_StaffCommand : WebToGms_Command
	{
		public WebToGms_StaffCommand(int operatorID, string operatorLocation, Staff staff, OperationType operation)
			: base(operatorID, operatorLocation)
		{
			Command.Item = staff;
			OperationType = operation;
		}

		protected static Staff FromStaffInfo(StaffInfo s)
		{
			// Copies every StaffInfo field one to one; DeleteWhereUsed stays false.
			return new Staff
			{
				StaffID = s.StaffID, Name = s.Name, Position = s.Position, Street = s.Street, City = s.City, State = s.State,
				ZIP = s.ZIP, HomePhone = s.HomePhone, WorkPhone = s.WorkPhone, MobilePhone = s.MobilePhone, VerificationCode = s.VerificationCode
			};
		}

		/// <summary>
		/// Gms2WebResponse_StaffCmd reads the reply, through StaffID when GMS returns an IDResult
		/// and through StaffUsedIn when it returns a StaffUsedInResult.
		/// </summary>
		public override Gms2WebResponse CreateResponseObject() { return new Gms2WebResponse_StaffCmd(m_operatorID, m_timestamp); }
	}

	public class WebToGms_AddStaffMemberCommand : WebToGms_StaffCommand
	{
		public WebToGms_AddStaffMemberCommand(int op, string loc, StaffInfo info) : base(op, loc, FromStaffInfo(info), OperationType.Add) { }
	}

	public class WebToGms_ModifyStaffMemberCommand : WebToGms_StaffCommand
	{
		public WebToGms_ModifyStaffMemberCommand(int op, string loc, StaffInfo info) : base(op, loc, FromStaffInfo(info), OperationType.Modify) { }
	}

	public class WebToGms_StaffMemberUsedCommand : WebToGms_StaffCommand
	{
		/// <summary>
		/// Only StaffID is set, as plain decimal text (42 becomes "42"); the other Staff fields are
		/// null and write no elements.
		/// </summary>
		public WebToGms_StaffMemberUsedCommand(int op, string loc, ushort staffID) : base(op, loc, new Staff { StaffID = staffID.ToString() }, OperationType.Get) { }
	}

	public class WebToGms_DeleteStaffMemberCommand : WebToGms_StaffCommand
	{
		public WebToGms_DeleteStaffMemberCommand(int op, string loc, ushort staffID, bool bDeleteWhereUsed)
			: base(op, loc, new Staff { StaffID = staffID.ToString(), DeleteWhereUsed = bDeleteWhereUsed }, OperationType.Delete) { }
	}

	public class WebToGms_GetSiteModeCommand : WebToGms_Command
	{
		public WebToGms_GetSiteModeCommand(int operatorID, string operatorLocation, ushort siteID, byte areaNo)
			: base(operatorID, operatorLocation)
		{
			Command.Item = new SiteMode { SiteID = siteID, AreaID = areaNo };
			OperationType = OperationType.Get;
		}

		public override Gms2WebResponse CreateResponseObject() { return new Gms2WebResponse_SiteModeRequestCmd(m_operatorID, m_timestamp); }
	}

	/// <summary>Reads a GMS metric, or with a value sets it.</summary>
	public class WebToGms_GmsMetricsCommand : WebToGms_Command
	{
		/// <summary>
		/// Metrics commands carry no operator: the ID is -1 and the location is empty. Without a
		/// value the command is a Get; the second constructor adds Value and makes it a Modify.
		/// </summary>
		public WebToGms_GmsMetricsCommand(string name, string id) : base(-1, "")
		{
			Command.Item = new GmsMetrics { Name = name, ID = id };
			OperationType = OperationType.Get;
		}

		public WebToGms_GmsMetricsCommand(string name, string id, string value) : base(-1, "")
		{
			Command.Item = new GmsMetrics { Name = name, ID = id, Value = value };
			OperationType = OperationType.Modify;
		}

		/// <summary>
		/// The reply object for a metrics command is built from the timestamp alone.
		/// </summary>
		public override Gms2WebResponse CreateResponseObject() { return new Gms2WebResponse_GmsMetricsCmd(m_timestamp); }
	}

	/// <summary>A command answered with a common result only.</summary>
	public class WebToGms_CommonCommand : WebToGms_Command
	{
		public WebToGms_CommonCommand(int operatorID, string operatorLocation, object item) : base(operatorID, operatorLocation)
		{
			Command.Item = item;
			// Modify is the default; a derived constructor may replace it, as
			// WebToGms_SysTaskRunAppCommand does with Add.
			OperationType = OperationType.Modify;
		}

		public override Gms2WebResponse CreateResponseObject() { return new Gms2WebResponse(m_operatorID, m_timestamp); }
	}

	public class WebToGms_ExecShortcutCommandCmd : WebToGms_CommonCommand
	{
		public WebToGms_ExecShortcutCommandCmd(int op, string loc, ushort siteID, byte areaID, string shortcutName)
			: base(op, loc, new SitemapShortcut { SiteID = siteID, AreaID = areaID, ShortcutName = shortcutName }) { }
	}

	public class WebToGms_NoActionEventCmd : WebToGms_CommonCommand
	{
		public WebToGms_NoActionEventCmd(int op, string loc, uint eventID) : base(op, loc, new NoActionEvent { EventID = eventID }) { }
	}

	public class WebToGms_ExecSystemTaskCmd : WebToGms_CommonCommand
	{
		public WebToGms_ExecSystemTaskCmd(int op, string loc, string taskName) : base(op, loc, new SystemTask { TaskName = taskName }) { }
	}

	public class WebToGms_SysTaskRunAppCommand : WebToGms_CommonCommand
	{
		public WebToGms_SysTaskRunAppCommand(int op, string loc, Solrovia.Data.SystemTaskRunApplication.SysTaskRunApp task)
			: base(op, loc, FromTask(task))
		{
			// This runs after the base constructor has set Modify, so the task is sent as an Add.
			OperationType = OperationType.Add;
		}

		/// <summary>
		/// Copies the task's name, path, arguments and two flags, and sends the scheduling type as
		/// the text of its enum member name.
		/// </summary>
		private static WEB_2_GMS_XSD.SysTaskRunApplication FromTask(Solrovia.Data.SystemTaskRunApplication.SysTaskRunApp task)
		{
			WEB_2_GMS_XSD.SysTaskRunApplication x = new WEB_2_GMS_XSD.SysTaskRunApplication
			{
				TaskName = task._taskName, ExePath = task._exePath, Args = task._args,
				RunOnActiveServerOnly = task._bRunOnActiveServerOnly, DeleteAfterRun = task._bDeleteAfterRun,
				SchedulingType = task._schedule._schedulingType.ToString()
			};
			// Only the fields of the schedule's runtime type are copied: a WeeklySchedule sets
			// DaysBitmask and RunAt, and a YearlySchedule sets Day, Month and RunAt. Fields
			// belonging to other kinds keep their defaults (0, false, DateTime.MinValue) and are
			// still written. A schedule object of none of these types, or a null one, leaves RunAt
			// at DateTime.MinValue as well.
			object s = task._schedule._schedObject;
			if (s is YearlySchedule) { YearlySchedule y = (YearlySchedule)s; x.Day = y.Day; x.Month = y.Month; x.RunAt = y.RunAt; }
			else if (s is MonthlySchedule) { MonthlySchedule m = (MonthlySchedule)s; x.Day = m.Day; x.Recurrent = m.Recurrent; x.StartFrom = m.StartFrom; x.RunAt = m.RunAt; }
			else if (s is WeeklySchedule) { WeeklySchedule w = (WeeklySchedule)s; x.DaysBitmask = w.DaysBitmask; x.RunAt = w.RunAt; }
			else if (s is DailySchedule) { DailySchedule d = (DailySchedule)s; x.IncludeHoliday = d.IncludeHoliday; x.RunAt = d.RunAt; }
			else if (s is HolidaysOnlySchedule) { x.RunAt = ((HolidaysOnlySchedule)s).RunAt; }
			return x;
		}
	}
}

namespace Solrovia.Data.SystemTaskRunApplication
{
	/// <summary>Schedule that runs once a year, on a day of a month.</summary>
	public class YearlySchedule
	{
		/// <summary>
		/// Values are stored as given, and FromTask copies Day, Month and RunAt into the XML
		/// unchanged.
		/// </summary>
		public YearlySchedule(byte day, byte month, DateTime runAt)
		{
			Day = day;
			Month = month;
			RunAt = runAt;
		}

		public byte Day { get; set; }
		public byte Month { get; set; }
		public DateTime RunAt { get; set; }
	}
}

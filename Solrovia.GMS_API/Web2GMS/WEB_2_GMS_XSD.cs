/*
 * Data classes for XmlSerializer, where each public field becomes an element of its own name,
 * written in declaration order. A choice between element kinds is an object field with one
 * XmlElement per allowed type. When writing, the serializer picks the element name from the
 * value's runtime type; when reading, it picks the type from the element name. Renaming a field, a
 * class used in a choice, or an enum member therefore changes the XML the other side sees.
 */
using System;
using System.Xml.Serialization;

// The XML that GMS_Gate exchanges with the GMS server: a WebToGmsCommand goes out, a
// GmsToWebResponse comes back. Element names follow the members that the command classes set.
namespace WEB_2_GMS_XSD
{
	/// <summary>
	/// Written by member name, e.g. &lt;operationType&gt;Get&lt;/operationType&gt;.
	/// </summary>
	public enum OperationType { Add, Modify, Delete, DownloadCard, Get }

	[XmlRoot("WebToGmsCommand")]
	public class WebToGmsCommand
	{
		public WebToGmsCommandOperatorInfo OperatorInfo;
		public short APIVer;
		public OperationType operationType;

		/// <summary>
		/// A null Item writes no element, and a value of a type not listed here makes serialization
		/// throw InvalidOperationException.
		/// </summary>
		[XmlElement("CardCommand", typeof(WebToGmsCommandCardCommand))]
		[XmlElement("RTUCommand", typeof(WebToGmsCommandRTUCommand))]
		[XmlElement("Logon", typeof(Logon))]
		[XmlElement("Logout", typeof(Logout))]
		[XmlElement("KeyHolder", typeof(KeyHolder))]
		[XmlElement("Staff", typeof(Staff))]
		[XmlElement("SiteMode", typeof(SiteMode))]
		[XmlElement("GmsMetrics", typeof(GmsMetrics))]
		[XmlElement("SitemapShortcut", typeof(SitemapShortcut))]
		[XmlElement("NoActionEvent", typeof(NoActionEvent))]
		[XmlElement("SystemTask", typeof(SystemTask))]
		[XmlElement("SysTaskRunApp", typeof(SysTaskRunApplication))]
		public object Item;
	}

	public class WebToGmsCommandOperatorInfo
	{
		public int OperatorID;
		public string LocationID;
	}

	public class WebToGmsCommandCardCommand
	{
		[XmlElement("CARDREC", typeof(CARDREC))]
		[XmlElement("GRG", typeof(GRG))]
		[XmlElement("GAG", typeof(GAG))]
		[XmlElement("FAG", typeof(FAG))]
		public object Item;
	}

	public class WebToGmsCommandRTUCommand
	{
		/// <summary>
		/// Input, Output and Reader have the same fields, so only the element name, chosen from the
		/// runtime type, tells GMS which kind of point is meant.
		/// </summary>
		[XmlElement("Input", typeof(Input))]
		[XmlElement("Output", typeof(Output))]
		[XmlElement("Reader", typeof(Reader))]
		[XmlElement("Custom", typeof(Custom))]
		public object Item;
	}

	public class Passport
	{
		public int ID;
		public string Name;
	}

	public class SiteItemPassport
	{
		public int ID;
		public short SiteID;
	}

	public class ReaderAndTimezone
	{
		public int ReaderNo;
		public int SiteNo;
		public int TimeZoneID;
	}

	public class GRG
	{
		public Passport GRGPassport;
		public ReaderAndTimezone[] Readers;
	}

	public class GAG
	{
		public Passport GAGPassport;
		/// <summary>
		/// Arrays without XmlElement get a wrapper element with one child per entry, named after
		/// the item type, e.g. &lt;Grgs&gt;&lt;long&gt;3&lt;/long&gt;&lt;/Grgs&gt;.
		/// </summary>
		public long[] Grgs;
		public ReaderAndTimezone[] Readers;
	}

	public class FAG
	{
		public Passport FAGPassport;
		public SiteItemPassport[] FALs;
	}

	public class CardID
	{
		public uint CardCode;
		public ushort FacilityCode;
		public byte IssueNo;
	}

	public enum ItemChoiceType { MasterCard, TemporaryCard }

	public class CARDRECTemporaryCards
	{
		/// <summary>
		/// Both names map to CardID, so the serializer takes the element name from ItemElementName;
		/// if it is left unset it is MasterCard, the enum's first member.
		/// </summary>
		[XmlElement("MasterCard", typeof(CardID))]
		[XmlElement("TemporaryCard", typeof(CardID))]
		[XmlChoiceIdentifier("ItemElementName")]
		public CardID Item;

		[XmlIgnore]
		public ItemChoiceType ItemElementName;
	}

	public class CARDRECCardInfoFlags
	{
		public bool DualUser, EscortCapable, EscortRequired, Executive, ExtendedShuntTime,
			IncludeCodeByte, PermanentUser, PinRequired, StoreCodeLocally, Supervisor;
	}

	public class CARDRECCardInfo
	{
		public long CardSrNo;
		public byte CardType;
		public string PIN;
		public string DuressPIN;
		public byte Status;
		public byte UserType;
		/// <summary>
		/// DateTime fields are always written, and unset ones go out as DateTime.MinValue.
		/// </summary>
		public DateTime ValidDateFrom;
		public DateTime ValidDateTo;
		public CARDRECCardInfoFlags Flags;
	}

	public class CARDRECCardholderInfo
	{
		public string FirstName, MiddleName, LastName, PersonalID;
		public DateTime DOB;
		public byte Title;
		public int Dept;
		public string HomePhone, OfficePhone, PhoneExt, Street, City, State, Zip, FreeText;
		public string UserField1, UserField2, UserField3, UserField4, UserField5, UserField6, UserField7, UserField8,
			UserField9, UserField10, UserField11, UserField12, UserField13, UserField14, UserField15, UserField16;
	}

	public class CARDRECCardAccessInfoPermanentAccess
	{
		public int GAGNo;
		public int FAGNo;
	}

	public class CARDRECCardAccessInfoTemporaryAccess
	{
		public int GAGNo;
		public int FAGNo;
		public DateTime StartDay;
		public DateTime EndDay;
	}

	public class CARDRECCardAccessInfo
	{
		/// <summary>
		/// XmlElement on an array drops the wrapper: each entry becomes its own PermanentAccess or
		/// TemporaryAccess element directly inside CardAccessInfo.
		/// </summary>
		[XmlElement("PermanentAccess")]
		public CARDRECCardAccessInfoPermanentAccess[] PermanentAccess;
		[XmlElement("TemporaryAccess")]
		public CARDRECCardAccessInfoTemporaryAccess[] TemporaryAccess;
	}

	public enum ImageTypeImageFormat { jpeg }

	public class ImageType
	{
		/// <summary>
		/// Written as base64 text; a null array writes no element.
		/// </summary>
		[XmlElement(DataType = "base64Binary")]
		public byte[] imageBytes;
		public ImageTypeImageFormat imageFormat;
	}

	public class CARDREC
	{
		public CardID CardNumber;
		public CARDRECCardInfo CardInfo;
		public CARDRECCardholderInfo CardholderInfo;
		public CARDRECCardAccessInfo CardAccessInfo;
		/// <summary>
		/// Null class fields write no element, so only the parts a command fills reach GMS.
		/// </summary>
		public CARDRECTemporaryCards TemporaryCards;
		public CardID LinkedCard;
		public CardID ReplacedCard;
		/// <summary>
		/// These flags tell GMS which parts of the record changed; the signature command sets
		/// CardholderSignatureAdded together with CardholderSignature.
		/// </summary>
		public bool AccessLevelChanged;
		public bool CardholderDetailsChanged;
		public bool CardinfoChanged;
		public bool CardholderPhotoAdded;
		public ImageType CardholderPhoto;
		public bool CardholderSignatureAdded;
		public ImageType CardholderSignature;
	}

	public class PointLocation
	{
		public uint SiteID;
		public int PointID;
	}

	/// <summary>What an RTU point command asks for.</summary>
	public enum PointAction { Status, Reset, Isolate, Deisolate, Soak, UnSoak, Set, Clear, Access, Restore, Lock, Unlock }

	public class PointCommand
	{
		public PointLocation Location;
		public PointAction Action;
		/// <summary>
		/// Duration is always written; the status commands and the commands that take no duration
		/// set it to 0.
		/// </summary>
		public int Duration;
	}

	public class Input : PointCommand { }
	public class Output : PointCommand { }
	public class Reader : PointCommand { }

	public class Custom
	{
		public uint SiteID;
		public byte FunctionCode;
		/// <summary>Command bytes as hex, e.g. "0AFF".</summary>
		public string CommandData;
	}

	public class Logon
	{
		public string LoginName;
		public string Password;
		public bool DenyIfLogged;
	}

	public class Logout { }

	public class KeyHolder
	{
		public string KeyHolderID;
		public string Name;
		public string Position;
		public ushort StaffID;
	}

	public class Staff
	{
		public string StaffID;
		public string Name, Position, Street, City, State, ZIP, HomePhone, WorkPhone, MobilePhone, VerificationCode;
		/// <summary>
		/// Set only by WebToGms_DeleteStaffMemberCommand; every other staff command sends it as
		/// false.
		/// </summary>
		public bool DeleteWhereUsed;
	}

	public class SiteMode
	{
		public ushort SiteID;
		public byte AreaID;
	}

	public class GmsMetrics
	{
		public string Name;
		public string ID;
		public string Value;
	}

	public class SitemapShortcut
	{
		public ushort SiteID;
		public byte AreaID;
		public string ShortcutName;
	}

	public class NoActionEvent
	{
		public uint EventID;
	}

	public class SystemTask
	{
		public string TaskName;
	}

	public class SysTaskRunApplication
	{
		public string TaskName, ExePath;
		public string[] Args;
		public bool RunOnActiveServerOnly, DeleteAfterRun;
		public string SchedulingType;
		public byte Day, Month, Recurrent, StartFrom, DaysBitmask;
		public bool IncludeHoliday;
		public DateTime RunAt;
	}

	[XmlRoot("GmsToWebResponse")]
	public class GmsToWebResponse
	{
		public int OperatorID;
		public string Timestamp;
		/// <summary>The name of the result, e.g. "Success", "GeneralFailure", "NotEnoughPrivs".</summary>
		public string ResultCode;

		/// <summary>
		/// On reading, the element name picks the type: KeyHolderResult becomes a KeyHolder and
		/// StaffUsedInResult a Solrovia.GMS_API.Data.StaffUsedIn. The serializer skips an element
		/// not listed here, and Item stays null.
		/// </summary>
		[XmlElement("GmsMetricsResult", typeof(GmsToWebResponseGmsMetricsResult))]
		[XmlElement("SiteModeResult", typeof(GmsToWebResponseSiteModeResult))]
		[XmlElement("IDResult", typeof(GmsToWebResponseIDResult))]
		[XmlElement("PointStatusResult", typeof(GmsToWebResponsePointStatusResult))]
		[XmlElement("KeyHolderResult", typeof(KeyHolder))]
		[XmlElement("StaffUsedInResult", typeof(Solrovia.GMS_API.Data.StaffUsedIn))]
		public object Item;
	}

	public class GmsToWebResponseGmsMetricsResult
	{
		public string Value;
	}

	public class GmsToWebResponseSiteModeResult
	{
		public string Mode;
	}

	/// <summary>The id that an add gave (GAG, GRG, FAG, staff) or the operator index of a logon.</summary>
	public class GmsToWebResponseIDResult
	{
		public int ID;
	}

	public class GmsToWebResponsePointStatusResult
	{
		/// <summary>
		/// Read by member name; a name that ePointState or ePointAlarm lacks makes deserialization
		/// throw.
		/// </summary>
		public Solrovia.GMS_API.Data.OperationResults.ePointState State;
		public Solrovia.GMS_API.Data.OperationResults.ePointAlarm Alarm;
	}
}

/*
 * Holds the shared values of the access UI: layout numbers and colors for the time zone control,
 * fixed default times, menu bit flags, icon id ranges, limit key strings, plain string pieces, and
 * localized strings read through one ResourceManager. The static constructor creates that manager
 * once, before the first use of any static member, from the named assembly and resource base name.
 * Every localized property then looks its key up again on each read, so it follows the current UI
 * culture at that moment. Public const values are copied into callers at compile time, so changing
 * one means rebuilding every assembly that uses it.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Reflection;
using System.Resources;
using TelmeVan.Common;

namespace TelmeVan.Access.Common
{
    public static class Constant
    {
        #region Constants
        //Used by timezone control
        public const int Intervals = 6;  //time division factor, number of intervals per display hour (10 minutes)
        /// <summary>
        /// With six intervals an hour, each 10-minute interval is 24 / 6 = 4 pixels wide.
        /// </summary>
        public const int PixelsPerHour = 24; //hour interval width in pixels
        public const int HoursPerDay = 24;
        public const int LeftMargin = 12;
        public const int RightMargin = 12;
        public const int MinWidth = 12;
        /// <summary>
        /// The width adds up from the values above: 12 left margin + 24 hours × 24 pixels + 12
        /// right margin = 600.
        /// </summary>
        public const int DisplayWidth = 600;

        /// <summary>
        /// Vertical layout values, in pixels like the widths; DisplayHeight is given directly, not
        /// computed from the margins and interval sizes.
        /// </summary>
        public const int TopMargin = 35;
        public const int IntervalHeight = 17;
        public const int IntervalSpacing = 2;
        public const int FooterMargin = 6;
        public const int DisplayHeight = 143;
        public const int InBoundsWidth = 12;

        public const string HourFont = "Arial";

        /// <summary>
        /// Color is a struct, which C# does not allow as const, so the colors are static readonly
        /// and are set when the type initializes.
        /// </summary>
        public static readonly Color BackGround = Color.WhiteSmoke;
        public static readonly Color HourColor = Color.RoyalBlue;
        public static readonly Color IntervalColor = Color.FromArgb(129, 209, 239);
        public static readonly Color DisabledIntervalColor = Color.FromArgb(255, 108, 108);
        public static readonly Color SelectColor = Color.SlateBlue;
        public static readonly Color TicColor = Color.DimGray;


        /// <summary>
        /// Each default time is parsed once, during type initialization, by DateTime.Parse with the
        /// current culture; all five strings share the same calendar day, so comparing the results
        /// compares only the time of day.
        /// </summary>
        private const string DefaultStartTime = "02/06/2006 08:00 AM";
        public static readonly DateTime DefaultStartTimeDateTime = DateTime.Parse(DefaultStartTime);
        private const string DefaultEndTime = "02/06/2006 05:00 PM";
        public static readonly DateTime DefaultEndTimeDateTime = DateTime.Parse(DefaultEndTime);
        private const string DefaultNoTime = "02/06/2006 12:00 PM";
        public static readonly DateTime DefaultNoTimeDateTime = DateTime.Parse(DefaultNoTime);
        /// <summary>
        /// 12:00 AM parses to midnight at the start of the day, before the default start time,
        /// while ValidMaxEndTime is the last minute of the same day, 11:59 PM.
        /// </summary>
        private const string InvalidEndTime = "02/06/2006 12:00 AM";
        public static readonly DateTime InvalidEndTimeDateTime = DateTime.Parse(InvalidEndTime);

        /// <summary>
        /// Unlike the other four time strings, this one is public, so callers can use the text as
        /// well as the parsed value.
        /// </summary>
        public const string ValidMaxEndTime = "02/06/2006 11:59 PM";
        public static readonly DateTime ValidMaxEndTimeDateTime = DateTime.Parse(ValidMaxEndTime);

        #region static constants
        /// <summary>
        /// Numbering starts at 1, so default(DataChangedEnum), which is 0, is not one of the named
        /// members.
        /// </summary>
        public enum DataChangedEnum
        {
            Updated = 1,
            Deleted = 2,
            Unchanged = 3,
            ComponentDeleted = 4
        }
        #endregion static constants


        /// <summary>
        /// Icon ids are kept as strings; both values fall inside the system-defined range 0 to 196
        /// below.
        /// </summary>
        public const string folderIcon = "166";
        //ID of X image for notifying users of invalid settings
        public const string XIcon = "180";

        /// <summary>
        /// The three ranges do not overlap: system 0 to 196, user 200 to 499, extended system 500
        /// to 532, leaving 197 to 199 in none of them.
        /// </summary>
        public const int SysDefinedIconStart = 0;
        public const int SysDefinedIconEnd = 196;

        public const int SysDefinedIconExtStart = 500;
        public const int SysDefinedIconExtEnd = 532;

        public const int UsrDefinedIconStart = 200;
        public const int UsrDefinedIconEnd = 499;

        /// <summary>
        /// Each flag is a single bit, so a menu mask combines several with bitwise OR and tests one
        /// with AND; for example MenuEdit | MenuDelete = 6, and 6 &amp; MenuDelete is nonzero while
        /// 6 &amp; MenuAdd is 0.
        /// </summary>
        public const int MenuNone = 0;
        public const int MenuAdd = 1;
        public const int MenuEdit = 2;
        public const int MenuDelete = 4;
        public const int MenuDownload = 8;
        public const int MenuFirmware = 16;
        public const int MenuDeleteDoorElevator = 32;
        public const int MenuStatistics = 64;
        public const int MenuRefresh = 128;
        public const int MenuPolling = 256;
        public const int MenuDiagnostics = 512;

        /// <summary>
        /// MenuAction has the same value, 1, as MenuAdd, but is a separate field.
        /// </summary>
        public const int MenuAction = 1;

        /// <summary>
        /// Menu flags of a channel's controller list (SCPCollection.MenuMask). The add-panel entry
        /// is the Add flag that the tree reads; the others take the next free bits.
        /// </summary>
        public const int MenuChannelNodeAddChild = 1024;
        /// <summary>
        /// Because this entry reuses bit 1, a mask of 1024 | 1 = 1025 tests true for
        /// MenuChannelNodeAddChild and for MenuAdd at once.
        /// </summary>
        public const int MenuChannelNodeAddChildSCP = MenuAdd;
        public const int MenuChannelNodeReportStatus = 2048;
        public const int MenuControllerNodePingController = 4096;

        /// <summary>Control point commands, as ControlPointCommands numbers them.</summary>
        public const short ControlPointCommandOff = (short)ControlPointCommands.Off;
        /// <summary>
        /// Each of these is a compile-time copy of its enum value cast to short, so if a
        /// ControlPointCommands member is renumbered, other assemblies see the new value only after
        /// they are rebuilt.
        /// </summary>
        public const short ControlPointCommandOn = (short)ControlPointCommands.On;
        public const short ControlPointCommandPulse = (short)ControlPointCommands.SinglePulse;
        public const short ControlPointCommandRepeat = (short)ControlPointCommands.RepeatingPulse;

        /// <summary>
        /// Point types of Lookup.GetAvailablePoints: inputs 0, relays (outputs) 1, readers 2.
        /// </summary>
        public enum AvailableResourceType
        {
            /// <summary>
            /// The numbers are set explicitly, so reordering the members does not change the values
            /// passed to the lookup.
            /// </summary>
            Input = 0,
            Relay = 1,
            Reader = 2
        }

        /// <summary>The point type that a control point's output is chosen from.</summary>
        public const int LookupControlPoint = (int)AvailableResourceType.Relay;

        /// <summary>Namespace id of a controller node.</summary>
        public const short ScpNamespaceId = TelmeVan.Premisys.NameSpace.TelmeVan_AccessUI_SCP;

        /// <summary>SCP types of the TelmeVan internal board (TEL) and the Rack Armor panel.</summary>
        public const int amazonSCP = (int)ScpType.TEL;
        /// <summary>
        /// Both SCP type values are cast to int, so they can be compared directly with integer type
        /// codes.
        /// </summary>
        public const int RackArmorSCP = (int)ScpType.RACK_ARMOR;

        /// <summary>A map icon's position or size that the database leaves empty.</summary>
        public const int UndefinedPointValue = -1;
        #endregion  //Constants

        #region tbl_MaxNoByteComponents
        /// <summary>
        /// These are key strings, not counts, and the text often differs from the field name:
        /// MaxACRs holds "ACR_PER_SCP" and MaxSCPs holds "SCPS". When tracing a lookup, search for
        /// the string, not the field name.
        /// </summary>
        public const string MaxChannels = @"Channels";

        public const string MaxAccessLevels = @"ALVL_STD";
        public const string MaxAccessLevelsExtd = @"ALVL_EXTD";
        public const string MaxACRs = @"ACR_PER_SCP";
        public const string MaxCameras = "Cameras";
        public const string MaxControlPoints = @"ControlPoints";
        public const string MaxCPGs = @"CPG";
        public const string MaxIcons = @"Icons";
        public const string MaxInputs = @"Inputs";
        public const string MaxMaps = @"Maps";
        public const string MaxMapIcons = @"MapIcons";
        public const string MaxMercuryTriggers = @"MercuryTriggers";
        public const string MaxSCPProcedures = @"SCPProcedures";
        public const string MaxMercuryActions = @"MercuryActions";
        public const string MaxSCPActionGroups = @"SCPActionGroups";
        public const string MaxSCPActionGroupActions = @"SCPActionGroupActions";
        public const string MaxMonitorPoints = @"MonitorPoints";
        public const string MaxMPGs = @"MPG";
        public const string MaxOutputs = @"Outputs";
        public const string MaxReaders = @"Readers";
        public const string MaxSCPs = @"SCPS";
        public const string MaxSIOs = @"SIO_PER_SCP";
        public const string MaxSITEs = @"SITES";
        public const string MaxSiteTriggers = @"SiteTriggers";
        public const string MaxTimeZones = @"TIMEZONE";
        public const string MaxIntervals = @"TZINT";
        public const string MaxCardFormats = @"CFMT";
        public const string MaxElevatorAccessLevels = @"ELALVL";
        public const string MaxNVRs = @"NVRS";
        public const string MaxUserLevels = @"ULVL";
        public const string MaxVGrids = @"VideoGrids";
        public const string MaxAlarmAckInstructions = @"AlarmAckInstructions";
        public const string MaxAlarmAckPriority = @"AlarmAckPriority";
        public const string MaxAlarmAckResponses = @"AlarmAckResponses";
        public const string MaxAlarmAckTriggers = @"AlarmAckTriggers";
        public const string MaxAccessGroups = @"AccessGroups";
        public const string MaxPhotoRecallConfigurations = @"PhotoRecallConfigurations";

        public const string MaxRalvariaPerChannel = @"RalvariaControllersPerChannel";
        public const string MaxRalvariaReaders = @"MaxRalvariaReaders";
        public const string MaxNdeLocks = @"MaxNdeLocks";
        public const string MaxShort = @"MaxShort";
        public const string MaxGatewayLinks = "MaxGatewayLinks";
        #endregion

        #region string constants
        public const string Space = @" ";
        /// <summary>
        /// Comma carries a trailing space, so "A" + Comma + "B" gives "A, B".
        /// </summary>
        public const string Comma = @", ";
        /// <summary>
        /// NewLine is a bare line feed, unlike the Environment.NewLine that ExceptionFailValidation
        /// inserts.
        /// </summary>
        public const string NewLine = "\n";
        public const string DoubleNewLine = "\n\n";
        /// <summary>
        /// An id is wrapped as IDStart + id + IDEnd, so 42 gives "(ID: 42)".
        /// </summary>
        public const string IDStart = @"(ID: ";
        public const string IDEnd = @")";

        public const string SioReader = "rdr";
        public const string SioInput = "in";
        public const string SioOutput = "out";

        public const string At = "@";
        /// <summary>
        /// This message is a fixed string and is not read from the resources, so it does not change
        /// with the UI culture.
        /// </summary>
        public const string ActionsDialogNotImplementedForThisObject = "ActionsDialog not implemented for this object.";

        public const string CaptureTypePanelName = @"_CaptureTypePanel";
        public const string CaptureDevicePanelName = @"_CaptureDevicePanel";

        #endregion
        

        #region localizable string constants

        /// <summary>
        /// If the assembly or resource set cannot be loaded here, the exception surfaces as a
        /// TypeInitializationException, and every later use of Constant fails the same way,
        /// including the plain const-free static fields.
        /// </summary>
        [SuppressMessage("Microsoft.Maintainability", "CA1502")]
        static Constant()
        {
            // Assembly.Load receives the assembly's simple name, and the base name must match the
            // name of the embedded resources inside that assembly.
            Manager = new ResourceManager(AccessResFile, Assembly.Load(AccessResAssembly));
        }

        public const string AccessResFile = @"TelmeVan.Access.Common.ResUI";
        public const string AccessResAssembly = @"TelmeVan.Access.Common";

        /// <summary>
        /// Assigned only by the static constructor, which runs before any localized property can
        /// read it.
        /// </summary>
        private static readonly ResourceManager Manager;

        /// <summary>
        /// Each localized property calls GetString on every read, with no caching here; a key
        /// missing from the resource set returns null, not an exception.
        /// </summary>
        public static string ActionComputer =>
            Manager.GetString(@"ActionComputer");

        public static string ActionPanel =>
            Manager.GetString(@"ActionPanel");

        public static string DataChanged =>
            Manager.GetString(@"DataChanged");

        public static string DataChangeTitle =>
            Manager.GetString(@"DataChangeTitle");

        public static string DataDeleted =>
            Manager.GetString(@"DataDeleted");

        public static string ComponentDataDeleted =>
            Manager.GetString(@"ComponentDataDeleted");

        public static string DataRefreshBeforeAdd =>
            Manager.GetString(@"DataRefreshBeforeAdd");


        //-----------------------------------------------------------
        // LABELS
        //-----------------------------------------------------------


        public static string LabelDescription =>
            Manager.GetString(@"LabelDescription");


        public static string LabelSource =>
            Manager.GetString(@"LabelSource");

        /// <summary>
        /// The key "Description_for_" differs from the property name Description.
        /// </summary>
        public static string Description =>
            Manager.GetString(@"Description_for_");

        //-----------------------------------------------------------
        // COMMANDS
        //-----------------------------------------------------------

        public static string CmdFailed =>
            Manager.GetString(@"CmdFailed");


        public static string CmdResult =>
            Manager.GetString(@"CmdResult");


        public static string CmdSuccess =>
            Manager.GetString(@"CmdSuccess");


        public static string CmdError =>
            Manager.GetString(@"CmdError");

        //-----------------------------------------------------------
        // MENUS
        //-----------------------------------------------------------

        public static string MenuEditLabel =>
            Manager.GetString(@"MenuEdit");


        /// <summary>
        /// The menu label properties end in Label because the int flags above already use the names
        /// MenuEdit, MenuRefresh, MenuDelete and MenuAdd; the resource keys drop that suffix.
        /// </summary>
        public static string MenuRefreshLabel =>
            Manager.GetString(@"MenuRefresh");


        public static string MenuActionLabel =>
            Manager.GetString(@"MenuAction");


        public static string MenuDeleteLabel =>
            Manager.GetString(@"MenuDelete");


        public static string MenuAddLabel =>
            Manager.GetString(@"MenuAdd");

        public static string MenuAddGroupLabel =>
            Manager.GetString(@"MenuAddGroup");


        public static string MenuOptionLabel =>
            Manager.GetString(@"MenuOption");


        public static string MenuDownLabel =>
            Manager.GetString(@"MenuDown");


        public static string MenuFirmLabel =>
            Manager.GetString(@"MenuFirm");


        public static string MenuEnableLabel =>
            Manager.GetString(@"MenuEnable");


        //-----------------------------------------------------------
        // MESSAGES
        //-----------------------------------------------------------


        public static string PromptDeleteDialog =>
            Manager.GetString(@"PromptDeleteDialog");


        public static string PromptDeleteHeader =>
            Manager.GetString(@"PromptDeleteHeader");


        //-----------------------------------------------------------
        // MISC STRINGS
        //-----------------------------------------------------------


        public static string LabelAM =>
            Manager.GetString(@"LabelAM");


        public static string LabelPM =>
            Manager.GetString(@"LabelPM");


        //-----------------------------------------------------------
        // MISC STRINGS
        //-----------------------------------------------------------
        public static string AddFail =>
            Manager.GetString(@"AddFail");


        /// <summary>
        /// GetObject returns an untyped object, so callers must cast it to the type stored under
        /// key "0".
        /// </summary>
        public static object DefaultIcon =>
            Manager.GetObject(@"0");


        /// <summary>
        /// CollectionProperties places this text after the collection name, with a space between
        /// them, to build its window title.
        /// </summary>
        public static string Properties =>
            Manager.GetString(@"Properties");

        //-----------------------------------------------------------
        //File Dialog Box strings
        //-----------------------------------------------------------
        public static string OpenFileDialogFirmware =>
            Manager.GetString(@"OpenFileDialogFirmware");
        #endregion


        //-----------------------------------------------------------
        // MISC STRINGS
        //-----------------------------------------------------------

        public static string CardActionsAllCards =>
            Manager.GetString(@"CardActionAllCards");


        /// <summary>
        /// Several keys here do not match their property names: the MPM properties read keys that
        /// spell out MonitorPointMask, and CardActionsAllCards reads the key CardActionAllCards.
        /// </summary>
        public static string MPMTabLabel =>
            Manager.GetString(@"MonitorPointMaskTabLabel");


        public static string MPMComboLabel =>
            Manager.GetString(@"MonitorPointMaskComboLabel");


        public static string MPMUserControlLabel =>
            Manager.GetString(@"MonitorPointMaskUserControlLabel");


        public static string AccessControlReaderComboLabel =>
            Manager.GetString(@"AccessControlReaderComboLabel");


        public static string ACRForcedOpenMaskTabLabel =>
            Manager.GetString(@"ACRForcedOpenMaskTabLabel");


        public static string ACRForcedOpenMaskUserControlLabel =>
            Manager.GetString(@"ACRForcedOpenMaskUserControlLabel");


        public static string ACRHeldOpenMaskTabLabel =>
            Manager.GetString(@"ACRHeldOpenMaskTabLabel");


        public static string ACRHeldOpenMaskUserControlLabel =>
            Manager.GetString(@"ACRHeldOpenMaskUserControlLabel");


        public static string ActionCommandProcedureTabLabel =>
            Manager.GetString(@"ActionCommandProcedureTabLabel");


        public static string ActionCommandProcedureLabel =>
            Manager.GetString(@"ActionCommandProcedureLabel");


        public static string ActionCommandProcedureUserControlLabel =>
            Manager.GetString(@"ActionCommandProcedureUserControlLabel");


        public static string ActionCommandTimeZoneTabLabel =>
            Manager.GetString(@"ActionCommandTimeZoneTabLabel");


        public static string ActionCommandTimeZoneLabel =>
            Manager.GetString(@"ActionCommandTimeZoneLabel");


        public static string ActionCommandTimeZoneUserControlLabel =>
            Manager.GetString(@"ActionCommandTimeZoneUserControlLabel");


        public static string ActionCommandReaderLEDModeTabLabel =>
            Manager.GetString(@"ActionCommandReaderLEDModeTabLabel");


        public static string ActionCommandReaderLEDModeUserControlLabel =>
            Manager.GetString(@"ActionCommandReaderLEDModeUserControlLabel");


        public static string ActionCommandACRModeTabLabel =>
            Manager.GetString(@"ActionCommandACRModeTabLabel");


        public static string ActionCommandACRModeUserControlLabel =>
            Manager.GetString(@"ActionCommandACRModeUserControlLabel");


        /// <summary>
        /// The Exception* property names add a prefix that the keys leave out, so
        /// ExceptionFailAccessBoCreate reads the key FailAccessBoCreate.
        /// </summary>
        public static string ExceptionFailAccessBoCreate =>
            Manager.GetString(@"FailAccessBoCreate");


        public static string ExceptionFailAccessBoRead =>
            Manager.GetString(@"FailAccessBoRead");


        public static string ExceptionFailAccessBoUpdate =>
            Manager.GetString(@"FailAccessBoUpdate");


        public static string ExceptionFailAccessBoDelete =>
            Manager.GetString(@"FailAccessBoDelete");


        public static string ExceptionFailAccessBoCollectionAddChild =>
            Manager.GetString(@"FailAccessBoCollectionAddChild");


        /// <summary>
        /// CollectionProperties wraps load and save failures in AccessUIException with these two
        /// messages.
        /// </summary>
        public static string ExceptionFailAccessBoPropertyLoad =>
            Manager.GetString(@"FailAccessBoPropertyLoad");


        public static string ExceptionFailAccessBoPropertySave =>
            Manager.GetString(@"FailAccessBoPropertySave");


        public static string ExceptionFailUIProcessing =>
            Manager.GetString(@"FailUIProcessing");


        /// <summary>
        /// The resource text gets Environment.NewLine in both {0} and {1}; a text that used {2} or
        /// a higher placeholder would make string.Format throw FormatException.
        /// </summary>
        public static string ExceptionFailValidation =>
            string.Format(Manager.GetString(@"FailValidation"), Environment.NewLine, Environment.NewLine);


        public static string ExceptionFailFirmwareDialogLoad =>
            Manager.GetString(@"FailFirmwareDialogLoad");


        public static string ExceptionFailAccessBoActionLoad =>
            Manager.GetString(@"FailAccessBoActionLoad");


        /// <summary>
        /// The Header* strings are read the same way as the messages above, one key per property.
        /// </summary>
        public static string HeaderDataCorruptionError =>
            Manager.GetString(@"HeaderDataCorruptionError");


        public static string HeaderSaveError =>
            Manager.GetString(@"HeaderSaveError");


        public static string HeaderLoadError =>
            Manager.GetString(@"HeaderLoadError");


        public static string HeaderProcessingError =>
            Manager.GetString(@"HeaderProcessingError");


        public static string HeaderValidationError =>
            Manager.GetString(@"HeaderValidationError");


        public static string HeaderInvalidSelection =>
            Manager.GetString(@"HeaderInvalidSelection");


        public static string HWConfigAccessLevelEalSelectError =>
            Manager.GetString(@"HWConfigAccessLevelEalSelectError");


        public static string HeaderFirmware =>
            Manager.GetString(@"HeaderFirmware");


        public static string FirmwareAreYouSure =>
            Manager.GetString(@"FirmwareAreYouSure");


        public static string FirmwareDownloadInProgressClose =>
            Manager.GetString(@"FirmwareDownloadInProgressClose");


        public static string FirmwareDownloadComplete =>
            Manager.GetString(@"FirmwareDownloadComplete");


        public static string FirmwareDownloadFailure =>
            Manager.GetString(@"FirmwareDownloadFailure");

    }
}

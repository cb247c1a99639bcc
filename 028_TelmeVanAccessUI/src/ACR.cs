/*
 * Keeps the configuration of one access control reader and moves it between object fields and the
 * system database. The constructors fill the fields from a link node, a collection parent or
 * values already loaded elsewhere. Read then loads the row through ID_ACRRead, Create and Update
 * send the fields to their stored procedures, and Delete removes the row. Identifier fields use -1
 * for none, and the two flag fields are 16-bit bit sets stored as signed smallint through
 * ConvertToDatabaseInt16 and ConvertFromDatabaseInt16. Update and Delete also maintain the panel's
 * access-area links, and Delete drops any panel card format that no reader on the panel still
 * flags. Every database method reports failures through AppContext.One.ExHandler and rethrows only
 * when Handle returns true.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Access.Common;
using TelmeVan.Premisys;
using TelmeVan.Extensions;
using TelmeVan.AccessUI.OtherDialogs;

namespace TelmeVan.AccessUI
{
  /// <summary>
  /// Abstract base for reader objects; subclasses supply the properties dialog and the naming from
  /// an I/O board. Field values stay in memory until Create or Update writes them, and Read
  /// overwrites them only when the database returns a row for the current ACR and panel IDs.
  /// </summary>
  public abstract class ACR : AccessBO
  {
  #region Constant
    /// <summary>
    /// Starting values for the timing fields below; a template in SetDefault or a database row in
    /// Read replaces them. DEFAULT_ADA_DELAY seeds the ADA hold-open time. The anti-passback delay
    /// field has no initializer and starts at its implicit 0, the same value as
    /// DEFAULT_ANTI_PASSBACK_DELAY.
    /// </summary>
    public const int DEFAULT_STRIKE_MIN = 1;
    public const int DEFAULT_STRIKE_MAX = 10;
    public const int DEFAULT_PREALARM = 5;
    public const int DEFAULT_HELD_OPEN = 7;
    public const int DEFAULT_ADA_TIME  = 15;
    public const int DEFAULT_ADA_DELAY = 15;
    public const int DEFAULT_ANTI_PASSBACK_DELAY = 0;

    /// <summary>
    /// One bit per card format slot: bits 0 to 7 are the eight cardholder formats and bits 8 to 15
    /// the eight asset formats, so a reader's card data flag is an OR of these values that fits in
    /// 16 bits. For example CardholderFormat1 | AssetFormat2 = 0x0001 | 0x0200 = 0x0201.
    /// LoadCardDataMasks puts them into arrays indexed by a format's panel index, with slot n at
    /// index n - 1.
    /// </summary>
    [Flags]
    public enum CardFormatMask
    {
      FormatNone          = 0,
      CardholderFormat1   = 0x00000001,
      CardholderFormat2   = 0x00000002,
      CardholderFormat3   = 0x00000004,
      CardholderFormat4   = 0x00000008,
      CardholderFormat5   = 0x00000010,
      CardholderFormat6   = 0x00000020,
      CardholderFormat7   = 0x00000040,
      CardholderFormat8   = 0x00000080,
      AssetFormat1        = 0x00000100,
      AssetFormat2        = 0x00000200,
      AssetFormat3        = 0x00000400,
      AssetFormat4        = 0x00000800,
      AssetFormat5        = 0x00001000,
      AssetFormat6        = 0x00002000,
      AssetFormat7        = 0x00004000,
      AssetFormat8        = 0x00008000
    }

    /// <summary>
    /// Each value is 0xFFFF with the bit of the matching CardFormatMask member cleared, so ANDing a
    /// flag with it removes that one format and keeps the other fifteen bits; e.g. 0x0201 &amp;
    /// AssetFormat2 (0xFDFF) = 0x0001. Every value is above 0x7FFF, so a flag built with these
    /// masks needs ConvertToDatabaseInt16 before it goes into a smallint column.
    /// </summary>
    [Flags]
    public enum CardFormatCancelMask
    {
      CardholderFormat1   = 0x0000FFFE,
      CardholderFormat2   = 0x0000FFFD,
      CardholderFormat3   = 0x0000FFFB,
      CardholderFormat4   = 0x0000FFF7,
      CardholderFormat5   = 0x0000FFEF,
      CardholderFormat6   = 0x0000FFDF,
      CardholderFormat7   = 0x0000FFBF,
      CardholderFormat8   = 0x0000FF7F,
      AssetFormat1        = 0x0000FEFF,
      AssetFormat2        = 0x0000FDFF,
      AssetFormat3        = 0x0000FBFF,
      AssetFormat4        = 0x0000F7FF,
      AssetFormat5        = 0x0000EFFF,
      AssetFormat6        = 0x0000DFFF,
      AssetFormat7        = 0x0000BFFF,
      AssetFormat8        = 0x00007FFF
    }
  #endregion

  #region Variables
    /// <summary>
    /// Identifier fields start at -1, meaning not assigned; Update tests the anti-passback area IDs
    /// against -1 before linking them to the panel. _ScpId and _AcrId together select the row in
    /// Read and Update.
    /// </summary>
    private int _ScpId = -1;
    private int _AcrId = -1;
    private int _ReaderConfigurationId;
    private int _PairedAcrId = -1;
    private int _ReaderId = -1;
    private int _StrikeOutputId = -1;
    protected int _StrikeMinimumTime = DEFAULT_STRIKE_MIN;
    protected int _StrikeMaximumTime = DEFAULT_STRIKE_MAX;
    protected int _StrikeModeId = (int)StrikeModes.Normal;
    private int _DoorInputId = -1;
    private int _DoorHoldOpenTime = DEFAULT_HELD_OPEN;
    private int _Rex0InputId = -1;
    private int _Rex1InputId = -1;
    private int _AlternateReaderId = -1;
    private int _AlternateReaderConfigurationId;
    /// <summary>
    /// Held unsigned, 0 to 65535, as an OR of CardFormatMask bits; it is converted to the signed
    /// smallint form only when written to or read from the database.
    /// </summary>
    private int _CardDataFormatFlag;
    private int _AntiPassbackModeId;
    private int _AntiPassbackAreaInId = -1;
    private int _AntiPassbackAreaToId = -1;
    /// <summary>
    /// Also a 16-bit flag set, converted with the same Int16 helpers as the card data flag on every
    /// read and write.
    /// </summary>
    private int _AcrControlFlags = (int)ACRControlFlags.Registered;
    private int _OfflineModeId = (int)Objects.AcrMode.Locked;
    private int _DefaultModeId = (int)Objects.AcrMode.Controlled;
    private int _LedModeId = (int)API.Enums.LedMode.Active;
    private int _PreHeldOpenAlarm = DEFAULT_PREALARM;
    private int _AdaDoorStrikeTime = DEFAULT_ADA_TIME;
    private int _AdaDoorHoldOpenTime = DEFAULT_ADA_DELAY;
    private int _AntiPassbackDelay;
    /// <summary>
    /// Both REX time zone masks start at -1 and are sent through SqlParamHelper.SetInt like the
    /// identifier fields.
    /// </summary>
    private int _RexTimeZoneMask = -1;
    private int _RexTimeZoneMaskLast = -1;
    private int _ExtFeatureType;
    /// <summary>
    /// -1 means no icon has been set, in which case StateIcon falls back to base.DefaultIcon.
    /// </summary>
    private int _StateIcon = -1;
  #endregion

    /// <summary>
    /// Starts true for every construction path; only Create clears it, and it does so before the
    /// insert, so it stays false even when the insert then fails.
    /// </summary>
    protected bool isEditMode = true;

  #region Constructor
    public ACR() : base() { }
    /// <summary>
    /// The node's own Id becomes the ACR ID and its grandparent node's Id the panel ID, so the node
    /// must sit two levels below the panel node; Read then loads the row for that pair right away.
    /// </summary>
    public ACR(LinkNode linkNode)
      : base(linkNode)
    {
      this._AcrId = linkNode.Id;
      this._ScpId = linkNode.Parent.Parent.Id;
      this.Read();
    }
    /// <summary>
    /// The parent must be an ACRCollection, whose ScpId supplies the panel; any other parent makes
    /// the cast throw InvalidCastException. Only for a DoorCollection parent are the namespace and
    /// the template defaults set, and they are set before ReadCreateIfAbsent runs, so those values
    /// are already in the fields at that point.
    /// </summary>
    public ACR(int databaseId, int mercuryIndex, object parent)
      : base(databaseId, parent)
    {
      this._AcrId = databaseId;
      this._ScpId = ((ACRCollection)this.Parent).ScpId;
      this.MercuryIndex = mercuryIndex;
      if (parent is DoorCollection)
      {
        this.NameSpaceID = Namespaces.ACCESS_CONTROL_READER;
        SetDefault();
      }
      this.ReadCreateIfAbsent();
    }
    /// <summary>
    /// Starts with panel ID -1 before ReadCreateIfAbsent runs; the ScpId property can set the panel
    /// afterwards.
    /// </summary>
    public ACR(int databaseId, object parent)
      : base(databaseId, parent)
    {
      this._AcrId = databaseId;
      this._ScpId = -1;
      this.ReadCreateIfAbsent();
    }
    /// <summary>
    /// Constructor is used to initiate the object from the database.
    /// </summary>
    /// <param name="databaseId"> ACR_ID.</param>
    /// <param name="scpId">SCP_ID.</param>
    /// <param name="mercuryIndex"></param>
    /// <param name="readerConfigurationId"></param>
    /// <param name="pairedAcrId"></param>
    /// <param name="readerSioId"></param>
    /// <param name="readerId"></param>
    /// <param name="strikeSioId"></param>
    /// <param name="strikeOutputId"></param>
    /// <param name="strikeMinimumTime"></param>
    /// <param name="strikeMaximumTime"></param>
    /// <param name="strikeModeId"></param>
    /// <param name="doorSioId"></param>
    /// <param name="doorInputId"></param>
    /// <param name="doorHoldOpenTime"></param>
    /// <param name="rex0SioId"></param>
    /// <param name="rex0InputId"></param>
    /// <param name="rex1SioId"></param>
    /// <param name="rex1InputId"></param>
    /// <param name="alternateReaderSioId"></param>
    /// <param name="alternateReaderId"></param>
    /// <param name="alternateReaderConfigurationId"></param>
    /// <param name="cardDataFormatFlag"></param>
    /// <param name="antiPassbackModeId"></param>
    /// <param name="antiPassbackAreaInId"></param>
    /// <param name="antiPassbackAreaToId"></param>
    /// <param name="acrControlFlags"></param>
    /// <param name="offlineModeId"></param>
    /// <param name="defaultModeId"></param>
    /// <param name="ledModeId"></param>
    /// <param name="preHeldOpenAlarm"></param>
    /// <param name="antiPassbackDelay"></param>
    /// <param name="adaDoorStrikeTime"></param>
    /// <param name="adaDoorHoldOpenTime"></param>
    /// <param name="rexTimeZoneMask"></param>
    /// <param name="rexTimeZoneMaskLast"></param>
    /// <param name="readerFlags"></param>
    /// <param name="parent"></param>
    public ACR(int databaseId, int scpId, int mercuryIndex, int readerConfigurationId, int pairedAcrId, 
               int readerSioId, int readerId, int strikeSioId, int strikeOutputId, int strikeMinimumTime,
               int strikeMaximumTime, int strikeModeId, int doorSioId, int doorInputId, int doorHoldOpenTime,
               int rex0SioId, int rex0InputId, int rex1SioId, int rex1InputId, int alternateReaderSioId, 
               int alternateReaderId, int alternateReaderConfigurationId, int cardDataFormatFlag, 
               int antiPassbackModeId, int antiPassbackAreaInId, int antiPassbackAreaToId, int acrControlFlags,
               int offlineModeId, int defaultModeId, int ledModeId, int preHeldOpenAlarm, int antiPassbackDelay, 
               int adaDoorStrikeTime, int adaDoorHoldOpenTime, int rexTimeZoneMask, int rexTimeZoneMaskLast,
               int readerFlags, object parent)
      : base(databaseId, parent)
    {
      // Fills the fields from values already loaded elsewhere, so no ID_ACRRead query runs here:
      // only base.Read is called at the end. The SIO ID arguments are accepted but not stored,
      // because the object keeps no SIO fields and Create and Update always send -1 for them.
      this._AcrId = databaseId;
      this._ScpId = scpId;
      this.MercuryIndex = mercuryIndex;
      this._ReaderConfigurationId = readerConfigurationId;
      this._PairedAcrId = pairedAcrId;
      this._ReaderId = readerId;
      this._StrikeOutputId = strikeOutputId;
      this._StrikeMinimumTime = strikeMinimumTime;
      this._StrikeMaximumTime = strikeMaximumTime;
      this._StrikeModeId = strikeModeId;
      this._DoorInputId = doorInputId;
      this._DoorHoldOpenTime = doorHoldOpenTime;
      this._Rex0InputId = rex0InputId;
      this._Rex1InputId = rex1InputId;
      this._AlternateReaderId = alternateReaderId;
      this._AlternateReaderConfigurationId = alternateReaderConfigurationId;
      // The caller passes the column's signed value; Convert.ToInt16 throws OverflowException for
      // anything outside -32768 to 32767. For example a stored -512 becomes 511 ^ 0xFFFF = 0xFE00
      // = 65024.
      this._CardDataFormatFlag = ConvertFromDatabaseInt16(Convert.ToInt16(cardDataFormatFlag));
      this._AntiPassbackModeId = antiPassbackModeId;
      this._AntiPassbackAreaInId = antiPassbackAreaInId;
      this._AntiPassbackAreaToId = antiPassbackAreaToId;
      this._AcrControlFlags = acrControlFlags;
      this._OfflineModeId = offlineModeId;
      this._DefaultModeId = defaultModeId;
      this._LedModeId = ledModeId;
      this._PreHeldOpenAlarm = preHeldOpenAlarm;
      this._AntiPassbackDelay = antiPassbackDelay;
      this._AdaDoorStrikeTime = adaDoorStrikeTime;
      this._AdaDoorHoldOpenTime = adaDoorHoldOpenTime;
      this._RexTimeZoneMask = rexTimeZoneMask;
      this._RexTimeZoneMaskLast = rexTimeZoneMaskLast;
      // Taken as given, without the Int16 conversion used for the two flag fields above.
      this.ReaderFlags  =readerFlags;
      base.Read();
    }
  #endregion

  #region Property

    public int  ScpId
    {
      get { return this._ScpId; }
      set { this._ScpId = value; }
    }

    public int AcrId
    {
      get { return this._AcrId; }
      set { this._AcrId = value; }
    }

    public int ReaderConfigurationId
    {
      get { return this._ReaderConfigurationId; }
      set { this._ReaderConfigurationId = value; }
    }

    public int PairedAcrId
    {
      get { return this._PairedAcrId; }
      set { this._PairedAcrId = value; }
    }

    public int ReaderId
    {
      get { return this._ReaderId; }
      set { this._ReaderId = value; }
    }

    public int StrikeOutputId
    {
      get { return this._StrikeOutputId;  }
      set{ this._StrikeOutputId =  value;}
    }

    public int StrikeMinimumTime
    {
      get { return this._StrikeMinimumTime; }
      set { this._StrikeMinimumTime = value; }
    }

    public int StrikeMaximumTime
    {
      get { return this._StrikeMaximumTime; }
      set { this._StrikeMaximumTime = value; }
    }

    public int StrikeModeId
    {
      get { return this._StrikeModeId; }
      set { this._StrikeModeId = value; }
    }

    /// <summary>
    /// Auto-properties with no backing field; Read and SetDefault fill them, and only Update sends
    /// them to the database, Create does not.
    /// </summary>
    public int StrikeFollowerPulse
    {
      get; set;
    }

    public int StrikeFollowerDelay
    {
      get; set;
    }
    
    public int DoorInputId
    {
      get { return this._DoorInputId;  }
      set{ this._DoorInputId =  value;}
    }

    public int DoorHoldOpenTime
    {
      get{ return this._DoorHoldOpenTime; }
      set{ this._DoorHoldOpenTime = value; }
    }

    public int Rex0InputId
    {
      get { return this._Rex0InputId; }
      set{ this._Rex0InputId =  value; }
    }

    public int Rex1InputId
    {
      get { return this._Rex1InputId; }
      set { this._Rex1InputId = value; }
    }

    public int AlternateReaderId
    {
      get { return this._AlternateReaderId; }
      set { this._AlternateReaderId = value; }
    }

    public int AlternateReaderConfigurationId
    {
      get { return this._AlternateReaderConfigurationId; }
      set { this._AlternateReaderConfigurationId = value; }
    }

    public int CardDataFormatFlag
    {
      get { return this._CardDataFormatFlag; }
      set { this._CardDataFormatFlag = value; }
    }

    public int AntiPassbackModeId
    {
      get { return this._AntiPassbackModeId; }
      set { this._AntiPassbackModeId = value; }
    }

    public int AntiPassbackAreaInId
    {
      get { return this._AntiPassbackAreaInId; }
      set { this._AntiPassbackAreaInId = value; }
    }

    public int AntiPassbackAreaToId
    {
      get { return this._AntiPassbackAreaToId; }
      set { this._AntiPassbackAreaToId = value; }
    }

    public int AcrControlFlags
    {
      get { return this._AcrControlFlags; }
      set { this._AcrControlFlags = value; }
    }

    public int OfflineModeId
    {
      get { return this._OfflineModeId; }
      set { this._OfflineModeId = value; }
    }

    public int DefaultModeId
    {
      get { return this._DefaultModeId; }
      set { this._DefaultModeId = value; }
    }

    public int LedModeId
    {
      get { return this._LedModeId; }
      set { this._LedModeId = value; }
    }

    public int PreHeldOpenAlarm
    {
      get { return this._PreHeldOpenAlarm; }
      set { this._PreHeldOpenAlarm = value; }
    }

    public int AntiPassbackDelay
    {
      get { return this._AntiPassbackDelay; }
      set { this._AntiPassbackDelay = value; }
    }

    public int AdaDoorStrikeTime
    {
      get { return this._AdaDoorStrikeTime; }
      set { this._AdaDoorStrikeTime = value; }
    }

    public int AdaDoorHoldOpenTime
    {
      get { return this._AdaDoorHoldOpenTime; }
      set { this._AdaDoorHoldOpenTime = value; }
    }

    public int RexTimeZoneMask
    {
      get { return this._RexTimeZoneMask; }
      set { this._RexTimeZoneMask = value; }
    }

    public int RexTimeZoneMaskLast
    {
      get { return this._RexTimeZoneMaskLast; }
      set { this._RexTimeZoneMaskLast = value; }
    }

    /// <summary>
    /// Every reader object reports the same fixed context menu mask unless a subclass overrides
    /// this again.
    /// </summary>
    public override int ControlMenuMask
    {
        get
        {
            return ContextMenuStripMask.Mask1;
        }
    }

    /// <summary>
    /// Returns the icon set through the setter, or base.DefaultIcon while the field still holds -1;
    /// setting -1 restores the fallback.
    /// </summary>
    public int StateIcon
    {
        get
        {
            if (this._StateIcon == -1)
                return base.DefaultIcon;
            else
                return this._StateIcon;
        }
        set { this._StateIcon = value; }
    }
    /// <summary>
    /// Sent on Create and Update ORed with the ReaderFlagOverRide setting, so after a save Read can
    /// return more bits than were set here.
    /// </summary>
    public int ReaderFlags { get; set; }

    public int ExtFeatureType
    {
      get { return _ExtFeatureType; }
      set { _ExtFeatureType = value; }
    }

    /// <summary>
    /// Read passes false as the GetBool fallback for these three columns; SetDefault copies the two
    /// check-in values from the template, and only Update writes them back.
    /// </summary>
    public bool OsdpLinked { get; set; }
    public bool IsCheckInReader { get; set; }
    public bool IsExemptFromCheckIn { get; set; }
    
    /// <summary>
    /// Maps to the IsWiQ column in Read and Update; SetDefault does not copy it from the template.
    /// </summary>
    public bool IsWiQDoor { get; set; }
  #endregion

  #region Abstract Method
    /// <summary>
    /// Each concrete reader type returns its own properties dialog.
    /// </summary>
    public abstract override PropertiesBase GetPropertiesDialog();

    /// <summary>
    /// Subclasses rename the reader from the name of an I/O board and a point index.
    /// </summary>
    public abstract void UpdateNameBasedOnIoBoard(string sioName, int pointIndex);
  #endregion

  #region Public Method

        /// <summary>
        /// Inserts a new row through ID_ACRCreate from the current fields, then names the object
        /// from its parent collection's ChildName and ID, e.g. ChildName "Door" and ACR ID 5 give
        /// "Door(ID: 5)". Only after the insert does it call base.Create and link the object under
        /// the parent's tree node. The parent must be an AccessBOCollection or the casts throw.
        /// ExtFeatureType, OsdpLinked, the strike follower values and the check-in flags are not
        /// sent here; they reach the database on Update.
        /// </summary>
        [Localizable(false)]
    public override void Create()
    {
      try
      {
        this.isEditMode = false;

        // The using block closes the connection when the insert finishes or throws; the command
        // itself is not disposed separately.
        using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
        {
          SqlCommand command = new SqlCommand();
          command.CommandText = "ID_ACRCreate";
          command.CommandType = CommandType.StoredProcedure;
          command.Connection = connection;

          SqlParameter parameter;

          // @ACR_ID smallint
          parameter = new SqlParameter("@ACR_ID", SqlDbType.SmallInt);
          // Every smallint parameter goes through SqlParamHelper.SetInt except the card data and
          // control flags, which are converted by ConvertToDatabaseInt16 so values above 32767 fit
          // the signed column.
          SqlParamHelper.SetInt(parameter, this._AcrId);
          command.Parameters.Add(parameter);

          // @SCP_ID smallint
          parameter = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._ScpId);
          command.Parameters.Add(parameter);

          // @Mercury_ACR_Index smallint
          parameter = new SqlParameter("@Mercury_ACR_Index", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this.MercuryIndex);
          command.Parameters.Add(parameter);

          // @Reader_Cfg_ID smallint
          parameter = new SqlParameter("@Reader_Cfg_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._ReaderConfigurationId);
          command.Parameters.Add(parameter);

          // @Pair_ACR_ID smallint
          parameter = new SqlParameter("@Pair_ACR_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._PairedAcrId);
          command.Parameters.Add(parameter);

          // @Reader_SIO_ID smallint
          parameter = new SqlParameter("@Reader_SIO_ID", SqlDbType.SmallInt);
          // All SIO ID parameters are sent as the constant -1, since the object keeps only the
          // input, output and reader IDs.
          SqlParamHelper.SetInt(parameter, -1);
          command.Parameters.Add(parameter);

          // @Reader_Reader_ID smallint
          parameter = new SqlParameter("@Reader_Reader_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._ReaderId);
          command.Parameters.Add(parameter);

          // @Strike_SIO_ID smallint
          parameter = new SqlParameter("@Strike_SIO_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, -1);
          command.Parameters.Add(parameter);

          // @Strike_Output_ID smallint
          parameter = new SqlParameter("@Strike_Output_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._StrikeOutputId);
          command.Parameters.Add(parameter);

          // @Strike_Min_Time smallint
          parameter = new SqlParameter("@Strike_Min_Time", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._StrikeMinimumTime);
          command.Parameters.Add(parameter);

          // @Strike_Max_Time smallint
          parameter = new SqlParameter("@Strike_Max_Time", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._StrikeMaximumTime);
          command.Parameters.Add(parameter);

          // @StrikeMode_ID smallint
          parameter = new SqlParameter("@StrikeMode_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._StrikeModeId);
          command.Parameters.Add(parameter);

          // @Door_SIO_ID smallint
          parameter = new SqlParameter("@Door_SIO_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, -1);
          command.Parameters.Add(parameter);

          // @Door_Input_ID smallint
          parameter = new SqlParameter("@Door_Input_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._DoorInputId);
          command.Parameters.Add(parameter);

          // @Door_Hold_Open_Time smallint
          parameter = new SqlParameter("@Door_Hold_Open_Time", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._DoorHoldOpenTime);
          command.Parameters.Add(parameter);

          // @REX0_SIO_ID smallint
          parameter = new SqlParameter("@REX0_SIO_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, -1);
          command.Parameters.Add(parameter);

          // @REX0_Input_ID smallint
          parameter = new SqlParameter("@REX0_Input_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._Rex0InputId);
          command.Parameters.Add(parameter);

          // @REX1_SIO_ID smallint
          parameter = new SqlParameter("@REX1_SIO_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, -1);
          command.Parameters.Add(parameter);

          // @REX1_Input_ID smallint
          parameter = new SqlParameter("@REX1_Input_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, Rex1InputId);
          command.Parameters.Add(parameter);

          // @Alt_Reader_SIO_ID smallint
          parameter = new SqlParameter("@Alt_Reader_SIO_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, -1);
          command.Parameters.Add(parameter);

          // @Alt_Reader_Reader_ID smallint
          parameter = new SqlParameter("@Alt_Reader_Reader_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AlternateReaderId);
          command.Parameters.Add(parameter);

          // @Alt_Reader_Cfg_ID smallint
          parameter = new SqlParameter("@Alt_Reader_Cfg_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AlternateReaderConfigurationId);
          command.Parameters.Add(parameter);

          // @CDFormatFlag smallint
          parameter = new SqlParameter("@CDFormatFlag", SqlDbType.SmallInt);
          // For example a flag of 0x8001 (32769) is sent as -32767, which has the same 16 bits; a
          // flag outside 0 to 65535 would be sent as 0.
          parameter.Value = ConvertToDatabaseInt16(this._CardDataFormatFlag);
          command.Parameters.Add(parameter);

          // @Anti_Passback_Mode_ID smallint
          parameter = new SqlParameter("@Anti_Passback_Mode_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AntiPassbackModeId);
          command.Parameters.Add(parameter);

          // @Anti_Passback_Area_In_ID smallint
          parameter = new SqlParameter("@Anti_Passback_Area_In_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AntiPassbackAreaInId);
          command.Parameters.Add(parameter);

          // @Anti_Passback_Area_to_ID smallint
          parameter = new SqlParameter("@Anti_Passback_Area_to_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AntiPassbackAreaToId);
          command.Parameters.Add(parameter);

          // @AcrControlFlags smallint
          parameter = new SqlParameter("@AcrControlFlags", SqlDbType.SmallInt);
          parameter.Value = ConvertToDatabaseInt16(this._AcrControlFlags);
          command.Parameters.Add(parameter);

          // @Offline_Mode_ID smallint
          parameter = new SqlParameter("@Offline_Mode_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._OfflineModeId);
          command.Parameters.Add(parameter);

          // @Default_Mode_ID smallint
          parameter = new SqlParameter("@Default_Mode_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._DefaultModeId);
          command.Parameters.Add(parameter);

          // @LEDMode_ID smallint
          parameter = new SqlParameter("@LEDMode_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._LedModeId);
          command.Parameters.Add(parameter);

          // @Pre_Held_Open_Alarm smallint
          parameter = new SqlParameter("@Pre_Held_Open_Alarm", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._PreHeldOpenAlarm);
          command.Parameters.Add(parameter);

          // @Anti_Passback_Delay smallint
          parameter = new SqlParameter("@Anti_Passback_Delay", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AntiPassbackDelay);
          command.Parameters.Add(parameter);

          // @ADA_Door_Strike_Time smallint
          parameter = new SqlParameter("@ADA_Door_Strike_Time", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AdaDoorStrikeTime);
          command.Parameters.Add(parameter);

          // @ADA_Door_Hold_Open_Time smallint
          parameter = new SqlParameter("@ADA_Door_Hold_Open_Time", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AdaDoorHoldOpenTime);
          command.Parameters.Add(parameter);

          // @RexTimeZoneMask smallint
          parameter = new SqlParameter("@RexTimeZoneMask", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._RexTimeZoneMask);
          command.Parameters.Add(parameter);

          // @RexTimeZoneMaskLast smallint
          parameter = new SqlParameter("@RexTimeZoneMaskLast", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._RexTimeZoneMaskLast);
          command.Parameters.Add(parameter);

          // @ReaderFlags smallint
          parameter = new SqlParameter("@ReaderFlags", SqlDbType.SmallInt);
          // The ReaderFlagOverRide setting, default "0", is OR'd with any ReaderFlags already set
          // on the object, for example by SetDefault from a template.
          SqlParamHelper.SetInt(parameter, Convert.ToInt32(ConfigValue.ReadValue("ReaderFlagOverRide", "0")) | this.ReaderFlags);
          command.Parameters.Add(parameter);

          // The connection opens only after all parameters are built, and the insert runs once.
          connection.Open();
          command.ExecuteNonQuery();
        }

        // Naming runs only after a successful insert, so a failed insert leaves Name and
        // Description as they were.
        string typeName = ((AccessBOCollection) this.Parent).ChildName;
        string NameNew = typeName;
        this.Name = NameNew + "(ID: " + _AcrId.ToString() + ")";
        this.Description = Constant.Description + NameNew;

        // Called after Name and Description are set, so the base class sees the new values.
        base.Create();

        // The link node comes from the parent collection, the same AccessBOCollection cast used
        // for the name.
        base.AssociateLinkNode(((AccessBOCollection) this.Parent).Link, TreeType.Unset, false);

        // The log line uses the name just built, e.g. "The ACR - Door(ID: 5) is created. ".
        AppContext.One.Logger.ServerLog(string.Format("The ACR - {0} is created. ", this.Name),
                                              TelmeVan.Logging.Category.AccessDatabase);
      }
      catch (CreateDataException ex)
      {
        // A CreateDataException thrown inside the try goes to the handler unchanged and is
        // rethrown only when Handle returns true; otherwise Create returns normally, and any steps
        // already done, such as the insert, stay done.
        if (AppContext.One.ExHandler.Handle(ex))
          throw;
      }
      catch (Exception ex)
      {
        // Any other exception is traced and wrapped with the runtime type name, so the message
        // names the concrete subclass rather than ACR.
        ex.WriteToTrace();
        CreateDataException newEx = new CreateDataException(ex,
            Constant.ExceptionFailAccessBoCreate,
            this.GetType().Name);

        if (AppContext.One.ExHandler.Handle(newEx))
          throw newEx;
      }
    }

    /// <summary>
    /// Read information from Database
    /// </summary>
    public override void Read()
    {
      // Looks up the row by ACR and panel ID and copies every column into the fields; if no row
      // comes back, the fields keep their current values and base.Read is skipped. The flag
      // columns go through ConvertFromDatabaseInt16, and Convert.ToInt16 throws
      // InvalidCastException on a null there, which ends as a wrapped ReadDataException.
      try
      {
        using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
        {
          SqlCommand command = new SqlCommand();
          command.CommandText = "ID_ACRRead";
          command.CommandType = CommandType.StoredProcedure;
          command.Connection = connection;

          SqlParameter parameter;

          // @ACR_ID smallint
          parameter = new SqlParameter("@ACR_ID", System.Data.SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AcrId);
          command.Parameters.Add(parameter);

          // @SCP_ID smallint
          parameter = new SqlParameter("@SCP_ID", System.Data.SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._ScpId);
          command.Parameters.Add(parameter);

          connection.Open();
          using (SqlDataReader reader = command.ExecuteReader())
          {
            if (reader.Read())
            {
              // The IDs are overwritten from the row as well, so the object takes the values the
              // procedure returned.
              this._AcrId = SqlParamHelper.GetInt(reader["ACR_ID"]);
              this._ScpId = SqlParamHelper.GetInt(reader["SCP_ID"]);
              this.MercuryIndex = SqlParamHelper.GetInt(reader["Mercury_ACR_Index"]);
              this._ReaderConfigurationId = SqlParamHelper.GetInt(reader["Reader_Cfg_ID"]);
              this._PairedAcrId = SqlParamHelper.GetInt(reader["Pair_ACR_ID"]);
              this._ReaderId = SqlParamHelper.GetInt(reader["Reader_Reader_ID"]);
              this._StrikeOutputId = SqlParamHelper.GetInt(reader["Strike_Output_ID"]);
              this._StrikeMinimumTime = SqlParamHelper.GetInt(reader["Strike_Min_Time"]);
              this._StrikeMaximumTime = SqlParamHelper.GetInt(reader["Strike_Max_Time"]);
              this._StrikeModeId = SqlParamHelper.GetInt(reader["StrikeMode_ID"]);
              this._DoorInputId = SqlParamHelper.GetInt(reader["Door_Input_ID"]);
              this._DoorHoldOpenTime = SqlParamHelper.GetInt(reader["Door_Hold_Open_Time"]);
              this._Rex0InputId = SqlParamHelper.GetInt(reader["REX0_Input_ID"]);
              this._Rex1InputId = SqlParamHelper.GetInt(reader["REX1_Input_ID"]);
              this._AlternateReaderId = SqlParamHelper.GetInt(reader["Alt_Reader_Reader_ID"]);
              this._AlternateReaderConfigurationId = SqlParamHelper.GetInt(reader["Alt_Reader_Cfg_ID"]);
              // A stored -2 becomes 1 ^ 0xFFFF = 65534 (0xFFFE), the unsigned form the rest of the
              // class works with.
              this._CardDataFormatFlag = ConvertFromDatabaseInt16(Convert.ToInt16(reader["CDFormatFlag"]));
              this._AntiPassbackModeId = SqlParamHelper.GetInt(reader["Anti_Passback_Mode_ID"]);
              this._AntiPassbackAreaInId = SqlParamHelper.GetInt(reader["Anti_Passback_Area_In_ID"]);
              this._AntiPassbackAreaToId = SqlParamHelper.GetInt(reader["Anti_Passback_Area_to_ID"]);
              this._AcrControlFlags = ConvertFromDatabaseInt16(Convert.ToInt16(reader["AcrControlFlags"]));
              this._OfflineModeId = SqlParamHelper.GetInt(reader["Offline_Mode_ID"]);
              this._DefaultModeId = SqlParamHelper.GetInt(reader["Default_Mode_ID"]);
              this._LedModeId = SqlParamHelper.GetInt(reader["LEDMode_ID"]);
              this._PreHeldOpenAlarm = SqlParamHelper.GetInt(reader["Pre_Held_Open_Alarm"]);
              this._AntiPassbackDelay = SqlParamHelper.GetInt(reader["Anti_Passback_Delay"]);
              this._AdaDoorStrikeTime = SqlParamHelper.GetInt(reader["ADA_Door_Strike_Time"]);
              this._AdaDoorHoldOpenTime = SqlParamHelper.GetInt(reader["ADA_Door_Hold_Open_Time"]);
              this._RexTimeZoneMask = SqlParamHelper.GetInt(reader["RexTimeZoneMask"]);
              this._RexTimeZoneMaskLast = SqlParamHelper.GetInt(reader["RexTimeZoneMaskLast"]);
              // Read as stored, which includes any override bits ORed in by an earlier Create or
              // Update.
              this.ReaderFlags = SqlParamHelper.GetInt(reader["ReaderFlags"]);
              this._ExtFeatureType = SqlParamHelper.GetInt(reader["ExtFeatureType"]);
              this.OsdpLinked = SqlParamHelper.GetBool(reader["OsdpLinked"], false);
              this.StrikeFollowerPulse = SqlParamHelper.GetInt(reader["StrikeFollowerPulse"]);
              this.StrikeFollowerDelay = SqlParamHelper.GetInt(reader["StrikeFollowerDelay"]);
              this.IsCheckInReader = SqlParamHelper.GetBool(reader["IsCheckInReader"], false);
              this.IsExemptFromCheckIn = SqlParamHelper.GetBool(reader["IsExemptFromCheckIn"], false);
              this.IsWiQDoor = SqlParamHelper.GetBool(reader["IsWiQ"], false);
              // Runs only after all fields are set from the row, so the base class reads with the
              // loaded IDs in place.
              base.Read();
            }
          }
        }
      }
      catch (ReadDataException ex)
      {
        // ReadDataException passes to the handler unchanged; other exceptions are traced and
        // wrapped, and when the handler returns false Read ends quietly with whatever fields were
        // already assigned.
        if (AppContext.One.ExHandler.Handle(ex))
          throw;
      }
      catch (Exception ex)
      {
        ex.WriteToTrace();
        ReadDataException newEx = new ReadDataException(ex,
            Constant.ExceptionFailAccessBoRead,
            this.GetType().Name);

        if (AppContext.One.ExHandler.Handle(newEx))
          throw newEx;
      }
    }
    
    /// <summary>
    /// Write information to Database
    /// </summary>
    [Localizable(false)]
    public override void Update()
    {
      // Runs in two phases. It first reads the current row through PremisysDataContext only to log
      // changes of the offline and default modes, then writes all fields through ID_ACRUpdate on a
      // second connection. First throws InvalidOperationException when no row matches both IDs, so
      // a missing row stops Update before any write and surfaces as an UpdateDataException.
      try
      {
        using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
        {
            // Matches on both ACR and panel ID, the same pair ID_ACRUpdate receives below.
            var acr = context.AccessControlReaders.First(a => a.ACR_ID == this.AcrId && a.SCP_ID == this.ScpId);

            var dbOfflineMode = acr.Offline_Mode_ID;
            // Logs only when the stored value differs from the field; e.g. stored 1 and field 2
            // log "changed from the ID=1 to the ID=2". Nothing here blocks the write.
            if (dbOfflineMode != this.OfflineModeId)
            {
                AppContext.One.Logger.ServerLog(string.Format("The offline mode ID is changed from the ID={0} to the ID={1} for the {2} ACR (ACR NodeID={3})",
                        acr.Offline_Mode_ID,        //OLD offline_mode_ID
                        this.OfflineModeId,         //NEW offline_mode_ID
                        this.Name,                  //ACR name
                        this.Node_ID),              //ACR nodeID
                        TelmeVan.Logging.Category.AccessDatabase);
            } 

            // Same comparison for the default mode, logged separately so each change gets its own
            // line.
            var dbDefaultModeId = acr.Default_Mode_ID;
            if (dbDefaultModeId != this.DefaultModeId)
            {
                AppContext.One.Logger.ServerLog(string.Format("The default mode ID is changed from the ID={0} to the ID={1} for the {2} ACR (ACR NodeID={3})",
                       acr.Default_Mode_ID,         //OLD Default_Mode_ID
                       this.DefaultModeId,          //NEW Default_Mode_ID
                       this.Name,                   //ACR name
                       this.Node_ID),               //ACR nodeID
                       TelmeVan.Logging.Category.AccessDatabase);
            }
        }

        // The write uses a plain SqlConnection opened after the data context above has been
        // disposed.
        using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
        {
          SqlCommand command = new SqlCommand();
          command.CommandText = "ID_ACRUpdate";
          command.CommandType = CommandType.StoredProcedure;
          command.Connection = connection;

          SqlParameter parameter;

          // @ACR_ID smallint
          parameter = new SqlParameter("@ACR_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AcrId);
          command.Parameters.Add(parameter);

          // @SCP_ID smallint
          parameter = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._ScpId);
          command.Parameters.Add(parameter);

          // @Mercury_ACR_Index smallint
          parameter = new SqlParameter("@Mercury_ACR_Index", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this.MercuryIndex);
          command.Parameters.Add(parameter);

          // @Reader_Cfg_ID smallint
          parameter = new SqlParameter("@Reader_Cfg_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._ReaderConfigurationId);
          command.Parameters.Add(parameter);

          // @Pair_ACR_ID smallint
          parameter = new SqlParameter("@Pair_ACR_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._PairedAcrId);
          command.Parameters.Add(parameter);

          // @Reader_SIO_ID smallint
          parameter = new SqlParameter("@Reader_SIO_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, -1);
          command.Parameters.Add(parameter);

          // @Reader_Reader_ID smallint
          parameter = new SqlParameter("@Reader_Reader_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._ReaderId);
          command.Parameters.Add(parameter);

          // @Strike_SIO_ID smallint
          parameter = new SqlParameter("@Strike_SIO_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, -1);
          command.Parameters.Add(parameter);

          // @Strike_Output_ID smallint
          parameter = new SqlParameter("@Strike_Output_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._StrikeOutputId);
          command.Parameters.Add(parameter);

          // @Strike_Min_Time smallint
          parameter = new SqlParameter("@Strike_Min_Time", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._StrikeMinimumTime);
          command.Parameters.Add(parameter);

          // @Strike_Max_Time smallint
          parameter = new SqlParameter("@Strike_Max_Time", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._StrikeMaximumTime);
          command.Parameters.Add(parameter);

          // @StrikeMode_ID smallint
          parameter = new SqlParameter("@StrikeMode_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._StrikeModeId);
          command.Parameters.Add(parameter);

          // @Door_SIO_ID smallint
          parameter = new SqlParameter("@Door_SIO_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, -1);
          command.Parameters.Add(parameter);

          // @Door_Input_ID smallint
          parameter = new SqlParameter("@Door_Input_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._DoorInputId);
          command.Parameters.Add(parameter);

          // @Door_Hold_Open_Time smallint
          parameter = new SqlParameter("@Door_Hold_Open_Time", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._DoorHoldOpenTime);
          command.Parameters.Add(parameter);

          // @REX0_SIO_ID smallint
          parameter = new SqlParameter("@REX0_SIO_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, -1);
          command.Parameters.Add(parameter);

          // @REX0_Input_ID smallint
          parameter = new SqlParameter("@REX0_Input_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._Rex0InputId);
          command.Parameters.Add(parameter);

          // @REX1_SIO_ID smallint
          parameter = new SqlParameter("@REX1_SIO_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, -1);
          command.Parameters.Add(parameter);

          // @REX1_Input_ID smallint
          parameter = new SqlParameter("@REX1_Input_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._Rex1InputId);
          command.Parameters.Add(parameter);

          // @Alt_Reader_SIO_ID smallint
          parameter = new SqlParameter("@Alt_Reader_SIO_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, -1);
          command.Parameters.Add(parameter);

          // @Alt_Reader_Reader_ID smallint
          parameter = new SqlParameter("@Alt_Reader_Reader_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AlternateReaderId);
          command.Parameters.Add(parameter);

          // @Alt_Reader_Cfg_ID smallint
          parameter = new SqlParameter("@Alt_Reader_Cfg_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AlternateReaderConfigurationId);
          command.Parameters.Add(parameter);

          // @CDFormatFlag smallint
          parameter = new SqlParameter("@CDFormatFlag", SqlDbType.SmallInt);
          parameter.Value = ConvertToDatabaseInt16(this._CardDataFormatFlag);
          command.Parameters.Add(parameter);

          // @Anti_Passback_Mode_ID smallint
          parameter = new SqlParameter("@Anti_Passback_Mode_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AntiPassbackModeId);
          command.Parameters.Add(parameter);

          // @Anti_Passback_Area_In_ID smallint
          parameter = new SqlParameter("@Anti_Passback_Area_In_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AntiPassbackAreaInId);
          command.Parameters.Add(parameter);

          // @Anti_Passback_Area_to_ID smallint
          parameter = new SqlParameter("@Anti_Passback_Area_to_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AntiPassbackAreaToId);
          command.Parameters.Add(parameter);

          // @AcrControlFlags smallint
          parameter = new SqlParameter("@AcrControlFlags", SqlDbType.SmallInt);
          parameter.Value = ConvertToDatabaseInt16(this._AcrControlFlags);
          command.Parameters.Add(parameter);

          // @Offline_Mode_ID smallint
          parameter = new SqlParameter("@Offline_Mode_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._OfflineModeId);
          command.Parameters.Add(parameter);

          // @Default_Mode_ID smallint
          parameter = new SqlParameter("@Default_Mode_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._DefaultModeId);
          command.Parameters.Add(parameter);

          // @LEDMode_ID smallint
          parameter = new SqlParameter("@LEDMode_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._LedModeId);
          command.Parameters.Add(parameter);

          // @Pre_Held_Open_Alarm smallint
          parameter = new SqlParameter("@Pre_Held_Open_Alarm", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._PreHeldOpenAlarm);
          command.Parameters.Add(parameter);

          // @Anti_Passback_Delay smallint
          parameter = new SqlParameter("@Anti_Passback_Delay", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AntiPassbackDelay);
          command.Parameters.Add(parameter);

          // @ADA_Door_Strike_Time smallint
          parameter = new SqlParameter("@ADA_Door_Strike_Time", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AdaDoorStrikeTime);
          command.Parameters.Add(parameter);

          // @ADA_Door_Hold_Open_Time smallint
          parameter = new SqlParameter("@ADA_Door_Hold_Open_Time", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._AdaDoorHoldOpenTime);
          command.Parameters.Add(parameter);

          // @RexTimeZoneMask smallint
          parameter = new SqlParameter("@RexTimeZoneMask", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._RexTimeZoneMask);
          command.Parameters.Add(parameter);

          // @RexTimeZoneMaskLast smallint
          parameter = new SqlParameter("@RexTimeZoneMaskLast", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this._RexTimeZoneMaskLast);
          command.Parameters.Add(parameter);

          // @ReaderFlags smallint
          parameter = new SqlParameter("@ReaderFlags", SqlDbType.SmallInt);
          // ReaderFlags sent on update is the configured ReaderFlagOverRide OR'd with the object's
          // flags, so override bits are always set and cannot be cleared from here. Create combines
          // them the same way. A non-numeric config value makes
          // Convert.ToInt32 throw.
          SqlParamHelper.SetInt(parameter, Convert.ToInt32(ConfigValue.ReadValue("ReaderFlagOverRide", "0")) | this.ReaderFlags);
          command.Parameters.Add(parameter);

          // Beyond what Create sends, Update also sends the extended feature type, OSDP, strike
          // follower and check-in values, so these columns are written only here.
          parameter = new SqlParameter("@ExtFeatureType", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this.ExtFeatureType);
          command.Parameters.Add(parameter);

          parameter = new SqlParameter("@OsdpLinked", SqlDbType.Bit);
          SqlParamHelper.SetBool(parameter, OsdpLinked);
          command.Parameters.Add(parameter);

          parameter = new SqlParameter("@StrikeFollowerPulse", SqlDbType.SmallInt);
          // The value is assigned directly rather than through SqlParamHelper.SetInt, unlike the
          // neighbouring StrikeFollowerDelay.
          parameter.IsNullable = false;
          parameter.Value = this.StrikeFollowerPulse;
          command.Parameters.Add(parameter);

          parameter = new SqlParameter("@StrikeFollowerDelay", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, this.StrikeFollowerDelay);
          command.Parameters.Add(parameter);

          parameter = new SqlParameter("@IsCheckInReader", SqlDbType.Bit);
          SqlParamHelper.SetBool(parameter, this.IsCheckInReader);
          command.Parameters.Add(parameter);

          parameter = new SqlParameter("@IsExemptFromCheckIn", SqlDbType.Bit);
          SqlParamHelper.SetBool(parameter, this.IsExemptFromCheckIn);
          command.Parameters.Add(parameter);

          parameter = new SqlParameter("@IsWiQ", SqlDbType.Bit);
          SqlParamHelper.SetBool(parameter, IsWiQDoor);
          command.Parameters.Add(parameter);

          connection.Open();
          command.ExecuteNonQuery();

          // Links each anti-passback area that is set, not -1, to the panel. Both calls use the
          // connection opened above, so they must run inside this using block after
          // connection.Open.
          if (this._AntiPassbackAreaInId != -1)
            AssignAccessAreaToScp(connection, this._AntiPassbackAreaInId);
          if (this._AntiPassbackAreaToId != -1)
            AssignAccessAreaToScp(connection, this._AntiPassbackAreaToId);

          // Runs after the inserts on every update, whether or not any area was linked, and passes
          // only the panel ID.
          DisassociateAccessAreasFromScp(connection);
        }

        // Reached only after the database write and the area calls succeed; an exception above
        // skips it.
        base.Update();
      }
      catch (UpdateDataException ex)
      {
        if (AppContext.One.ExHandler.Handle(ex))
          throw;
      }
      catch (Exception ex)
      {
        ex.WriteToTrace();
        UpdateDataException newEx = new UpdateDataException(ex,
            Constant.ExceptionFailAccessBoUpdate,
            this.GetType().Name);

        if (AppContext.One.ExHandler.Handle(newEx))
          throw newEx;
      }
    }

    public override void Delete()
    {
        // Deletes by ACR ID alone, then calls the panel access-area procedure on the same
        // connection, and after that connection closes reviews the panel's card formats.
        // base.Delete runs last, so it is skipped when any earlier step throws.
        try
        {
          using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
          {
            SqlCommand command = new SqlCommand();
            command.CommandText = "ID_ACRDelete";
            command.CommandType = CommandType.StoredProcedure;
            command.Connection = connection;

            SqlParameter parameter;
            // @ACR_ID smallint
            parameter = new SqlParameter("@ACR_ID", SqlDbType.SmallInt);
            SqlParamHelper.SetInt(parameter, this._AcrId);
            command.Parameters.Add(parameter);

            connection.Open();
            command.ExecuteNonQuery();

            DisassociateAccessAreasFromScp(connection);
          }

          // Runs after the delete procedure, so the panel's reader list is read after this row's
          // delete. It has its own try/catch, so its failures reach base.Delete only when the
          // handler rethrows them.
          UpdateScpCardFormatAssociation();

          base.Delete();
        }
        catch (IDDataException ex)
        {
          // IDDataException goes to the handler unchanged; any other exception is traced and
          // wrapped in DeleteDataException with the concrete type name.
          if (AppContext.One.ExHandler.Handle(ex))
            throw;
        }
        catch (Exception ex)
        {
          ex.WriteToTrace();
          DeleteDataException newEx = new DeleteDataException(ex,
              Constant.ExceptionFailAccessBoDelete,
              this.GetType().Name);

          if (AppContext.One.ExHandler.Handle(newEx))
            throw newEx;
        }
      }

    public override ActionsBase GetActionsDialog(IMainFormAccessMethods methods)
    {
        // Each call builds a new actions object bound to this reader and the given main-form
        // methods.
        return new ACRActions(this, methods);
    }

    /// <summary>
    /// Sends the panel ID and the area's DB ID to ID_SCPAccessAreaInsert on the caller's
    /// connection, which must already be open; it neither opens nor closes it and has no error
    /// handling, so a failure goes to Update's catch.
    /// </summary>
    private void AssignAccessAreaToScp(SqlConnection connection, int accessArea)
    {
      SqlCommand command = new SqlCommand();
      command.CommandText = "ID_SCPAccessAreaInsert";
      command.CommandType = CommandType.StoredProcedure;
      command.Connection = connection;

      SqlParameter parameter;
      // @SCP_ID smallint
      parameter = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
      SqlParamHelper.SetInt(parameter, this._ScpId);
      SqlParameter parameter2;
      // @DB_ID smallint
      parameter2 = new SqlParameter("@DB_ID", SqlDbType.SmallInt);
      SqlParamHelper.SetInt(parameter2, accessArea);

      command.Parameters.Add(parameter);
      command.Parameters.Add(parameter2);

      command.ExecuteNonQuery();
    }

    /// <summary>
    /// Also relies on an open connection from the caller; it sends only the panel ID, so the call
    /// is not tied to any single area.
    /// </summary>
    private void DisassociateAccessAreasFromScp(SqlConnection connection)
    {
      SqlCommand command = new SqlCommand();
      command.CommandText = "ID_SCPAccessAreaDelete";
      command.CommandType = CommandType.StoredProcedure;
      command.Connection = connection;

      SqlParameter parameter;
      // @SCP_ID smallint
      parameter = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
      SqlParamHelper.SetInt(parameter, this._ScpId);
      command.Parameters.Add(parameter);

      command.ExecuteNonQuery();
    }

    /// <summary>
    /// Removes from the panel every card format that no reader on the panel still uses, and if any
    /// was removed, rewrites each reader's card data flag. A format stays when at least one
    /// reader's flag contains the cardholder bit or the asset bit for the format's panel index;
    /// e.g. a format at index 2 stays for a reader with flag 0x0105, because 0x0105 &amp; 0x0004 =
    /// 0x0004. Failures are traced and wrapped in UpdateDataException.
    /// </summary>
    private void UpdateScpCardFormatAssociation()
    {
      try
      {
        // Sizes the mask arrays; LoadCardDataMasks fills indices 0 to 7, so this count must be at
        // least 8.
        int maxCardFormats = Lookup.ReadMaxCount("CFMT");

        ACR.CardFormatMask[] cardholderAdditionIndices;
        ACR.CardFormatMask[] assetAdditionIndices;
        ACR.CardFormatCancelMask[] cardholderCancelIndices;
        ACR.CardFormatCancelMask[] assetCancelIndices;

        // The addition arrays drive the membership test below.
        ACR.LoadCardDataMasks(out cardholderAdditionIndices, out assetAdditionIndices, out cardholderCancelIndices, out assetCancelIndices, maxCardFormats);

        bool atleastOnePanelCardFormatRemoved = false;

        // Both lookups run once for this panel before the loops, so all decisions use the same
        // snapshot.
        DataSet panelAcrDS = Lookup.GetPanelAcrs(this._ScpId);
        DataSet cardFormatsDS = Lookup.GetCardFormats(this._ScpId, 1);

        if (cardFormatsDS.Tables.Count > 0)
        {
          foreach (DataRow cardFormatRow in cardFormatsDS.Tables[0].Rows)
          {
            // Mercury_Index is used directly as an array index: a value at or above maxCardFormats
            // throws IndexOutOfRangeException, and an index from 8 up holds FormatNone (0), which
            // passes the test below for any flag, so such a format is kept.
            int scpId = Convert.ToInt32(cardFormatRow["SCP_ID"]);
            int cardFormatId = Convert.ToInt32(cardFormatRow["DB_ID"]);
            int scpCardFormatIndex = Convert.ToInt32(cardFormatRow["Mercury_Index"]);

            // Rows whose SCP_ID is -1 are skipped and never removed.
            if (scpId != -1)
            {
              bool cardFormatRequired = false;

              if (panelAcrDS.Tables.Count > 0)
              {
                foreach (DataRow acrRow in panelAcrDS.Tables[0].Rows)
                {
                  int acrId = Convert.ToInt32(acrRow["ACR_ID"]);

                  int cardDataFormatFlag = ConvertFromDatabaseInt16(Convert.ToInt16(acrRow["CDFormatFlag"]));

                  // (mask & flag) == mask holds when the flag contains the mask's bit; the first
                  // reader that has the cardholder or the asset bit settles the format and ends
                  // the inner loop.
                  if ((Convert.ToInt32(cardholderAdditionIndices[scpCardFormatIndex]) & cardDataFormatFlag) == Convert.ToInt32(cardholderAdditionIndices[scpCardFormatIndex]))
                  {
                    cardFormatRequired = true;
                    break;
                  }

                  // Same test with the asset bit for the same index, e.g. index 0 checks 0x0100.
                  if ((Convert.ToInt32(assetAdditionIndices[scpCardFormatIndex]) & cardDataFormatFlag) == Convert.ToInt32(assetAdditionIndices[scpCardFormatIndex]))
                  {
                    cardFormatRequired = true;
                    break;
                  }
                }
              }

              // Reached when no reader matched, including when the panel has no readers at all;
              // only the panel ID, the format's DB ID and its Mercury index matter to the delete
              // call.
              if (!cardFormatRequired)
              {
                //delete panel association
                RemoveCardFormatFromScp(new SCPCardFormat(scpId, cardFormatId, scpCardFormatIndex, string.Empty, string.Empty));

                atleastOnePanelCardFormatRemoved = true;
              }
            }
          }
        }

        // The second pass runs only if at least one format was removed and uses the reader rows
        // read before the removals.
        if (atleastOnePanelCardFormatRemoved)
        {
          // a panel card format was removed, we need to update all ACRs whose card data flag is active
          if (panelAcrDS.Tables.Count > 0)
          {
            foreach (DataRow acrRow in panelAcrDS.Tables[0].Rows)
            {
              int acrId = Convert.ToInt32(acrRow["ACR_ID"]);
              // The flag makes a round trip: the signed column value is converted to unsigned here
              // and back to the same signed value inside UpdateCardFormat.
              int cardDataFormatFlag = ConvertFromDatabaseInt16(Convert.ToInt16(acrRow["CDFormatFlag"]));

              // Uses this reader's panel ID for every row; the returned timestamp is discarded.
              UpdateCardFormat(this._ScpId, acrId, cardDataFormatFlag);
            }
          }
        }
      }
      catch (IDDataException ex)
      {
        // IDDataException goes to the handler unchanged; anything else becomes an
        // UpdateDataException with a fixed message.
        if (AppContext.One.ExHandler.Handle(ex))
          throw;
      }
      catch (Exception ex)
      {
        ex.WriteToTrace();
        UpdateDataException newEx = new UpdateDataException("Failed to update the card format association with this panel.", ex);

        if (AppContext.One.ExHandler.Handle(newEx))
          throw newEx;
      }
    }

    /// <summary>
    /// When related items are listed, the user confirms in ComponentSingleDeletionForm and Delete
    /// runs only on OK; with no related items, the base dialog decides. If an exception is handled
    /// without a rethrow, the method returns whatever result was assigned before the failure, at
    /// first a freshly constructed DeleteDialogResult.
    /// </summary>
    public override DeleteDialogResult DeleteDialog()
        {
            var ret = new DeleteDialogResult();

            try
            {
                using (ComponentSingleDeletionForm dialog = new ComponentSingleDeletionForm(this))
                {
                    // The form is built first so that its related-items grid decides which path is
                    // taken.
                    if (dialog.RelatedItemsView.Rows.Count > 0)
                    {
                        dialog.ShowDialog();

                        ret = dialog.DeleteDialogResult;

                        if (ret.Result == DialogResult.OK)
                        {                             
                            Delete();
                        }
                    }
                    else
                    {
                        ret = base.DeleteDialog();
                    }
                }
            }
            catch (IDDataException ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }
            catch (Exception ex)
            {
                // Other exceptions are wrapped with a fixed message and, unlike the other catch
                // blocks here, not written to the trace first.
                DeleteDataException newEx = new DeleteDataException("Failed to delete the database records.", ex);
                if (AppContext.One.ExHandler.Handle(newEx))
                    throw newEx;
            }

            return ret;
        }

    /// <summary>
    /// Copies settings from the template's reader record when a template with a node ID exists and
    /// that record is found; otherwise every field keeps its initializer. Nullable columns are
    /// copied only when they have a value, so a null keeps the default; e.g. a null Strike_Max_Time
    /// leaves 10 from DEFAULT_STRIKE_MAX. Reader, strike output, door input and anti-passback area
    /// IDs are not copied.
    /// </summary>
    public override void SetDefault()
    {
      if(this.TemplateObj != null)
      {
        if (this.TemplateObj.Node_ID != null)
        {
          // The template's node ID is used as the key for the reader record lookup; a null result
          // leaves all fields unchanged.
          AccessControlReader acr = AccessControlReader.Read((int)this.TemplateObj.Node_ID);
          if (acr != null)
          {
            if (acr.Reader_Cfg_ID != null)
              this._ReaderConfigurationId = (int)acr.Reader_Cfg_ID;
            if (acr.Alt_Reader_Cfg_ID != null)
              this._AlternateReaderConfigurationId = (int)acr.Alt_Reader_Cfg_ID;
            if (acr.Default_Mode_ID != null)
              this._DefaultModeId = (int)acr.Default_Mode_ID;
            if (acr.Offline_Mode_ID != null)
              this._OfflineModeId = (int)acr.Offline_Mode_ID;
            if (acr.LEDMode_ID != null)
              this._LedModeId = (int)acr.LEDMode_ID;
            if (acr.Strike_Min_Time != null)
              this._StrikeMinimumTime = (int)acr.Strike_Min_Time;
            if (acr.Strike_Max_Time != null)
              this._StrikeMaximumTime = (int)acr.Strike_Max_Time;
            if (acr.ADA_Door_Hold_Open_Time != null)
              this._AdaDoorHoldOpenTime = (int)acr.ADA_Door_Hold_Open_Time;
            if (acr.ADA_Door_Strike_Time != null)
              this._AdaDoorStrikeTime = (int)acr.ADA_Door_Strike_Time;
            if (acr.StrikeMode_ID != null)
              this._StrikeModeId = (int)acr.StrikeMode_ID;
            if (acr.Pre_Held_Open_Alarm != null)
              this._PreHeldOpenAlarm = (int)acr.Pre_Held_Open_Alarm;
            if (acr.Door_Hold_Open_Time != null)
              this._DoorHoldOpenTime = (int)acr.Door_Hold_Open_Time;
            if (acr.CDFormatFlag != null)
              this._CardDataFormatFlag = (int)acr.CDFormatFlag;
            if (acr.AcrControlFlags != null)
              this._AcrControlFlags = (int)acr.AcrControlFlags;
            // Copied with no null check, so it always replaces the object's ReaderFlags.
            this.ReaderFlags = ((int)acr.ReaderFlags);
            if (acr.Anti_Passback_Delay != null)
              this._AntiPassbackDelay = (int)acr.Anti_Passback_Delay;
            if (acr.Anti_Passback_Mode_ID != null)
              this._AntiPassbackModeId = (int)acr.Anti_Passback_Mode_ID;
            // These five are also assigned unconditionally from the template record.
            this._ExtFeatureType = acr.ExtFeatureType;           
            this.StrikeFollowerPulse = acr.StrikeFollowerPulse;
            this.StrikeFollowerDelay = acr.StrikeFollowerDelay;
            this.IsCheckInReader = acr.IsCheckInReader;
            this.IsExemptFromCheckIn = acr.IsExemptFromCheckIn;
          }
        }
      }

    }
  #endregion

  #region Public Static Method
    /// <summary>
    /// Converts the 16 bit to a signed value.
    /// </summary>
    /// <param name="cardDataParameter">card data parameter</param>
    /// <returns></returns>
    static public Int16 ConvertToDatabaseInt16(int cardDataParameter)
    {
      // Reinterprets a 16-bit unsigned value as the signed smallint with the same bits: 0 to 32767
      // pass unchanged, and 32768 to 65535 become value - 65536. Any input below 0 or above 65535
      // returns 0.
      Int16 convertedParameter = 0;

      if ((cardDataParameter >= 0) && (cardDataParameter <= 65535))
      {
        if (cardDataParameter > 32767)
        {
          // Two's complement by hand, e.g. 65534 ^ 0xFFFF = 1, then (1 + 1) * -1 = -2, whose bit
          // pattern is 0xFFFE; 32768 gives 32767, then -32768.
          int negativeValue = cardDataParameter ^ 0x0000FFFF;
          negativeValue = (negativeValue + 1) * -1;
          convertedParameter = Convert.ToInt16(negativeValue);
        }
        else
          convertedParameter = Convert.ToInt16(cardDataParameter);
      }

      return convertedParameter;
    }

    /// <summary>
    /// Converts the signed 16 bit value to and unsigned integer.
    /// </summary>
    /// <param name="cardDataParameter">card data to convert</param>
    /// <returns></returns>
    static public int ConvertFromDatabaseInt16(Int16 cardDataParameter)
    {
      // Inverse of ConvertToDatabaseInt16: non-negative values pass unchanged and negative ones
      // map to value + 65536, so the result always lies in 0 to 65535.
      int convertedParameter = 0;

      if (cardDataParameter < 0)
      {
        // The division is done in int, so -32768 / -1 = 32768 without overflow; minus 1 gives
        // 32767, which fits Int16, and 32767 ^ 0xFFFF = 32768. For -2: 2 - 1 = 1, and 1 ^ 0xFFFF =
        // 65534.
        cardDataParameter = Convert.ToInt16((cardDataParameter / -1) - 1);
        convertedParameter = Convert.ToInt32(cardDataParameter) ^ 0xFFFF;
      }
      else
        convertedParameter = Convert.ToInt32(cardDataParameter);

      return convertedParameter;
    }

    /// <summary>
    /// Updates the card format global flag for the specified masks.
    /// </summary>
    /// <param name="scpId">SCP ID</param>
    /// <param name="acrId">ACR ID</param>
    /// <param name="cardFormat">card format</param>
    /// <returns></returns>
    static public DateTime UpdateCardFormat(int scpId, int acrId, int cardFormat)
    {
      // Returns the timestamp the procedure writes to its output parameter, or DateTime.MinValue
      // when a failure is handled without a rethrow. The flag is passed unsigned and converted to
      // signed smallint here.
      DateTime timestamp = DateTime.MinValue;

      try
      {
        using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
        {   
          SqlCommand command = new SqlCommand();
          command.CommandText = "ID_ACRUpdateCardDataFormatFlag";
          command.CommandType = CommandType.StoredProcedure;
          command.Connection = connection;

          SqlParameter parameter;

          // @SCP_ID smallint
          parameter = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, scpId);
          command.Parameters.Add(parameter);

          // @ACR_ID smallint
          parameter = new SqlParameter("@ACR_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, acrId);
          command.Parameters.Add(parameter);

          // @CDFormatFlag smallint
          parameter = new SqlParameter("@CDFormatFlag", SqlDbType.SmallInt);
          parameter.Value = ConvertToDatabaseInt16(cardFormat);
          command.Parameters.Add(parameter);

          // @Modified_TimeStamp datetime
          parameter = new SqlParameter("@Modified_TimeStamp", SqlDbType.DateTime);
          parameter.Direction = ParameterDirection.Output;
          command.Parameters.Add(parameter);

          connection.Open();
          command.ExecuteNonQuery();

          // The output value can be read only after ExecuteNonQuery has completed.
          timestamp = Convert.ToDateTime(parameter.Value);
        }
      }
      catch (Exception ex)
      {
        ex.WriteToTrace();
        UpdateDataException newEx = new UpdateDataException("Update ACR card data format flag error.", ex);

        if (AppContext.One.ExHandler.Handle(newEx))
          throw newEx;
      }

      return timestamp;
    }

    public static void LoadCardDataMasks(out ACR.CardFormatMask[] cardholderAdditionIndices, 
                                         out ACR.CardFormatMask[] assetAdditionIndices,
                                         out ACR.CardFormatCancelMask[] cardholderCancelIndices,
                                         out ACR.CardFormatCancelMask[] assetCancelIndices,
                                         int maxCardFormats)
    {
      // Arrays are sized by maxCardFormats, and only indices 0 to 7 are filled, so a count below 8
      // throws IndexOutOfRangeException. Entries from 8 up keep the default 0, which is FormatNone
      // for the addition arrays and an unnamed 0 for the cancel arrays.
      cardholderAdditionIndices = new ACR.CardFormatMask[maxCardFormats];
      assetAdditionIndices = new ACR.CardFormatMask[maxCardFormats];
      cardholderCancelIndices = new ACR.CardFormatCancelMask[maxCardFormats];
      assetCancelIndices = new ACR.CardFormatCancelMask[maxCardFormats];

      // Index n holds the mask for slot n + 1, the same mapping the panel's Mercury index uses in
      // UpdateScpCardFormatAssociation.
      cardholderAdditionIndices[0]    = ACR.CardFormatMask.CardholderFormat1;
      cardholderAdditionIndices[1]    = ACR.CardFormatMask.CardholderFormat2;
      cardholderAdditionIndices[2]    = ACR.CardFormatMask.CardholderFormat3;
      cardholderAdditionIndices[3]    = ACR.CardFormatMask.CardholderFormat4;
      cardholderAdditionIndices[4]    = ACR.CardFormatMask.CardholderFormat5;
      cardholderAdditionIndices[5]    = ACR.CardFormatMask.CardholderFormat6;
      cardholderAdditionIndices[6]    = ACR.CardFormatMask.CardholderFormat7;
      cardholderAdditionIndices[7]    = ACR.CardFormatMask.CardholderFormat8;

      assetAdditionIndices[0]         = ACR.CardFormatMask.AssetFormat1;
      assetAdditionIndices[1]         = ACR.CardFormatMask.AssetFormat2;
      assetAdditionIndices[2]         = ACR.CardFormatMask.AssetFormat3;
      assetAdditionIndices[3]         = ACR.CardFormatMask.AssetFormat4;
      assetAdditionIndices[4]         = ACR.CardFormatMask.AssetFormat5;
      assetAdditionIndices[5]         = ACR.CardFormatMask.AssetFormat6;
      assetAdditionIndices[6]         = ACR.CardFormatMask.AssetFormat7;
      assetAdditionIndices[7]         = ACR.CardFormatMask.AssetFormat8;

      cardholderCancelIndices[0]      = ACR.CardFormatCancelMask.CardholderFormat1;
      cardholderCancelIndices[1]      = ACR.CardFormatCancelMask.CardholderFormat2;
      cardholderCancelIndices[2]      = ACR.CardFormatCancelMask.CardholderFormat3;
      cardholderCancelIndices[3]      = ACR.CardFormatCancelMask.CardholderFormat4;
      cardholderCancelIndices[4]      = ACR.CardFormatCancelMask.CardholderFormat5;
      cardholderCancelIndices[5]      = ACR.CardFormatCancelMask.CardholderFormat6;
      cardholderCancelIndices[6]      = ACR.CardFormatCancelMask.CardholderFormat7;
      cardholderCancelIndices[7]      = ACR.CardFormatCancelMask.CardholderFormat8;

      assetCancelIndices[0]           = ACR.CardFormatCancelMask.AssetFormat1;
      assetCancelIndices[1]           = ACR.CardFormatCancelMask.AssetFormat2;
      assetCancelIndices[2]           = ACR.CardFormatCancelMask.AssetFormat3;
      assetCancelIndices[3]           = ACR.CardFormatCancelMask.AssetFormat4;
      assetCancelIndices[4]           = ACR.CardFormatCancelMask.AssetFormat5;
      assetCancelIndices[5]           = ACR.CardFormatCancelMask.AssetFormat6;
      assetCancelIndices[6]           = ACR.CardFormatCancelMask.AssetFormat7;
      assetCancelIndices[7]           = ACR.CardFormatCancelMask.AssetFormat8;
    }

    public static int AssignCardFormatToScp(SCPCardFormat cardFormat)
    {
      // Returns the Mercury index the procedure assigns through its output parameter, or -1 when a
      // failure is handled without a rethrow.
      int scpCardFormatMercuryIndex = -1;

      try
      {
        using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
        {  
          SqlCommand command = new SqlCommand();
          command.CommandText = "ID_SCPCardFormatInsert";
          command.CommandType = CommandType.StoredProcedure;
          command.Connection = connection;

          SqlParameter parameter;

          // @SCP_ID smallint
          parameter = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, cardFormat.ScpId);
          command.Parameters.Add(parameter);

          // @DB_ID smallint
          parameter = new SqlParameter("@DB_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, cardFormat.CardFormatId);
          command.Parameters.Add(parameter);

          // @Mercury_Index smallint
          parameter = new SqlParameter("@Mercury_Index", SqlDbType.SmallInt);
          parameter.Direction = ParameterDirection.Output;
          command.Parameters.Add(parameter);

          connection.Open();
          command.ExecuteNonQuery();

          // Convert.ToInt32 throws InvalidCastException if the output comes back null, and that is
          // wrapped like any other failure.
          scpCardFormatMercuryIndex = Convert.ToInt32(parameter.Value);
        }
      }
      catch (Exception ex)
      {
        ex.WriteToTrace();
        UpdateDataException newEx = new UpdateDataException("Update card format assigning to SCP error.", ex);

        if (AppContext.One.ExHandler.Handle(newEx))
          throw newEx;
      }

      return scpCardFormatMercuryIndex;
    }

    public static void RemoveCardFormatFromScp(SCPCardFormat cardFormat)
    {
      // Only the panel ID, card format ID and Mercury index of the SCPCardFormat are sent;
      // failures are traced and wrapped in DeleteDataException.
      try
      {
        using (SqlConnection connection = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
        {   
          SqlCommand command = new SqlCommand();
          command.CommandText = "ID_SCPCardFormatDelete";
          command.CommandType = CommandType.StoredProcedure;
          command.Connection = connection;

          SqlParameter parameter;

          // @SCP_ID smallint
          parameter = new SqlParameter("@SCP_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, cardFormat.ScpId);
          command.Parameters.Add(parameter);

          // @DB_ID smallint
          parameter = new SqlParameter("@DB_ID", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, cardFormat.CardFormatId);
          command.Parameters.Add(parameter);

          // @Mercury_Index smallint
          parameter = new SqlParameter("@Mercury_Index", SqlDbType.SmallInt);
          SqlParamHelper.SetInt(parameter, cardFormat.MercuryIndex);
          command.Parameters.Add(parameter);

          connection.Open();
          command.ExecuteNonQuery();
        }
      }
      catch (Exception ex)
      {
        ex.WriteToTrace();
        DeleteDataException newEx = new DeleteDataException("Delete card format from SCP error.", ex);

        if (AppContext.One.ExHandler.Handle(newEx))
          throw newEx;
      }
    }

    /// <summary>
    /// Both checks pass the short ID straight to the matching static method of AccessControlReader.
    /// </summary>
    public static bool IsElevator(short acrId) 
    {
        return AccessControlReader.IsElevator(acrId); 
    }

    public static bool IsDoor(short acrId)
    {
        return AccessControlReader.IsDoor(acrId); 
    }
  #endregion
  }
}

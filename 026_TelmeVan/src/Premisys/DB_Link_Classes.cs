/*
 * Defines plain row-shape classes that LINQ to SQL fills from query results, each exposing one
 * property per result column through a Column attribute that names the backing field and the SQL
 * type. When LINQ to SQL materializes a row it writes into the field named by Storage rather than
 * calling the setter, so the setters matter only to code that assigns values afterward. Every
 * setter compares against the current field and writes only on a change, and none raises a
 * notification, so the objects keep no change-tracking state. Every value-type property is
 * nullable exactly when its DbType lacks NOT NULL.
 */
namespace TelmeVan.Premisys
{
  using System.Data.Linq.Mapping;

/// <summary>
/// Row shape with one non-null small integer and two nullable columns; no member is marked as a
/// key, so rows are only read into it and never identified by it.
/// </summary>
public class ID_AccessGroupElevatorAssignmentsResult
  {
    /// <summary>
    /// LINQ to SQL reaches this field by the string in the Storage argument, so renaming the field
    /// without changing that string breaks loading of this column.
    /// </summary>
    private short _ACR_ID;

    private int? _FloorNumber;

    private short? _TimeZone_ID;

    /// <summary>
    /// LINQ to SQL needs a public parameterless constructor so it can create the instance before
    /// writing the column values into its fields; removing or hiding it stops materialization.
    /// </summary>
    public ID_AccessGroupElevatorAssignmentsResult()
    {
    }

    /// <summary>
    /// The NOT NULL column maps to a plain short, so the property can never report a missing value;
    /// a row with zero here reads as 0 like any other number.
    /// </summary>
    [Column(Storage = "_ACR_ID", DbType = "SmallInt NOT NULL")]
    public short ACR_ID
    {
      get
      {
        return this._ACR_ID;
      }
      set
      {
        // The equality guard only skips a redundant write: assigning 5 when the field already
        // holds 5 leaves it untouched, and no other effect depends on whether the write happens.
        if ((this._ACR_ID != value))
        {
          this._ACR_ID = value;
        }
      }
    }

    /// <summary>
    /// Int without NOT NULL maps to int?, so a missing database value stays null instead of
    /// becoming 0.
    /// </summary>
    [Column(Storage = "_FloorNumber", DbType = "Int")]
    public int? FloorNumber
    {
      get
      {
        return this._FloorNumber;
      }
      set
      {
        // The comparison is lifted over nullables: a stored null against an incoming 3 compares
        // unequal and the field becomes 3, while null against null compares equal and the write is
        // skipped.
        if ((this._FloorNumber != value))
        {
          this._FloorNumber = value;
        }
      }
    }

    [Column(Storage = "_TimeZone_ID", DbType = "SmallInt")]
    public short? TimeZone_ID
    {
      get
      {
        return this._TimeZone_ID;
      }
      set
      {
        if ((this._TimeZone_ID != value))
        {
          this._TimeZone_ID = value;
        }
      }
    }
  }

  /// <summary>
  /// Two-column row shape pairing a required name with an optional 64-bit byte count.
  /// </summary>
  public class ID_DBFileInfoResult
  {

    private string _name;

    private long? _Bytes;

    public ID_DBFileInfoResult()
    {
    }

    /// <summary>
    /// CanBeNull = false tells LINQ to SQL this string column is never null, matching NOT NULL in
    /// the DbType; the CLR string itself can still be set to null by other code.
    /// </summary>
    [Column(Storage = "_name", DbType = "NVarChar(128) NOT NULL", CanBeNull = false)]
    public string name
    {
      get
      {
        return this._name;
      }
      set
      {
        // String inequality compares content ordinally, so assigning a different string object
        // with the same characters skips the write.
        if ((this._name != value))
        {
          this._name = value;
        }
      }
    }

    /// <summary>
    /// BigInt maps to long?, so counts beyond the int range fit, and a null column stays null
    /// rather than reading as 0.
    /// </summary>
    [Column(Storage = "_Bytes", DbType = "BigInt")]
    public long? Bytes
    {
      get
      {
        return this._Bytes;
      }
      set
      {
        if ((this._Bytes != value))
        {
          this._Bytes = value;
        }
      }
    }
  }

  /// <summary>
  /// Single-column row shape holding one nullable flag; callers must handle three states, true,
  /// false and null, not just two.
  /// </summary>
  public class ID_GroupHardwareFilterChildObjectPermissionResult
  {

    private bool? _GroupHardwareFilterChildObjectPermission;

    public ID_GroupHardwareFilterChildObjectPermissionResult()
    {
    }

    /// <summary>
    /// Bit maps to bool?, so a null database value is kept apart from false.
    /// </summary>
    [Column(Storage = "_GroupHardwareFilterChildObjectPermission", DbType = "Bit")]
    public bool? GroupHardwareFilterChildObjectPermission
    {
      get
      {
        return this._GroupHardwareFilterChildObjectPermission;
      }
      set
      {
        if ((this._GroupHardwareFilterChildObjectPermission != value))
        {
          this._GroupHardwareFilterChildObjectPermission = value;
        }
      }
    }
  }

  /// <summary>
  /// Single-column row shape carrying one required integer.
  /// </summary>
  public class ID_GetNextPluginDatabaseIDResult
  {

    private int _NextDatabaseID;

    public ID_GetNextPluginDatabaseIDResult()
    {
    }

    /// <summary>
    /// The NOT NULL Int column maps to a non-nullable int, so a default-constructed instance
    /// reports 0 until a row or a caller sets it.
    /// </summary>
    [Column(Storage = "_NextDatabaseID", DbType = "Int NOT NULL")]
    public int NextDatabaseID
    {
      get
      {
        return this._NextDatabaseID;
      }
      set
      {
        if ((this._NextDatabaseID != value))
        {
          this._NextDatabaseID = value;
        }
      }
    }
  }

  /// <summary>
  /// Row shape with an integer key column, a name and description, and fourteen nullable 64-bit
  /// columns, an AM and a PM value for each day from Sunday through Saturday.
  /// </summary>
  public class ID_TimePeriodsReadResult
  {

    private int _TimePeriod_ID;

    private string _Name;

    private string _Description;

    /// <summary>
    /// Each day-half field is stored as an opaque 64-bit value; nothing in this class interprets
    /// its bits, so any meaning lives with the code that reads these properties.
    /// </summary>
    private long? _SundayAM;

    private long? _SundayPM;

    private long? _MondayAM;

    private long? _MondayPM;

    private long? _TuesdayAM;

    private long? _TuesdayPM;

    private long? _WednesdayAM;

    private long? _WednesdayPM;

    private long? _ThursdayAM;

    private long? _ThursdayPM;

    private long? _FridayAM;

    private long? _FridayPM;

    private long? _SaturdayAM;

    private long? _SaturdayPM;

    public ID_TimePeriodsReadResult()
    {
    }

    /// <summary>
    /// Required Int column, non-nullable here; it is not marked as a key, so duplicate values
    /// across rows are not prevented by this class.
    /// </summary>
    [Column(Storage = "_TimePeriod_ID", DbType = "Int NOT NULL")]
    public int TimePeriod_ID
    {
      get
      {
        return this._TimePeriod_ID;
      }
      set
      {
        if ((this._TimePeriod_ID != value))
        {
          this._TimePeriod_ID = value;
        }
      }
    }

    /// <summary>
    /// Required name capped at 50 characters by the column type; the property does not check the
    /// length, so longer strings set in code are only limited by the database.
    /// </summary>
    [Column(Storage = "_Name", DbType = "NVarChar(50) NOT NULL", CanBeNull = false)]
    public string Name
    {
      get
      {
        return this._Name;
      }
      set
      {
        if ((this._Name != value))
        {
          this._Name = value;
        }
      }
    }

    /// <summary>
    /// Optional description up to 100 characters; with no CanBeNull setting it may be null.
    /// </summary>
    [Column(Storage = "_Description", DbType = "NVarChar(100)")]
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
          this._Description = value;
        }
      }
    }

    /// <summary>
    /// All fourteen day-half properties follow this pattern: BigInt mapped to long?, so a day half
    /// with no stored value reads as null rather than 0.
    /// </summary>
    [Column(Storage = "_SundayAM", DbType = "BigInt")]
    public long? SundayAM
    {
      get
      {
        return this._SundayAM;
      }
      set
      {
        if ((this._SundayAM != value))
        {
          this._SundayAM = value;
        }
      }
    }

    [Column(Storage = "_SundayPM", DbType = "BigInt")]
    public long? SundayPM
    {
      get
      {
        return this._SundayPM;
      }
      set
      {
        if ((this._SundayPM != value))
        {
          this._SundayPM = value;
        }
      }
    }

    [Column(Storage = "_MondayAM", DbType = "BigInt")]
    public long? MondayAM
    {
      get
      {
        return this._MondayAM;
      }
      set
      {
        if ((this._MondayAM != value))
        {
          this._MondayAM = value;
        }
      }
    }

    [Column(Storage = "_MondayPM", DbType = "BigInt")]
    public long? MondayPM
    {
      get
      {
        return this._MondayPM;
      }
      set
      {
        if ((this._MondayPM != value))
        {
          this._MondayPM = value;
        }
      }
    }

    [Column(Storage = "_TuesdayAM", DbType = "BigInt")]
    public long? TuesdayAM
    {
      get
      {
        return this._TuesdayAM;
      }
      set
      {
        if ((this._TuesdayAM != value))
        {
          this._TuesdayAM = value;
        }
      }
    }

    [Column(Storage = "_TuesdayPM", DbType = "BigInt")]
    public long? TuesdayPM
    {
      get
      {
        return this._TuesdayPM;
      }
      set
      {
        if ((this._TuesdayPM != value))
        {
          this._TuesdayPM = value;
        }
      }
    }

    [Column(Storage = "_WednesdayAM", DbType = "BigInt")]
    public long? WednesdayAM
    {
      get
      {
        return this._WednesdayAM;
      }
      set
      {
        if ((this._WednesdayAM != value))
        {
          this._WednesdayAM = value;
        }
      }
    }

    [Column(Storage = "_WednesdayPM", DbType = "BigInt")]
    public long? WednesdayPM
    {
      get
      {
        return this._WednesdayPM;
      }
      set
      {
        if ((this._WednesdayPM != value))
        {
          this._WednesdayPM = value;
        }
      }
    }

    [Column(Storage = "_ThursdayAM", DbType = "BigInt")]
    public long? ThursdayAM
    {
      get
      {
        return this._ThursdayAM;
      }
      set
      {
        if ((this._ThursdayAM != value))
        {
          this._ThursdayAM = value;
        }
      }
    }

    [Column(Storage = "_ThursdayPM", DbType = "BigInt")]
    public long? ThursdayPM
    {
      get
      {
        return this._ThursdayPM;
      }
      set
      {
        if ((this._ThursdayPM != value))
        {
          this._ThursdayPM = value;
        }
      }
    }

    [Column(Storage = "_FridayAM", DbType = "BigInt")]
    public long? FridayAM
    {
      get
      {
        return this._FridayAM;
      }
      set
      {
        if ((this._FridayAM != value))
        {
          this._FridayAM = value;
        }
      }
    }

    [Column(Storage = "_FridayPM", DbType = "BigInt")]
    public long? FridayPM
    {
      get
      {
        return this._FridayPM;
      }
      set
      {
        if ((this._FridayPM != value))
        {
          this._FridayPM = value;
        }
      }
    }

    [Column(Storage = "_SaturdayAM", DbType = "BigInt")]
    public long? SaturdayAM
    {
      get
      {
        return this._SaturdayAM;
      }
      set
      {
        if ((this._SaturdayAM != value))
        {
          this._SaturdayAM = value;
        }
      }
    }

    [Column(Storage = "_SaturdayPM", DbType = "BigInt")]
    public long? SaturdayPM
    {
      get
      {
        return this._SaturdayPM;
      }
      set
      {
        if ((this._SaturdayPM != value))
        {
          this._SaturdayPM = value;
        }
      }
    }
  }

  /// <summary>
  /// Row shape linking two pairs of small-integer identifiers under one integer link column, plus
  /// an optional default flag.
  /// </summary>
  public class ID_PluginPointDeviceLinkReadResult
  {

    private int _Link_ID;

    /// <summary>
    /// The four identifier fields are all NOT NULL SmallInt columns, so each holds a value in the
    /// short range of -32768 to 32767 and cannot be absent.
    /// </summary>
    private short _Namespace_ID;

    private short _Node_ID;

    private short _PluginDeviceNamespace_ID;

    private short _PluginDeviceNode_ID;

    /// <summary>
    /// Nullable Bit, so a link row may report true, false or no value for this flag.
    /// </summary>
    private bool? _IsDefault;

    public ID_PluginPointDeviceLinkReadResult()
    {
    }

    /// <summary>
    /// Required Int column read as a plain int; like the other classes here it carries no key
    /// marking.
    /// </summary>
    [Column(Storage = "_Link_ID", DbType = "Int NOT NULL")]
    public int Link_ID
    {
      get
      {
        return this._Link_ID;
      }
      set
      {
        if ((this._Link_ID != value))
        {
          this._Link_ID = value;
        }
      }
    }

    [Column(Storage = "_Namespace_ID", DbType = "SmallInt NOT NULL")]
    public short Namespace_ID
    {
      get
      {
        return this._Namespace_ID;
      }
      set
      {
        if ((this._Namespace_ID != value))
        {
          this._Namespace_ID = value;
        }
      }
    }

    [Column(Storage = "_Node_ID", DbType = "SmallInt NOT NULL")]
    public short Node_ID
    {
      get
      {
        return this._Node_ID;
      }
      set
      {
        if ((this._Node_ID != value))
        {
          this._Node_ID = value;
        }
      }
    }

    [Column(Storage = "_PluginDeviceNamespace_ID", DbType = "SmallInt NOT NULL")]
    public short PluginDeviceNamespace_ID
    {
      get
      {
        return this._PluginDeviceNamespace_ID;
      }
      set
      {
        if ((this._PluginDeviceNamespace_ID != value))
        {
          this._PluginDeviceNamespace_ID = value;
        }
      }
    }

    [Column(Storage = "_PluginDeviceNode_ID", DbType = "SmallInt NOT NULL")]
    public short PluginDeviceNode_ID
    {
      get
      {
        return this._PluginDeviceNode_ID;
      }
      set
      {
        if ((this._PluginDeviceNode_ID != value))
        {
          this._PluginDeviceNode_ID = value;
        }
      }
    }

    [Column(Storage = "_IsDefault", DbType = "Bit")]
    public bool? IsDefault
    {
      get
      {
        return this._IsDefault;
      }
      set
      {
        if ((this._IsDefault != value))
        {
          this._IsDefault = value;
        }
      }
    }
  }

  /// <summary>
  /// Row shape with mostly nullable identifier, position, size and type columns, one required
  /// small-integer id and one required floating-point angle.
  /// </summary>
  public class ID_MapIconReadResult
  {

    private short? _Map_ID;

    /// <summary>
    /// The only required identifier in this class; every other short and int member here is
    /// nullable.
    /// </summary>
    private short _Map_Icon_ID;

    private short? _Node_ID;

    private short? _NameSpace_ID;

    private short? _SubType_ID;

    private short? _SCP_ID;

    /// <summary>
    /// Paired with _Y; both are nullable SmallInt columns, so one may be null while the other has a
    /// value.
    /// </summary>
    private short? _X;

    private short? _Y;

    /// <summary>
    /// Int columns mapped to int?, wider than the SmallInt fields above, so values outside the
    /// short range still fit.
    /// </summary>
    private int? _Height;

    private int? _Width;

    private int? _LabelPosition;

    private int? _IconType;

    private int? _MercuryIndex;

    /// <summary>
    /// Float NOT NULL maps to a non-nullable double, so a new instance reports 0.0 until a row or a
    /// caller sets it.
    /// </summary>
    private double _RotateAngle;

    public ID_MapIconReadResult()
    {
    }

    [Column(Storage = "_Map_ID", DbType = "SmallInt")]
    public short? Map_ID
    {
      get
      {
        return this._Map_ID;
      }
      set
      {
        if ((this._Map_ID != value))
        {
          this._Map_ID = value;
        }
      }
    }

    [Column(Storage = "_Map_Icon_ID", DbType = "SmallInt NOT NULL")]
    public short Map_Icon_ID
    {
      get
      {
        return this._Map_Icon_ID;
      }
      set
      {
        if ((this._Map_Icon_ID != value))
        {
          this._Map_Icon_ID = value;
        }
      }
    }

    [Column(Storage = "_Node_ID", DbType = "SmallInt")]
    public short? Node_ID
    {
      get
      {
        return this._Node_ID;
      }
      set
      {
        if ((this._Node_ID != value))
        {
          this._Node_ID = value;
        }
      }
    }

    [Column(Storage = "_NameSpace_ID", DbType = "SmallInt")]
    public short? NameSpace_ID
    {
      get
      {
        return this._NameSpace_ID;
      }
      set
      {
        if ((this._NameSpace_ID != value))
        {
          this._NameSpace_ID = value;
        }
      }
    }

    [Column(Storage = "_SubType_ID", DbType = "SmallInt")]
    public short? SubType_ID
    {
      get
      {
        return this._SubType_ID;
      }
      set
      {
        if ((this._SubType_ID != value))
        {
          this._SubType_ID = value;
        }
      }
    }

    [Column(Storage = "_SCP_ID", DbType = "SmallInt")]
    public short? SCP_ID
    {
      get
      {
        return this._SCP_ID;
      }
      set
      {
        if ((this._SCP_ID != value))
        {
          this._SCP_ID = value;
        }
      }
    }

    [Column(Storage = "_X", DbType = "SmallInt")]
    public short? X
    {
      get
      {
        return this._X;
      }
      set
      {
        if ((this._X != value))
        {
          this._X = value;
        }
      }
    }

    [Column(Storage = "_Y", DbType = "SmallInt")]
    public short? Y
    {
      get
      {
        return this._Y;
      }
      set
      {
        if ((this._Y != value))
        {
          this._Y = value;
        }
      }
    }

    [Column(Storage = "_Height", DbType = "Int")]
    public int? Height
    {
      get
      {
        return this._Height;
      }
      set
      {
        if ((this._Height != value))
        {
          this._Height = value;
        }
      }
    }

    [Column(Storage = "_Width", DbType = "Int")]
    public int? Width
    {
      get
      {
        return this._Width;
      }
      set
      {
        if ((this._Width != value))
        {
          this._Width = value;
        }
      }
    }

    [Column(Storage = "_LabelPosition", DbType = "Int")]
    public int? LabelPosition
    {
      get
      {
        return this._LabelPosition;
      }
      set
      {
        if ((this._LabelPosition != value))
        {
          this._LabelPosition = value;
        }
      }
    }

    [Column(Storage = "_IconType", DbType = "Int")]
    public int? IconType
    {
      get
      {
        return this._IconType;
      }
      set
      {
        if ((this._IconType != value))
        {
          this._IconType = value;
        }
      }
    }

    [Column(Storage = "_MercuryIndex", DbType = "Int")]
    public int? MercuryIndex
    {
      get
      {
        return this._MercuryIndex;
      }
      set
      {
        if ((this._MercuryIndex != value))
        {
          this._MercuryIndex = value;
        }
      }
    }

    [Column(Storage = "_RotateAngle", DbType = "Float NOT NULL")]
    public double RotateAngle
    {
      get
      {
        return this._RotateAngle;
      }
      set
      {
        // Double inequality treats NaN as unequal to itself, so assigning NaN always writes even
        // when the field already holds NaN; other values skip the write when equal.
        if ((this._RotateAngle != value))
        {
          this._RotateAngle = value;
        }
      }
    }
  }
/// <summary>
/// Row shape with a required small-integer column, optional name and description, and two nullable
/// flags.
/// </summary>
public class ID_AcrControlFlagLookupResult
{

private short _AcrControlFlag;

private string _Name;

private string _Description;

private bool? _IsVisible;

private bool? _DefaultValue;

public ID_AcrControlFlagLookupResult()
{
}

/// <summary>
/// The one required column in this class; it maps to a plain short in the range -32768 to 32767.
/// </summary>
[Column(Storage="_AcrControlFlag", DbType="SmallInt NOT NULL")]
public short AcrControlFlag
{
get
{
return this._AcrControlFlag;
}
set
{
if ((this._AcrControlFlag != value))
{
this._AcrControlFlag = value;
}
}
}

/// <summary>
/// Unlike the Name in ID_TimePeriodsReadResult, this column has no NOT NULL and no CanBeNull
/// setting, so rows may deliver a null name.
/// </summary>
[Column(Storage="_Name", DbType="NVarChar(50)")]
public string Name
{
get
{
return this._Name;
}
set
{
if ((this._Name != value))
{
this._Name = value;
}
}
}

/// <summary>
/// Optional text limited to 150 characters by the column type; the setter does not enforce the
/// limit.
/// </summary>
[Column(Storage="_Description", DbType="NVarChar(150)")]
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
this._Description = value;
}
}
}

/// <summary>
/// Nullable Bit, so callers must treat null separately from false when reading this flag.
/// </summary>
[Column(Storage="_IsVisible", DbType="Bit")]
public bool? IsVisible
{
get
{
return this._IsVisible;
}
set
{
if ((this._IsVisible != value))
{
this._IsVisible = value;
}
}
}

/// <summary>
/// Also a nullable Bit; a null here is kept as null, not turned into false.
/// </summary>
[Column(Storage="_DefaultValue", DbType="Bit")]
public bool? DefaultValue
{
get
{
return this._DefaultValue;
}
set
{
if ((this._DefaultValue != value))
{
this._DefaultValue = value;
}
}
}
}
}

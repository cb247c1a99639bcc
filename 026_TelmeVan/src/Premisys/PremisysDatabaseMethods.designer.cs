namespace TelmeVan.Premisys
{
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System.Data;
    using System;





public class ID_GetLFIByLabelIDResult
{
    private int _lfi_id;
    private System.Nullable<bool> _IsField;
    private string _separator_text;
    private string _field;
    private string _table_name;
    private int _order_id;
    private int _label_id;
    private System.Nullable<int> _pad_length;
    private System.Nullable<char> _right_pad;
    private System.Nullable<char> _left_pad;
    
    public ID_GetLFIByLabelIDResult()
    {
    }

    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_lfi_id", DbType="Int NOT NULL")]
    public int lfi_id
    {
        get
        {
            return this._lfi_id;
        }
        set
        {
            if ((this._lfi_id != value))
            {
                this._lfi_id = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsField", DbType="Bit")]
    public System.Nullable<bool> IsField
    {
        get
        {
            return this._IsField;
        }
        set
        {
            if ((this._IsField != value))
            {
                this._IsField = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_separator_text", DbType="NVarChar(255)")]
    public string separator_text
    {
        get
        {
            return this._separator_text;
        }
        set
        {
            if ((this._separator_text != value))
            {
                this._separator_text = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_field", DbType="NVarChar(100)")]
    public string field
    {
        get
        {
            return this._field;
        }
        set
        {
            if ((this._field != value))
            {
                this._field = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_table_name", DbType="NVarChar(100)")]
    public string table_name
    {
        get
        {
            return this._table_name;
        }
        set
        {
            if ((this._table_name != value))
            {
                this._table_name = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_order_id", DbType="Int NOT NULL")]
    public int order_id
    {
        get
        {
            return this._order_id;
        }
        set
        {
            if ((this._order_id != value))
            {
                this._order_id = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_label_id", DbType="Int NOT NULL")]
    public int label_id
    {
        get
        {
            return this._label_id;
        }
        set
        {
            if ((this._label_id != value))
            {
                this._label_id = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_pad_length", DbType="Int")]
    public System.Nullable<int> pad_length
    {
        get
        {
            return this._pad_length;
        }
        set
        {
            if ((this._pad_length != value))
            {
                this._pad_length = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_right_pad", DbType="NChar(1)")]
    public System.Nullable<char> right_pad
    {
        get
        {
            return this._right_pad;
        }
        set
        {
            if ((this._right_pad != value))
            {
                this._right_pad = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_left_pad", DbType="NChar(1)")]
    public System.Nullable<char> left_pad
    {
        get
        {
            return this._left_pad;
        }
        set
        {
            if ((this._left_pad != value))
            {
                this._left_pad = value;
            }
        }
    }
}

public class ID_GetMercuryIndexForDatabaseIDResult
{
    
    private System.Nullable<short> _MercuryIndex;
    
    public ID_GetMercuryIndexForDatabaseIDResult()
    {
    }

    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MercuryIndex", DbType="SmallInt")]
    public System.Nullable<short> MercuryIndex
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
}

public class ID_GetRotationValuesResult
{
    
    private int _RotationValue;
    
    public ID_GetRotationValuesResult()
    {
    }

    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RotationValue", DbType="Int NOT NULL")]
    public int RotationValue
    {
        get
        {
            return this._RotationValue;
        }
        set
        {
            if ((this._RotationValue != value))
            {
                this._RotationValue = value;
            }
        }
    }
}

public class ID_GetTimePeriodResult
{
    private string _Name;
    private System.Data.Linq.Binary _Data;
    private string _Description;
    
    public ID_GetTimePeriodResult()
    {
    }

    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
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
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Data", DbType="VarBinary(5000) NOT NULL", CanBeNull=false)]
    public System.Data.Linq.Binary Data
    {
        get
        {
            return this._Data;
        }
        set
        {
            if ((this._Data != value))
            {
                this._Data = value;
            }
        }
    }

    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(100)")]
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
}


public class ID_GetTransactionTypeForSourceTypeResult
{
    private short _TransactionType_ID;
    private string _Name;
    private string _Description;
    
    public ID_GetTransactionTypeForSourceTypeResult()
    {
    }

    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt NOT NULL")]
    public short TransactionType_ID
    {
        get
        {
            return this._TransactionType_ID;
        }
        set
        {
            if ((this._TransactionType_ID != value))
            {
                this._TransactionType_ID = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(75)")]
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
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(150)")]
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
}

public class ID_GetUserLayoutsByIDResult
{
    
    private int _layout_id;
    private string _Name;
    private int _BadgeLogicID;
    private System.Data.Linq.Binary _Layout;
    
    public ID_GetUserLayoutsByIDResult()
    {
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_layout_id", DbType="Int NOT NULL")]
    public int layout_id
    {
        get
        {
            return this._layout_id;
        }
        set
        {
            if ((this._layout_id != value))
            {
                this._layout_id = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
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
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeLogicID", DbType="Int NOT NULL")]
    public int BadgeLogicID
    {
        get
        {
            return this._BadgeLogicID;
        }
        set
        {
            if ((this._BadgeLogicID != value))
            {
                this._BadgeLogicID = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Layout", DbType="Image NOT NULL", CanBeNull=false)]
    public System.Data.Linq.Binary Layout
    {
        get
        {
            return this._Layout;
        }
        set
        {
            if ((this._Layout != value))
            {
                this._Layout = value;
            }
        }
    }
}

public class ID_GetUserTimePeriodsByIDResult
{
    
    private string _time_period;
    
    public ID_GetUserTimePeriodsByIDResult()
    {
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_time_period", DbType="NVarChar(100)")]
    public string time_period
    {
        get
        {
            return this._time_period;
        }
        set
        {
            if ((this._time_period != value))
            {
                this._time_period = value;
            }
        }
    }
}

public class ID_GMTRegionReadResult
{
    
    private short _GMT_ID;
    private int _GMT_Offset;
    private string _Description;
    
    public ID_GMTRegionReadResult()
    {
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GMT_ID", DbType="SmallInt NOT NULL")]
    public short GMT_ID
    {
        get
        {
            return this._GMT_ID;
        }
        set
        {
            if ((this._GMT_ID != value))
            {
                this._GMT_ID = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GMT_Offset", DbType="Int NOT NULL")]
    public int GMT_Offset
    {
        get
        {
            return this._GMT_Offset;
        }
        set
        {
            if ((this._GMT_Offset != value))
            {
                this._GMT_Offset = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(50)")]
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
}


public class ID_HolidayLookupResult
{
    
    private short _SCP_ID;
    private short _Mercury_Index;
    private short _Holiday_ID;
    private string _Name;
    private string _Description;
    
    public ID_HolidayLookupResult()
    {
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
    public short SCP_ID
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
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Index", DbType="SmallInt NOT NULL")]
    public short Mercury_Index
    {
        get
        {
            return this._Mercury_Index;
        }
        set
        {
            if ((this._Mercury_Index != value))
            {
                this._Mercury_Index = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Holiday_ID", DbType="SmallInt NOT NULL")]
    public short Holiday_ID
    {
        get
        {
            return this._Holiday_ID;
        }
        set
        {
            if ((this._Holiday_ID != value))
            {
                this._Holiday_ID = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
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
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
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
}

public class ID_HolidayReadResult
{
    
    private short _Holiday_ID;
    private System.Nullable<short> _DayMask;
    private System.Nullable<System.DateTime> _Holiday_Date;
    private System.Nullable<short> _Duration;
    
    public ID_HolidayReadResult()
    {
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Holiday_ID", DbType="SmallInt NOT NULL")]
    public short Holiday_ID
    {
        get
        {
            return this._Holiday_ID;
        }
        set
        {
            if ((this._Holiday_ID != value))
            {
                this._Holiday_ID = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DayMask", DbType="SmallInt")]
    public System.Nullable<short> DayMask
    {
        get
        {
            return this._DayMask;
        }
        set
        {
            if ((this._DayMask != value))
            {
                this._DayMask = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Holiday_Date", DbType="DateTime")]
    public System.Nullable<System.DateTime> Holiday_Date
    {
        get
        {
            return this._Holiday_Date;
        }
        set
        {
            if ((this._Holiday_Date != value))
            {
                this._Holiday_Date = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Duration", DbType="SmallInt")]
    public System.Nullable<short> Duration
    {
        get
        {
            return this._Duration;
        }
        set
        {
            if ((this._Duration != value))
            {
                this._Duration = value;
            }
        }
    }
}

public class ID_IconDisplayStateLookupResult
{
    
    private short _Display_State_ID;
    private string _Name;
    private string _Description;
    private short _Icon_ID;
    
    public ID_IconDisplayStateLookupResult()
    {
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Display_State_ID", DbType="SmallInt NOT NULL")]
    public short Display_State_ID
    {
        get
        {
            return this._Display_State_ID;
        }
        set
        {
            if ((this._Display_State_ID != value))
            {
                this._Display_State_ID = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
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
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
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
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Icon_ID", DbType="SmallInt NOT NULL")]
    public short Icon_ID
    {
        get
        {
            return this._Icon_ID;
        }
        set
        {
            if ((this._Icon_ID != value))
            {
                this._Icon_ID = value;
            }
        }
    }
}

public class ID_IconReadResult
{
    
    private short _Icon_ID;
    private string _FileName;
    private string _FullPath;
    private System.Data.Linq.Binary _IconImage;
    private System.Data.Linq.Binary _Thumbnail;
    private System.Nullable<bool> _DBStore;
    
    public ID_IconReadResult()
    {
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Icon_ID", DbType="SmallInt NOT NULL")]
    public short Icon_ID
    {
        get
        {
            return this._Icon_ID;
        }
        set
        {
            if ((this._Icon_ID != value))
            {
                this._Icon_ID = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FileName", DbType="NVarChar(255)")]
    public string FileName
    {
        get
        {
            return this._FileName;
        }
        set
        {
            if ((this._FileName != value))
            {
                this._FileName = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FullPath", DbType="NVarChar(255)")]
    public string FullPath
    {
        get
        {
            return this._FullPath;
        }
        set
        {
            if ((this._FullPath != value))
            {
                this._FullPath = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IconImage", DbType="Image")]
    public System.Data.Linq.Binary IconImage
    {
        get
        {
            return this._IconImage;
        }
        set
        {
            if ((this._IconImage != value))
            {
                this._IconImage = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Thumbnail", DbType="Image")]
    public System.Data.Linq.Binary Thumbnail
    {
        get
        {
            return this._Thumbnail;
        }
        set
        {
            if ((this._Thumbnail != value))
            {
                this._Thumbnail = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DBStore", DbType="Bit")]
    public System.Nullable<bool> DBStore
    {
        get
        {
            return this._DBStore;
        }
        set
        {
            if ((this._DBStore != value))
            {
                this._DBStore = value;
            }
        }
    }
}

public class ID_IconStateReadResult
{
    
    private string _State;
    private string _UI_ID;
    private string _TypeName;
    private short _Display_State_ID;
    private short _NameSpace_ID;
    private short _Icon_ID;
    
    public ID_IconStateReadResult()
    {
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_State", DbType="NVarChar(255)")]
    public string State
    {
        get
        {
            return this._State;
        }
        set
        {
            if ((this._State != value))
            {
                this._State = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UI_ID", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
    public string UI_ID
    {
        get
        {
            return this._UI_ID;
        }
        set
        {
            if ((this._UI_ID != value))
            {
                this._UI_ID = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TypeName", DbType="NVarChar(255)")]
    public string TypeName
    {
        get
        {
            return this._TypeName;
        }
        set
        {
            if ((this._TypeName != value))
            {
                this._TypeName = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Display_State_ID", DbType="SmallInt NOT NULL")]
    public short Display_State_ID
    {
        get
        {
            return this._Display_State_ID;
        }
        set
        {
            if ((this._Display_State_ID != value))
            {
                this._Display_State_ID = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt NOT NULL")]
    public short NameSpace_ID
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
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Icon_ID", DbType="SmallInt NOT NULL")]
    public short Icon_ID
    {
        get
        {
            return this._Icon_ID;
        }
        set
        {
            if ((this._Icon_ID != value))
            {
                this._Icon_ID = value;
            }
        }
    }
}

public class ID_InputReadResult
{
    
    private short _Input_ID;
    private short _SIO_ID;
    private System.Nullable<short> _SCP_ID;
    private short _Mercury_Input_Index;
    private System.Nullable<short> _ICVT_ID;
    private System.Nullable<short> _Debounce;
    private System.Nullable<short> _Hold_Time;
    
    public ID_InputReadResult()
    {
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Input_ID", DbType="SmallInt NOT NULL")]
    public short Input_ID
    {
        get
        {
            return this._Input_ID;
        }
        set
        {
            if ((this._Input_ID != value))
            {
                this._Input_ID = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIO_ID", DbType="SmallInt NOT NULL")]
    public short SIO_ID
    {
        get
        {
            return this._SIO_ID;
        }
        set
        {
            if ((this._SIO_ID != value))
            {
                this._SIO_ID = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
    public System.Nullable<short> SCP_ID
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
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Input_Index", DbType="SmallInt NOT NULL")]
    public short Mercury_Input_Index
    {
        get
        {
            return this._Mercury_Input_Index;
        }
        set
        {
            if ((this._Mercury_Input_Index != value))
            {
                this._Mercury_Input_Index = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ICVT_ID", DbType="SmallInt")]
    public System.Nullable<short> ICVT_ID
    {
        get
        {
            return this._ICVT_ID;
        }
        set
        {
            if ((this._ICVT_ID != value))
            {
                this._ICVT_ID = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Debounce", DbType="SmallInt")]
    public System.Nullable<short> Debounce
    {
        get
        {
            return this._Debounce;
        }
        set
        {
            if ((this._Debounce != value))
            {
                this._Debounce = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Hold_Time", DbType="SmallInt")]
    public System.Nullable<short> Hold_Time
    {
        get
        {
            return this._Hold_Time;
        }
        set
        {
            if ((this._Hold_Time != value))
            {
                this._Hold_Time = value;
            }
        }
    }
}

public class ID_LanguageLookupResult
{
    
    private short _Language_ID;
    private string _Name;
    private string _Description;
    private System.Nullable<int> _LCID;
    private string _LookupServer;
    private string _LookupDatabase;
    private string _LookupUser;
    private string _LookupPassword;
    private System.Nullable<bool> _Available;
    private string _CultureName;
    private System.Nullable<short> _ImageIndex;
    
    public ID_LanguageLookupResult()
    {
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Language_ID", DbType="SmallInt NOT NULL")]
    public short Language_ID
    {
        get
        {
            return this._Language_ID;
        }
        set
        {
            if ((this._Language_ID != value))
            {
                this._Language_ID = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50)")]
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
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(150)")]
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
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LCID", DbType="Int")]
    public System.Nullable<int> LCID
    {
        get
        {
            return this._LCID;
        }
        set
        {
            if ((this._LCID != value))
            {
                this._LCID = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LookupServer", DbType="NVarChar(100)")]
    public string LookupServer
    {
        get
        {
            return this._LookupServer;
        }
        set
        {
            if ((this._LookupServer != value))
            {
                this._LookupServer = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LookupDatabase", DbType="NVarChar(100)")]
    public string LookupDatabase
    {
        get
        {
            return this._LookupDatabase;
        }
        set
        {
            if ((this._LookupDatabase != value))
            {
                this._LookupDatabase = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LookupUser", DbType="NVarChar(50)")]
    public string LookupUser
    {
        get
        {
            return this._LookupUser;
        }
        set
        {
            if ((this._LookupUser != value))
            {
                this._LookupUser = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LookupPassword", DbType="NVarChar(50)")]
    public string LookupPassword
    {
        get
        {
            return this._LookupPassword;
        }
        set
        {
            if ((this._LookupPassword != value))
            {
                this._LookupPassword = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Available", DbType="Bit")]
    public System.Nullable<bool> Available
    {
        get
        {
            return this._Available;
        }
        set
        {
            if ((this._Available != value))
            {
                this._Available = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CultureName", DbType="NVarChar(50)")]
    public string CultureName
    {
        get
        {
            return this._CultureName;
        }
        set
        {
            if ((this._CultureName != value))
            {
                this._CultureName = value;
            }
        }
    }
    
    [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ImageIndex", DbType="SmallInt")]
    public System.Nullable<short> ImageIndex
    {
        get
        {
            return this._ImageIndex;
        }
        set
        {
            if ((this._ImageIndex != value))
            {
                this._ImageIndex = value;
            }
        }
    }
}
#pragma warning restore 1591
}
#pragma warning restore 1591

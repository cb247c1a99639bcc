namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;

	public class ID_ACRLookupResult
	{
		private short _ACR_ID;

		private System.Nullable<short> _SCP_ID;

		private System.Nullable<short> _Mercury_ACR_Index;

		private System.Nullable<short> _Reader_Cfg_ID;

		private System.Nullable<short> _Pair_ACR_ID;

		private System.Nullable<short> _Reader_SIO_ID;

		private System.Nullable<short> _Reader_Reader_ID;

		private System.Nullable<short> _Strike_SIO_ID;

		private System.Nullable<short> _Strike_Output_ID;

		private System.Nullable<short> _Strike_Min_Time;

		private System.Nullable<short> _Strike_Max_Time;

		private System.Nullable<short> _StrikeMode_ID;

		private System.Nullable<short> _Door_SIO_ID;

		private System.Nullable<short> _Door_Input_ID;

		private System.Nullable<short> _Door_Hold_Open_Time;

		private System.Nullable<short> _REX0_SIO_ID;

		private System.Nullable<short> _REX0_Input_ID;

		private System.Nullable<short> _REX1_SIO_ID;

		private System.Nullable<short> _REX1_Input_ID;

		private System.Nullable<short> _Alt_Reader_SIO_ID;

		private System.Nullable<short> _Alt_Reader_Reader_ID;

		private System.Nullable<short> _Alt_Reader_Cfg_ID;

		private System.Nullable<short> _CDFormatFlag;

		private System.Nullable<short> _Anti_Passback_Mode_ID;

		private System.Nullable<short> _Anti_Passback_Area_In_ID;

		private System.Nullable<short> _Anti_Passback_Area_to_ID;

		private System.Nullable<short> _AcrControlFlags;

		private System.Nullable<short> _Offline_Mode_ID;

		private System.Nullable<short> _Default_Mode_ID;

		private System.Nullable<short> _LEDMode_ID;

		private System.Nullable<short> _Pre_Held_Open_Alarm;

		private System.Nullable<short> _Anti_Passback_Delay;

		private System.Nullable<short> _ADA_Door_Strike_Time;

		private System.Nullable<short> _ADA_Door_Hold_Open_Time;

		private System.Nullable<short> _RexTimeZoneMask;

		private System.Nullable<short> _RexTimeZoneMaskLast;

		private string _Name;

		private string _Description;

		public ID_ACRLookupResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ACR_ID", DbType="SmallInt NOT NULL")]
		public short ACR_ID
		{
			get
			{
				return this._ACR_ID;
			}
			set
			{
				if ((this._ACR_ID != value))
				{
					this._ACR_ID = value;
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_ACR_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_ACR_Index
		{
			get
			{
				return this._Mercury_ACR_Index;
			}
			set
			{
				if ((this._Mercury_ACR_Index != value))
				{
					this._Mercury_ACR_Index = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reader_Cfg_ID", DbType="SmallInt")]
		public System.Nullable<short> Reader_Cfg_ID
		{
			get
			{
				return this._Reader_Cfg_ID;
			}
			set
			{
				if ((this._Reader_Cfg_ID != value))
				{
					this._Reader_Cfg_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Pair_ACR_ID", DbType="SmallInt")]
		public System.Nullable<short> Pair_ACR_ID
		{
			get
			{
				return this._Pair_ACR_ID;
			}
			set
			{
				if ((this._Pair_ACR_ID != value))
				{
					this._Pair_ACR_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reader_SIO_ID", DbType="SmallInt")]
		public System.Nullable<short> Reader_SIO_ID
		{
			get
			{
				return this._Reader_SIO_ID;
			}
			set
			{
				if ((this._Reader_SIO_ID != value))
				{
					this._Reader_SIO_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reader_Reader_ID", DbType="SmallInt")]
		public System.Nullable<short> Reader_Reader_ID
		{
			get
			{
				return this._Reader_Reader_ID;
			}
			set
			{
				if ((this._Reader_Reader_ID != value))
				{
					this._Reader_Reader_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Strike_SIO_ID", DbType="SmallInt")]
		public System.Nullable<short> Strike_SIO_ID
		{
			get
			{
				return this._Strike_SIO_ID;
			}
			set
			{
				if ((this._Strike_SIO_ID != value))
				{
					this._Strike_SIO_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Strike_Output_ID", DbType="SmallInt")]
		public System.Nullable<short> Strike_Output_ID
		{
			get
			{
				return this._Strike_Output_ID;
			}
			set
			{
				if ((this._Strike_Output_ID != value))
				{
					this._Strike_Output_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Strike_Min_Time", DbType="SmallInt")]
		public System.Nullable<short> Strike_Min_Time
		{
			get
			{
				return this._Strike_Min_Time;
			}
			set
			{
				if ((this._Strike_Min_Time != value))
				{
					this._Strike_Min_Time = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Strike_Max_Time", DbType="SmallInt")]
		public System.Nullable<short> Strike_Max_Time
		{
			get
			{
				return this._Strike_Max_Time;
			}
			set
			{
				if ((this._Strike_Max_Time != value))
				{
					this._Strike_Max_Time = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StrikeMode_ID", DbType="SmallInt")]
		public System.Nullable<short> StrikeMode_ID
		{
			get
			{
				return this._StrikeMode_ID;
			}
			set
			{
				if ((this._StrikeMode_ID != value))
				{
					this._StrikeMode_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Door_SIO_ID", DbType="SmallInt")]
		public System.Nullable<short> Door_SIO_ID
		{
			get
			{
				return this._Door_SIO_ID;
			}
			set
			{
				if ((this._Door_SIO_ID != value))
				{
					this._Door_SIO_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Door_Input_ID", DbType="SmallInt")]
		public System.Nullable<short> Door_Input_ID
		{
			get
			{
				return this._Door_Input_ID;
			}
			set
			{
				if ((this._Door_Input_ID != value))
				{
					this._Door_Input_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Door_Hold_Open_Time", DbType="SmallInt")]
		public System.Nullable<short> Door_Hold_Open_Time
		{
			get
			{
				return this._Door_Hold_Open_Time;
			}
			set
			{
				if ((this._Door_Hold_Open_Time != value))
				{
					this._Door_Hold_Open_Time = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_REX0_SIO_ID", DbType="SmallInt")]
		public System.Nullable<short> REX0_SIO_ID
		{
			get
			{
				return this._REX0_SIO_ID;
			}
			set
			{
				if ((this._REX0_SIO_ID != value))
				{
					this._REX0_SIO_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_REX0_Input_ID", DbType="SmallInt")]
		public System.Nullable<short> REX0_Input_ID
		{
			get
			{
				return this._REX0_Input_ID;
			}
			set
			{
				if ((this._REX0_Input_ID != value))
				{
					this._REX0_Input_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_REX1_SIO_ID", DbType="SmallInt")]
		public System.Nullable<short> REX1_SIO_ID
		{
			get
			{
				return this._REX1_SIO_ID;
			}
			set
			{
				if ((this._REX1_SIO_ID != value))
				{
					this._REX1_SIO_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_REX1_Input_ID", DbType="SmallInt")]
		public System.Nullable<short> REX1_Input_ID
		{
			get
			{
				return this._REX1_Input_ID;
			}
			set
			{
				if ((this._REX1_Input_ID != value))
				{
					this._REX1_Input_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Alt_Reader_SIO_ID", DbType="SmallInt")]
		public System.Nullable<short> Alt_Reader_SIO_ID
		{
			get
			{
				return this._Alt_Reader_SIO_ID;
			}
			set
			{
				if ((this._Alt_Reader_SIO_ID != value))
				{
					this._Alt_Reader_SIO_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Alt_Reader_Reader_ID", DbType="SmallInt")]
		public System.Nullable<short> Alt_Reader_Reader_ID
		{
			get
			{
				return this._Alt_Reader_Reader_ID;
			}
			set
			{
				if ((this._Alt_Reader_Reader_ID != value))
				{
					this._Alt_Reader_Reader_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Alt_Reader_Cfg_ID", DbType="SmallInt")]
		public System.Nullable<short> Alt_Reader_Cfg_ID
		{
			get
			{
				return this._Alt_Reader_Cfg_ID;
			}
			set
			{
				if ((this._Alt_Reader_Cfg_ID != value))
				{
					this._Alt_Reader_Cfg_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CDFormatFlag", DbType="SmallInt")]
		public System.Nullable<short> CDFormatFlag
		{
			get
			{
				return this._CDFormatFlag;
			}
			set
			{
				if ((this._CDFormatFlag != value))
				{
					this._CDFormatFlag = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Anti_Passback_Mode_ID", DbType="SmallInt")]
		public System.Nullable<short> Anti_Passback_Mode_ID
		{
			get
			{
				return this._Anti_Passback_Mode_ID;
			}
			set
			{
				if ((this._Anti_Passback_Mode_ID != value))
				{
					this._Anti_Passback_Mode_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Anti_Passback_Area_In_ID", DbType="SmallInt")]
		public System.Nullable<short> Anti_Passback_Area_In_ID
		{
			get
			{
				return this._Anti_Passback_Area_In_ID;
			}
			set
			{
				if ((this._Anti_Passback_Area_In_ID != value))
				{
					this._Anti_Passback_Area_In_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Anti_Passback_Area_to_ID", DbType="SmallInt")]
		public System.Nullable<short> Anti_Passback_Area_to_ID
		{
			get
			{
				return this._Anti_Passback_Area_to_ID;
			}
			set
			{
				if ((this._Anti_Passback_Area_to_ID != value))
				{
					this._Anti_Passback_Area_to_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AcrControlFlags", DbType="SmallInt")]
		public System.Nullable<short> AcrControlFlags
		{
			get
			{
				return this._AcrControlFlags;
			}
			set
			{
				if ((this._AcrControlFlags != value))
				{
					this._AcrControlFlags = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Offline_Mode_ID", DbType="SmallInt")]
		public System.Nullable<short> Offline_Mode_ID
		{
			get
			{
				return this._Offline_Mode_ID;
			}
			set
			{
				if ((this._Offline_Mode_ID != value))
				{
					this._Offline_Mode_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Default_Mode_ID", DbType="SmallInt")]
		public System.Nullable<short> Default_Mode_ID
		{
			get
			{
				return this._Default_Mode_ID;
			}
			set
			{
				if ((this._Default_Mode_ID != value))
				{
					this._Default_Mode_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LEDMode_ID", DbType="SmallInt")]
		public System.Nullable<short> LEDMode_ID
		{
			get
			{
				return this._LEDMode_ID;
			}
			set
			{
				if ((this._LEDMode_ID != value))
				{
					this._LEDMode_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Pre_Held_Open_Alarm", DbType="SmallInt")]
		public System.Nullable<short> Pre_Held_Open_Alarm
		{
			get
			{
				return this._Pre_Held_Open_Alarm;
			}
			set
			{
				if ((this._Pre_Held_Open_Alarm != value))
				{
					this._Pre_Held_Open_Alarm = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Anti_Passback_Delay", DbType="SmallInt")]
		public System.Nullable<short> Anti_Passback_Delay
		{
			get
			{
				return this._Anti_Passback_Delay;
			}
			set
			{
				if ((this._Anti_Passback_Delay != value))
				{
					this._Anti_Passback_Delay = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ADA_Door_Strike_Time", DbType="SmallInt")]
		public System.Nullable<short> ADA_Door_Strike_Time
		{
			get
			{
				return this._ADA_Door_Strike_Time;
			}
			set
			{
				if ((this._ADA_Door_Strike_Time != value))
				{
					this._ADA_Door_Strike_Time = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ADA_Door_Hold_Open_Time", DbType="SmallInt")]
		public System.Nullable<short> ADA_Door_Hold_Open_Time
		{
			get
			{
				return this._ADA_Door_Hold_Open_Time;
			}
			set
			{
				if ((this._ADA_Door_Hold_Open_Time != value))
				{
					this._ADA_Door_Hold_Open_Time = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RexTimeZoneMask", DbType="SmallInt")]
		public System.Nullable<short> RexTimeZoneMask
		{
			get
			{
				return this._RexTimeZoneMask;
			}
			set
			{
				if ((this._RexTimeZoneMask != value))
				{
					this._RexTimeZoneMask = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RexTimeZoneMaskLast", DbType="SmallInt")]
		public System.Nullable<short> RexTimeZoneMaskLast
		{
			get
			{
				return this._RexTimeZoneMaskLast;
			}
			set
			{
				if ((this._RexTimeZoneMaskLast != value))
				{
					this._RexTimeZoneMaskLast = value;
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
}

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq;

namespace TelmeVan.Premisys
{
    /// <summary>
    /// Each constant below equals a NameSpace_ID value in this table and has to stay in step with
    /// it. The ids are not consecutive (24, 25 and 36 to 41 are skipped, among others), so a new
    /// constant takes the id stored in the table, not the next number in the list. Most collection
    /// ids are followed by their single-item id at the next value, such as 18 and 19 for outputs.
    /// </summary>
    [Table(Name = "dbo.NameSpace")]
    public partial class NameSpace : INotifyPropertyChanging, INotifyPropertyChanged
    {
        /// <summary>
        /// Namespace Id for AccessUI_SiteCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_SiteCollection = 0;

        /// <summary>
        /// Namespace Id for AccessUI_Site.
        /// </summary>
        public const short TelmeVan_AccessUI_Site = 1;

        /// <summary>
        /// Namespace Id for AccessUI_ChannelCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_ChannelCollection = 2;

        /// <summary>
        /// Namespace Id for AccessUI_Channel.
        /// </summary>
        public const short TelmeVan_AccessUI_Channel = 3;

        /// <summary>
        /// Namespace Id for AccessUI_SCPCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_SCPCollection = 4;

        /// <summary>
        /// Namespace Id for AccessUI_SCP.
        /// </summary>
        public const short TelmeVan_AccessUI_SCP = 5;

        /// <summary>
        /// Namespace Id for AccessUI_SIOCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_SIOCollection = 6;

        /// <summary>
        /// Namespace Id for AccessUI_SIO.
        /// </summary>
        public const short TelmeVan_AccessUI_SIO = 7;

        /// <summary>
        /// Namespace Id for AccessUI_TimeZoneCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_TimeZoneCollection = 8;

        /// <summary>
        /// Namespace Id for AccessUI_TimeZone.
        /// </summary>
        public const short TelmeVan_AccessUI_TimeZone = 9;

        /// <summary>
        /// Namespace Id for AccessUI_HolidayCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_HolidayCollection = 10;

        /// <summary>
        /// Namespace Id for AccessUI_Holiday.
        /// </summary>
        public const short TelmeVan_AccessUI_Holiday = 11;

        /// <summary>
        /// Namespace Id for AccessUI_TimeIntervalCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_TimeIntervalCollection = 12;

        /// <summary>
        /// Namespace Id for AccessUI_TimeInterval.
        /// </summary>
        public const short TelmeVan_AccessUI_TimeInterval = 13;

        /// <summary>
        /// Namespace Id for AccessUI_CardCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_CardCollection = 14;

        /// <summary>
        /// Namespace Id for AccessUI_Card.
        /// </summary>
        public const short TelmeVan_AccessUI_Card = 15;

        /// <summary>
        /// Namespace Id for AccessUI_InputCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_InputCollection = 16;

        /// <summary>
        /// Namespace Id for AccessUI_Input.
        /// </summary>
        public const short TelmeVan_AccessUI_Input = 17;

        /// <summary>
        /// Namespace Id for AccessUI_OutputCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_OutputCollection = 18;

        /// <summary>
        /// Namespace Id for AccessUI_Output.
        /// </summary>
        public const short TelmeVan_AccessUI_Output = 19;

        /// <summary>
        /// Namespace Id for AccessUI_ReaderCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_ReaderCollection = 20;

        /// <summary>
        /// Namespace Id for AccessUI_Reader.
        /// </summary>
        public const short TelmeVan_AccessUI_Reader = 21;

        /// <summary>
        /// Namespace Id for AccessUI_CardHolderCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_CardHolderCollection = 22;

        /// <summary>
        /// Namespace Id for AccessUI_CardHolder.
        /// </summary>
        public const short TelmeVan_AccessUI_CardHolder = 23;

        /// <summary>
        /// Namespace Id for AccessUI_MonitorPointCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_MonitorPointCollection = 26;

        /// <summary>
        /// Namespace Id for AccessUI_MonitorPoint.
        /// </summary>
        public const short TelmeVan_AccessUI_MonitorPoint = 27;

        /// <summary>
        /// Namespace Id for AccessUI_ControlPointCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_ControlPointCollection = 28;

        /// <summary>
        /// Namespace Id for AccessUI_ControlPoint.
        /// </summary>
        public const short TelmeVan_AccessUI_ControlPoint = 29;

        /// <summary>
        /// Namespace Id for AccessUI_ACRCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_ACRCollection = 30;

        /// <summary>
        /// Namespace Id for AccessUI_ACR.
        /// </summary>
        public const short TelmeVan_AccessUI_ACR = 31;

        /// <summary>
        /// Namespace Id for AccessUI_AccessAreaCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_AccessAreaCollection = 32;

        /// <summary>
        /// Namespace Id for AccessUI_AccessArea.
        /// </summary>
        public const short TelmeVan_AccessUI_AccessArea = 33;

        /// <summary>
        /// Namespace Id for AccessUI_CardFormatCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_CardFormatCollection = 34;

        /// <summary>
        /// Namespace Id for AccessUI_CardFormat.
        /// </summary>
        public const short TelmeVan_AccessUI_CardFormat = 35;

        /// <summary>
        /// Namespace Id for AccessUI_MapCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_MapCollection = 42;

        /// <summary>
        /// Namespace Id for AccessUI_Map.
        /// </summary>
        public const short TelmeVan_AccessUI_Map = 43;

        /// <summary>
        /// Namespace Id for AccessUI_MapIconCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_MapIconCollection = 44;

        /// <summary>
        /// Namespace Id for AccessUI_MapIcon.
        /// </summary>
        public const short TelmeVan_AccessUI_MapIcon = 45;

        /// <summary>
        /// Namespace Id for AccessUI_IconCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_IconCollection = 46;

        /// <summary>
        /// Namespace Id for AccessUI_Icon.
        /// </summary>
        public const short TelmeVan_AccessUI_Icon = 47;

        /// <summary>
        /// Namespace Id for AccessUI_AssetCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_AssetCollection = 48;

        /// <summary>
        /// Namespace Id for AccessUI_DownLoadDialog.
        /// </summary>
        public const short TelmeVan_AccessUI_DownLoadDialog = 57;

        /// <summary>
        /// Namespace Id for AccessUI_IconSettingDialog.
        /// </summary>
        public const short TelmeVan_AccessUI_IconSettingDialog = 58;

        /// <summary>
        /// Namespace Id for AccessUI_MPGCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_MPGCollection = 59;

        /// <summary>
        /// Namespace Id for AccessUI_MPG.
        /// </summary>
        public const short TelmeVan_AccessUI_MPG = 60;

        /// <summary>
        /// Namespace Id for AccessUI_CardDatabaseCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_CardDatabaseCollection = 63;

        /// <summary>
        /// Namespace Id for AccessUI_CardDatabase.
        /// </summary>
        public const short TelmeVan_AccessUI_CardDatabase = 64;

        /// <summary>
        /// Namespace Id for AccessUI_DST.
        /// </summary>
        public const short TelmeVan_AccessUI_DST = 66;

        /// <summary>
        /// Namespace Id for AccessUI_UserLevelCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_UserLevelCollection = 67;

        /// <summary>
        /// Namespace Id for AccessUI_UserLevel.
        /// </summary>
        public const short TelmeVan_AccessUI_UserLevel = 68;

        /// <summary>
        /// Namespace Id for AccessUI_DoorCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_DoorCollection = 69;

        /// <summary>
        /// Namespace Id for AccessUI_Door.
        /// </summary>
        public const short TelmeVan_AccessUI_Door = 70;

        /// <summary>
        /// Namespace Id for AccessUI_ElevatorCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_ElevatorCollection = 71;

        /// <summary>
        /// Namespace Id for AccessUI_Elevator.
        /// </summary>
        public const short TelmeVan_AccessUI_Elevator = 72;

        /// <summary>
        /// Namespace Id for AccessUI_AlarmAckSavedResponseCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_AlarmAckSavedResponseCollection = 91;

        /// <summary>
        /// Namespace Id for AccessUI_AlarmAckSavedResponse.
        /// </summary>
        public const short TelmeVan_AccessUI_AlarmAckSavedResponse = 92;

        /// <summary>
        /// Namespace Id for AccessUI_AlarmAckTriggerCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_AlarmAckTriggerCollection = 93;

        /// <summary>
        /// Namespace Id for AccessUI_AlarmAckTrigger.
        /// </summary>
        public const short TelmeVan_AccessUI_AlarmAckTrigger = 94;

        /// <summary>
        /// Namespace Id for AccessUI_AlarmAckInstructionCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_AlarmAckInstructionCollection = 95;

        /// <summary>
        /// Namespace Id for AccessUI_AlarmAckInstruction.
        /// </summary>
        public const short TelmeVan_AccessUI_AlarmAckInstruction = 96;

        /// <summary>
        /// Namespace Id for AccessUI_AlarmAckPriorityCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_AlarmAckPriorityCollection = 97;

        /// <summary>
        /// Namespace Id for AccessUI_AlarmAckPriority.
        /// </summary>
        public const short TelmeVan_AccessUI_AlarmAckPriority = 98;

        /// <summary>
        /// Namespace Id for AccessUI_PhotoRecallCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_PhotoRecallCollection = 99;

        /// <summary>
        /// Namespace Id for AccessUI_PhotoRecallConfiguration.
        /// </summary>
        public const short TelmeVan_AccessUI_PhotoRecallConfiguration = 100;

        /// <summary>
        /// Namespace Id for AccessUI_Collections_Global_DoorGroupCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_Collections_Global_DoorGroupCollection = 101;

        /// <summary>
        /// Namespace Id for AccessUI_Objects_Global_DoorGroup.
        /// </summary>
        public const short TelmeVan_AccessUI_Objects_Global_DoorGroup = 102;

        /// <summary>
        /// Namespace Id for AccessUI_Collections_Global_GlobalContainerCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_Collections_Global_GlobalContainerCollection = 103;

        /// <summary>
        /// Namespace Id for AccessUI_Collections_Global_GlobalTriggerCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_Collections_Global_GlobalTriggerCollection = 104;

        /// <summary>
        /// Namespace Id for AccessUI_Collections_Global_MonitorPointGlobalCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_Collections_Global_MonitorPointGlobalCollection = 106;

        /// <summary>
        /// Namespace Id for AccessUI_Objects_Global_MonitorPointGlobal.
        /// </summary>
        public const short TelmeVan_AccessUI_Objects_Global_MonitorPointGlobal = 107;

        /// <summary>
        /// Namespace Id for AccessUI_Collections_Global_ElevatorGroupCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_Collections_Global_ElevatorGroupCollection = 108;

        /// <summary>
        /// Namespace Id for AccessUI_Objects_Global_ElevatorGroup.
        /// </summary>
        public const short TelmeVan_AccessUI_Objects_Global_ElevatorGroup = 109;

        /// <summary>
        /// Namespace Id for AccessUI_Collections_Global_MonitorPointGlobalGroupCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_Collections_Global_MonitorPointGlobalGroupCollection = 110;

        /// <summary>
        /// Namespace Id for AccessUI_Objects_Global_MonitorPointGlobalGroup.
        /// </summary>
        public const short TelmeVan_AccessUI_Objects_Global_MonitorPointGlobalGroup = 111;

        /// <summary>
        /// Namespace Id for AccessUI_Collections_Global_ControlPointGlobalCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_Collections_Global_ControlPointGlobalCollection = 112;

        /// <summary>
        /// Namespace Id for AccessUI_Objects_Global_ControlPointGlobal.
        /// </summary>
        public const short TelmeVan_AccessUI_Objects_Global_ControlPointGlobal = 113;

        /// <summary>
        /// Namespace Id for AccessUI_Collections_Global_AccessGroupGlobalCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_Collections_Global_AccessGroupGlobalCollection = 114;

        /// <summary>
        /// Namespace Id for AccessUI_Objects_Global_AccessGroupGlobal.
        /// </summary>
        public const short TelmeVan_AccessUI_Objects_Global_AccessGroupGlobal = 115;

        /// <summary>
        /// Namespace Id for AccessUI_Collections_Global_TriggerCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_Collections_Global_TriggerCollection = 116;

        /// <summary>
        /// Namespace Id for AccessUI_Objects_Global_Trigger.
        /// </summary>
        public const short TelmeVan_AccessUI_Objects_Global_Trigger = 117;

        /// <summary>
        /// Namespace Id for AccessUI_Collections_Global_TriggerProcedureCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_Collections_Global_TriggerProcedureCollection = 118;

        /// <summary>
        /// Namespace Id for AccessUI_Objects_Global_TriggerProcedure.
        /// </summary>
        public const short TelmeVan_AccessUI_Objects_Global_TriggerProcedure = 119;

        /// <summary>
        /// Namespace Id for AccessUI_Collections_Global_TriggerActionGroupCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_Collections_Global_TriggerActionGroupCollection = 120;

        /// <summary>
        /// Namespace Id for AccessUI_Objects_Global_TriggerActionGroup.
        /// </summary>
        public const short TelmeVan_AccessUI_Objects_Global_TriggerActionGroup = 121;

        /// <summary>
        /// Namespace Id for AccessUI_Collections_Global_TriggerActionCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_Collections_Global_TriggerActionCollection = 122;

        /// <summary>
        /// Namespace Id for AccessUI_Objects_Global_TriggerAction.
        /// </summary>
        public const short TelmeVan_AccessUI_Objects_Global_TriggerAction = 123;

        /// <summary>
        /// Namespace Id for AccessUI_Collections_Global_AlarmPointGroupCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_Collections_Global_AlarmPointGroupCollection = 124;

        /// <summary>
        /// Namespace Id for AccessUI_Objects_Global_AlarmPointGroup.
        /// </summary>
        public const short TelmeVan_AccessUI_Objects_Global_AlarmPointGroup = 125;

        /// <summary>
        /// Namespace Id for AccessUI_DeviceDriverCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_DeviceDriverCollection = 126;

        /// <summary>
        /// Namespace Id for AccessUI_SIOLanneDexCollection.
        /// </summary>
        public const short TelmeVan_AccessUI_SIOLanneDexCollection = 201;

        /// <summary>
        /// Namespace Id for Plugin_SMTPServer_Collection.
        /// </summary>
        public const short Plugin_SMTPServer_Collection = 1040;

        /// <summary>
        /// Namespace Id for Plugin_SMTPServer.
        /// </summary>
        public const short Plugin_SMTPServer = 1041;

        /// <summary>
        /// Namespace Id for Plugin_ExacqVideoServer_Collection.
        /// </summary>
        public const short Plugin_ExacqVideoServer_Collection = 1048;

        /// <summary>
        /// Namespace Id for Plugin_ExacqVideoServer.
        /// </summary>
        public const short Plugin_ExacqVideoServer = 1049;

        /// <summary>
        /// Namespace Id for Plugin_ExacqVideoCamera_Collection.
        /// </summary>
        public const short Plugin_ExacqVideoCamera_Collection = 1052;

        /// <summary>
        /// Namespace Id for Plugin_ExacqVideoCamera.
        /// </summary>
        public const short Plugin_ExacqVideoCamera = 1053;

        /// <summary>
        /// Namespace Id for Plugin_ASCIICommand_Collection.
        /// </summary>
        public const short Plugin_ASCIICommand_Collection = 1064;

        /// <summary>
        /// Namespace Id for Plugin_ASCIICommand.
        /// </summary>
        public const short Plugin_ASCIICommand = 1065;

        /// <summary>
        /// The namespace a controller's control point collection carries in its transactions (its
        /// node id is the controller's).
        /// </summary>
        public const short ControlPoint = TelmeVan_AccessUI_ControlPointCollection;

        /// <summary>The namespace of a reader's parameters: the reader's.</summary>
        public const short ReaderParameter = TelmeVan_AccessUI_Reader;
        /// <summary>
        /// One shared instance serves every PropertyChanging call, so listeners always receive an
        /// empty property name and cannot tell which member is about to change.
        /// </summary>
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
        
        private short _NameSpace_ID;
        
        private string _UI_ID;
        
        private string _TypeName;
        
        private string _ChildName;
        
        private System.Nullable<bool> _Filterable;
        
        private System.Nullable<bool> _DragDrop;
        
        private System.Nullable<bool> _MonitorDefault;
        
        private short _TreeType;
        
        private bool _IsTreeNode;
        
        private bool _IsCollection;

        /// <summary>
        /// Gets the namespace ID of the passed in string.
        /// </summary>
        /// <returns>-1 if not exist, otherwise exist.</returns>
        public static short GetNamespaceId(string uiId)
        {
            // -1 is the not-found result; every id defined above is zero or greater, so it cannot
            // be mistaken for a real namespace.
            short nsId = -1;

            // Each lookup opens and disposes its own data context; only the id is kept after the
            // block ends.
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // If several rows share a UI_ID, whichever the query yields first is used. The
                // comparison runs in SQL, so case sensitivity follows the database collation, not
                // C# string rules.
                NameSpace ns = db.NameSpaces.Where(n => n.UI_ID == uiId).FirstOrDefault();

                if (ns != null)
                {
                    nsId = ns.NameSpace_ID;
                }
            }

            return nsId;
        }

        /// <summary>
        /// Gets the UI Id for a given namespace.
        /// </summary>
        public static string GetUiId(short namespaceId)
        {
            // An unknown namespace id gives string.Empty rather than null, so callers test for
            // empty.
            string uiId = string.Empty;

            using (PremisysDataContext db = new PremisysDataContext(
                AppContext.One.Settings.SystemDBConnStr))
            {
                NameSpace ns = db.NameSpaces.Where(n => n.NameSpace_ID == namespaceId).FirstOrDefault();

                if (ns != null)
                {
                    // UI_ID is mapped NOT NULL, so a matching row never yields null here.
                    uiId = ns.UI_ID;
                }
            }

            return uiId;
        }

        /// <summary>
        /// Indicates whether a given namespace supports defaulting.
        /// </summary>
        public static bool CanDefault(short namespaceId)
        {
            bool bCanDefault = false;

            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // True as soon as the hardware template procedure returns at least one row for the
                // namespace; the type flag is passed as null.
                var registeredHardwareForNamespace = db.ID_HardwareTemplateRead(namespaceId, null);
                if (registeredHardwareForNamespace.Any())
                {
                    bCanDefault = true;
                }
            }

            return bCanDefault;
        }

        /// <summary>
        /// Only allow defaulting of one SIO per type of hardware as no unique identifier for hardware was defined.
        /// </summary>
        public static bool CanDefault(short namespaceId, int? sioTypeFlag)
        {
            bool bCanDefault = false;

            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Unlike the single-argument overload, this needs exactly one matching template.
                // Zero rows and two or more rows both give false. For example, two templates
                // registered for the same namespace and flag make defaulting unavailable.
                var registeredHardwareForNamespace = db.ID_HardwareTemplateRead(namespaceId, sioTypeFlag);
                // Count() reads the whole result; Any() could not tell one row from several.
                if (registeredHardwareForNamespace.Count() == 1)
                {
                    bCanDefault = true;
                }
            }

            return bCanDefault;
        }

        /// <summary>
        /// Returns every NameSpace row, or an empty list when the table is empty.
        /// </summary>
        public static List<NameSpace> Enumerate()
        {
            List<NameSpace> nsL;

            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // ToList runs the query while the context is still open; a deferred query carried
                // past the using block would fail once the context is disposed.
                nsL = db.NameSpaces.ToList<NameSpace>();
            }

            return nsL;
        }

        /// <summary>
        /// Next free Node_ID within a namespace: 100 when the namespace has no nodes, otherwise the
        /// highest existing id plus one. Gaps below the maximum are never reused. Example: nodes
        /// 100, 101 and 105 give 106; nodes 3 and 7 give 8, not 100.
        /// </summary>
        public static short GetNextId(short namespaceId)
        {
            short nextId = 100;

            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // The count guards the Max call. Over an empty set SQL returns NULL, which cannot
                // be read into a non-nullable result and would throw.
                int iCount = db.Nodes.Count(n => n.NameSpace_ID == namespaceId);
                if (iCount > 0)
                {
                    int iNextId = db.Nodes.Where(n => n.NameSpace_ID == namespaceId).Select(n => n.Node_ID).Max() + 1;
                    // Convert.ToInt16 throws OverflowException when the current maximum is 32767,
                    // since 32768 does not fit in a short.
                    nextId = Convert.ToInt16(iNextId);
                }
            }

            return nextId;
        }

        /// <summary>
        /// Primary key of the table; the constants above are values of this column.
        /// </summary>
        [Column(Storage="_NameSpace_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
        public short NameSpace_ID
        {
            get
            {
                return this._NameSpace_ID;
            }
            set
            {
                // Setters raise events only on a real change. PropertyChanging has to fire before
                // the field is written, because the LINQ to SQL change tracker uses it to capture
                // the original value; raising it after the write would leave the change undetected
                // on submit.
                if ((this._NameSpace_ID != value))
                {
                    this.SendPropertyChanging();
                    this._NameSpace_ID = value;
                    this.SendPropertyChanged("NameSpace_ID");
                }
            }
        }
        
        /// <summary>
        /// Mapped NOT NULL; GetUiId relies on every stored row having a value here.
        /// </summary>
        [Column(Storage="_UI_ID", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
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
                    this.SendPropertyChanging();
                    this._UI_ID = value;
                    this.SendPropertyChanged("UI_ID");
                }
            }
        }
        
        [Column(Storage="_TypeName", DbType="NVarChar(255)")]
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
                    this.SendPropertyChanging();
                    this._TypeName = value;
                    this.SendPropertyChanged("TypeName");
                }
            }
        }
        
        [Column(Storage="_ChildName", DbType="NVarChar(255)")]
        public string ChildName
        {
            get
            {
                return this._ChildName;
            }
            set
            {
                if ((this._ChildName != value))
                {
                    this.SendPropertyChanging();
                    this._ChildName = value;
                    this.SendPropertyChanged("ChildName");
                }
            }
        }
        
        /// <summary>
        /// As with DragDrop and MonitorDefault, null stands for a database NULL and is a third
        /// state distinct from false, so readers have to handle it explicitly.
        /// </summary>
        [Column(Storage="_Filterable", DbType="Bit")]
        public System.Nullable<bool> Filterable
        {
            get
            {
                return this._Filterable;
            }
            set
            {
                if ((this._Filterable != value))
                {
                    this.SendPropertyChanging();
                    this._Filterable = value;
                    this.SendPropertyChanged("Filterable");
                }
            }
        }
        
        [Column(Storage="_DragDrop", DbType="Bit")]
        public System.Nullable<bool> DragDrop
        {
            get
            {
                return this._DragDrop;
            }
            set
            {
                if ((this._DragDrop != value))
                {
                    this.SendPropertyChanging();
                    this._DragDrop = value;
                    this.SendPropertyChanged("DragDrop");
                }
            }
        }
        
        [Column(Storage="_MonitorDefault", DbType="Bit")]
        public System.Nullable<bool> MonitorDefault
        {
            get
            {
                return this._MonitorDefault;
            }
            set
            {
                if ((this._MonitorDefault != value))
                {
                    this.SendPropertyChanging();
                    this._MonitorDefault = value;
                    this.SendPropertyChanged("MonitorDefault");
                }
            }
        }
        
        [Column(Storage="_TreeType", DbType="SmallInt NOT NULL")]
        public short TreeType
        {
            get
            {
                return this._TreeType;
            }
            set
            {
                if ((this._TreeType != value))
                {
                    this.SendPropertyChanging();
                    this._TreeType = value;
                    this.SendPropertyChanged("TreeType");
                }
            }
        }
        
        [Column(Storage="_IsTreeNode", DbType="Bit NOT NULL")]
        public bool IsTreeNode
        {
            get
            {
                return this._IsTreeNode;
            }
            set
            {
                if ((this._IsTreeNode != value))
                {
                    this.SendPropertyChanging();
                    this._IsTreeNode = value;
                    this.SendPropertyChanged("IsTreeNode");
                }
            }
        }
        
        [Column(Storage="_IsCollection", DbType="Bit NOT NULL")]
        public bool IsCollection
        {
            get
            {
                return this._IsCollection;
            }
            set
            {
                if ((this._IsCollection != value))
                {
                    this.SendPropertyChanging();
                    this._IsCollection = value;
                    this.SendPropertyChanged("IsCollection");
                }
            }
        }

        public event PropertyChangingEventHandler PropertyChanging;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Sends the shared empty-name args whichever property is changing.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        /// <summary>
        /// Creates new args on each call so the changed property's name reaches listeners.
        /// </summary>
        protected virtual void SendPropertyChanged(String propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

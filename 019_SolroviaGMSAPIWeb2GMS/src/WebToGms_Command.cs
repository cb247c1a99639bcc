/*
 * Builds XML command files for the GMS web interface, covering access groups (GRG, GAG, FAG), RTU
 * points, raw RTU commands, and card, cardholder and photo records. The base constructor records
 * the operator, makes a per-process unique timestamp under a type-wide lock, stamps the API
 * version, and asks the virtual CreateResponseObject for the matching response object. Each
 * derived constructor then fills an XSD payload, chains it through Command.Item, and usually sets
 * OperationType last. The caller then calls WriteToFile, which serializes the command to a
 * temporary file in the share's Web2GMS folder and renames it to its final Web2GmsCmd name. The
 * static counter is the only state shared between instances.
 */
using System;
using System.Text;
using System.Xml.Serialization;
using System.IO;
using System.Reflection;

using WEB_2_GMS_XSD;
using Solrovia.GMS_API.AccessControl;
using Solrovia.GMS_API.AccessControl.AccessCard;
using Solrovia.GMS_API.AccessControl.Cardholder;
using Solrovia.GMS_API.AccessControl.FloorAccess;
using Solrovia.GMS_API.AccessControl.ReaderAccess;
using Solrovia.GMS_API.RTU;

namespace Solrovia.GMS_API.Web2GMS
{
    /// <summary>
    /// Both paths are rebuilt from the monitor's ActiveServerSharePath on every call, so each
    /// command goes to whatever share is active at that moment.
    /// </summary>
    class WebInterfaceFolder
    {
        /// <summary>
        /// The folder WriteToFile uses for both the temporary file and the renamed command file.
        /// </summary>
        public static string CmdPath()
        {
            return GMSMonitor.GetInstance().ActiveServerSharePath + @"\WEB_INTERFACE\Web2GMS";
        }

        /// <summary>
        /// The sibling GMS2Web folder under the same share; nothing here reads or writes it.
        /// </summary>
        public static string ResponsePath()
        {
            return GMSMonitor.GetInstance().ActiveServerSharePath + @"\WEB_INTERFACE\GMS2Web";
        }
    }

    public class WebToGms_Command
    {
        /// <summary>
        /// Per-instance value used as the temporary file name and inside the final file name. It is
        /// also passed to every response object, so a command and its response carry the same
        /// value.
        /// </summary>
        protected string m_timestamp;

        /// <summary>
        /// Kept apart from OperatorInfo because the final file name and every response constructor
        /// need it.
        /// </summary>
        protected int m_operatorID;
        
        /// <summary>
        /// Assigned once at the end of the base constructor; it stays null for a plain
        /// WebToGms_Command because the base CreateResponseObject returns null.
        /// </summary>
        protected Gms2WebResponse m_response;
        
        public WEB_2_GMS_XSD.WebToGmsCommand Command
        {
            get{ return m_web2gmsCmd; }
        }

        /// <summary>
        /// Root XSD object that WriteToFile serializes; each derived constructor attaches its
        /// payload wrapper to its Item.
        /// </summary>
        protected WebToGmsCommand m_web2gmsCmd;

        //create unique timestamp
        static uint m_commandsCounter = 0;
        
        public WebToGms_Command(int operatorID, string operatorLocation)
        {
            m_operatorID = operatorID;

            // Casting the int hash to ulong sign-extends a negative value, e.g. -5 becomes
            // 18446744073709551611, so the name never contains a minus sign.
            lock (typeof(WebToGms_Command))
            {
                // The file name is a non-negative hash of the current time with the running
                // counter appended, e.g. hash 123456 and counter 7 give "1234567". The lock is on
                // the type, so two commands built at once on different threads read different
                // counter values.
                m_timestamp = ( (ulong)DateTime.Now.GetHashCode()).ToString() + m_commandsCounter.ToString();
                // The counter is a uint, so in the default unchecked context it wraps to 0 after
                // 4294967295.
                ++m_commandsCounter;
            }

            m_web2gmsCmd = new WebToGmsCommand();

            // The operator and location travel inside the XML body as well as in the file name.
            m_web2gmsCmd.OperatorInfo = new WebToGmsCommandOperatorInfo();
            m_web2gmsCmd.OperatorInfo.OperatorID = operatorID;
            m_web2gmsCmd.OperatorInfo.LocationID = operatorLocation;

            // Taken from this assembly's version as Major*100+Minor, e.g. 2.15 gives 215 and 3.7
            // gives 307. The result fits the short field only while it stays at or below 32767.
            Version gms2WebApiVersion = Assembly.GetExecutingAssembly().GetName().Version;
            int apiVer = gms2WebApiVersion.Major * 100 + gms2WebApiVersion.Minor;
            m_web2gmsCmd.APIVer = (short)apiVer;

            // Must come after m_operatorID and m_timestamp are set, since every override passes
            // both on. The virtual call runs the derived override before the derived constructor
            // body, while derived field initializers have already run.
            m_response = CreateResponseObject();
        }

        /// <summary>
        /// Write-only. The Add, Delete, Download, Replace, Modify and Photo constructors set it
        /// after attaching their payload. The GRG, GAG, FAG and RTU point bases leave it to
        /// subclasses or callers.
        /// </summary>
        public OperationType OperationType
        {
            set { m_web2gmsCmd.operationType = value; }
        }

        /// <summary>
        /// Calling it twice on one object reuses the same names: the temp file is recreated and the
        /// earlier final file is deleted before the new rename.
        /// </summary>
        public void WriteToFile()
        {
            string cmdFile = WebInterfaceFolder.CmdPath() + @"\" + m_timestamp;

            //Serialize
            XmlSerializer serializer = new XmlSerializer(m_web2gmsCmd.GetType());

            // FileMode.Create truncates any leftover temp file with the same name instead of
            // failing.
            FileStream fs = new FileStream(cmdFile, FileMode.Create);

            serializer.Serialize(fs, m_web2gmsCmd);

            // Closing releases this process's handle on the file before it is moved.
            fs.Close();

            StringBuilder newCmdFilename = new StringBuilder(WebInterfaceFolder.CmdPath());
            // E.g. operator 5 and timestamp "1234567" give CmdPath()\Web2GmsCmd_5_1234567.xml.
            newCmdFilename.AppendFormat("\\Web2GmsCmd_{0}_{1}.xml", m_operatorID, m_timestamp);
            
            // File.Move throws when the destination exists, so any file already there is removed
            // first. A failed delete is ignored here and only shows up through the move attempts
            // below.
            try { System.IO.File.Delete(newCmdFilename.ToString()); }
            catch (Exception e) { }

            //rename file into cmdfile with a prefix name
            int tries = 0;
            while (true)
            {
                // The rename is the step that publishes the finished command under its final name.
                // It is retried every 100 ms for up to ten seconds; a move that still fails (missing
                // folder, lost share) throws to the caller.
                try { System.IO.File.Move(cmdFile, newCmdFilename.ToString()); break; }
                catch (Exception e) when (++tries < 100) { System.Threading.Thread.Sleep( 100 ); }
            }
        }
        
        /////////////////////////////////////
        //response object
        /////////////////////////////////////

        public virtual Gms2WebResponse CreateResponseObject() { return null; }

        /// <summary>
        /// Returns the object created during construction, of the type chosen by the override.
        /// </summary>
        public Gms2WebResponse ResponseObject
        {
            get { return m_response; }
        }
    };

    ////////////////////////////////////////
    // GRG
    ////////////////////////////////////////
    
    public class WebToGms_GrgCommand : WebToGms_Command
    {
        /// <summary>
        /// Card-command wrapper that holds the GRG payload; Command.Item points at this wrapper.
        /// </summary>
        public WebToGmsCommandCardCommand Cardcmd
        { get { return m_cardcmd; } }
        private WebToGmsCommandCardCommand m_cardcmd = new WebToGmsCommandCardCommand();

        public override Gms2WebResponse CreateResponseObject()
        {
            return new Gms2WebResponse_GrgCmd(m_operatorID, m_timestamp);
        }
        
        /// <summary>
        /// Copies the GRG passport and its reader/timezone pairs but leaves OperationType to the
        /// caller or subclass.
        /// </summary>
        public WebToGms_GrgCommand(int operatorID,
                                    string operatorLocation,
                                    Solrovia.GMS_API.AccessControl.ReaderAccess.GRG grgIn)
            : base(operatorID, operatorLocation)
        {
            WEB_2_GMS_XSD.GRG grg = new WEB_2_GMS_XSD.GRG();
            grg.GRGPassport = new WEB_2_GMS_XSD.Passport();
            grg.GRGPassport.ID = grgIn.ID;
            grg.GRGPassport.Name = grgIn.Name;
            
            //reader
            if (grgIn.ReaderAccess.Count > 0)
            {
                // Created only when there is at least one reader. With none, Readers stays null
                // and XmlSerializer leaves the element out.
                grg.Readers = new ReaderAndTimezone[grgIn.ReaderAccess.Count];
                for (int i = 0; i < grgIn.ReaderAccess.Count; ++i)
                {
                    ReaderAndTimezone reader = new ReaderAndTimezone();
                    // Every ReaderAccess entry must be a CardReaderAndTimezone; any other type
                    // throws InvalidCastException here.
                    CardReaderAndTimezone access = (CardReaderAndTimezone)grgIn.ReaderAccess[i];
                    reader.ReaderNo = access.Reader.ReaderId;
                    reader.SiteNo = access.Reader.SiteId;
                    reader.TimeZoneID = access.TZonePassport.ID;
                    grg.Readers[i] = reader; 
                }
            }

            // Linking the payload and then the wrapper is what makes serialization reach the GRG
            // through Command.Item.
            Cardcmd.Item = grg; 
            m_web2gmsCmd.Item = this.Cardcmd; 
        }
    }

    public class WebToGms_AddGrgCommand : WebToGms_GrgCommand
    {
        public WebToGms_AddGrgCommand(int operatorID,
                                    string operatorLocation,
                                    Solrovia.GMS_API.AccessControl.ReaderAccess.GRG grgIn) : 
                                    base(operatorID, operatorLocation, grgIn)
        {
            // An ID of 0 selects Add and any other ID selects Modify, e.g. 0 gives Add and 42
            // gives Modify.
            OperationType = grgIn.ID == 0 ?
                            OperationType.Add:
                            OperationType.Modify;
        }
    }
    
    public class WebToGms_GagCommand : WebToGms_Command
    {
        public WebToGmsCommandCardCommand Cardcmd
        { get { return m_cardcmd; } }

        private WebToGmsCommandCardCommand m_cardcmd = new WebToGmsCommandCardCommand();

        public override Gms2WebResponse CreateResponseObject()
        {
            return new Gms2WebResponse_GagCmd(m_operatorID, m_timestamp);
        }
        
        /// <summary>
        /// Builds a GAG from its passport, the IDs of its member GRGs and its stand-alone
        /// reader/timezone pairs; OperationType is left to subclasses.
        /// </summary>
        public WebToGms_GagCommand(int operatorID,
                                    string operatorLocation,
                                    GAG_With_StandAloneReaders aGagWithReaders)
            : base(operatorID, operatorLocation)
        {
            WEB_2_GMS_XSD.GAG gag = new WEB_2_GMS_XSD.GAG();
            
            gag.GAGPassport = new WEB_2_GMS_XSD.Passport();
            gag.GAGPassport.ID = aGagWithReaders.ID;
            gag.GAGPassport.Name = aGagWithReaders.Name;
            
            //GRG passport
            if (aGagWithReaders.GrgPassports.Count > 0)
            {
                // Member GRGs are sent only as IDs, and each element must be a Passport for the
                // cast to succeed. With no GRGs the array stays null and is omitted.
                gag.Grgs = new long[aGagWithReaders.GrgPassports.Count];
                for (int i = 0; i < aGagWithReaders.GrgPassports.Count; ++i)
                {
                    gag.Grgs[i] = ((Passport)aGagWithReaders.GrgPassports[i]).ID;
                }
            }

            //reader
            if (aGagWithReaders.StandAloneReaders.Count > 0)
            {
                // Stand-alone readers are read without a cast, unlike the GRG reader list, and are
                // likewise left null when there are none.
                gag.Readers = new ReaderAndTimezone[aGagWithReaders.StandAloneReaders.Count];
                for (int i = 0; i < aGagWithReaders.StandAloneReaders.Count; ++i)
                {
                    ReaderAndTimezone reader = new ReaderAndTimezone();
                    reader.ReaderNo = aGagWithReaders.StandAloneReaders[i].Reader.ReaderId;
                    reader.SiteNo = aGagWithReaders.StandAloneReaders[i].Reader.SiteId;
                    reader.TimeZoneID = aGagWithReaders.StandAloneReaders[i].TZonePassport.ID;
                    gag.Readers[i] = reader;
                }
            }

            Cardcmd.Item = gag; 
            m_web2gmsCmd.Item = this.Cardcmd; 
        }
    }

    public class WebToGms_AddGagCommand : WebToGms_GagCommand
    {
        public WebToGms_AddGagCommand(int operatorID,
                                    string operatorLocation,
                                    GAG_With_StandAloneReaders aGagWithReaders) :
                                    base(operatorID, operatorLocation, aGagWithReaders)
        {
            // Uses the same rule as the GRG add: ID 0 gives Add, anything else gives Modify.
            OperationType = aGagWithReaders.ID == 0 ?
                            OperationType.Add :
                            OperationType.Modify;
        }
    }

    public class WebToGms_FagCommand : WebToGms_Command
    {
        public WebToGmsCommandCardCommand Cardcmd
        { get { return m_cardcmd; } }

        private WebToGmsCommandCardCommand m_cardcmd = new WebToGmsCommandCardCommand();

        public override Gms2WebResponse CreateResponseObject()
        {
            return new Gms2WebResponse_FagCmd(m_operatorID, m_timestamp);
        }
        
        /// <summary>
        /// Builds a FAG from its passport and its floor access levels, each sent as an ID with its
        /// site.
        /// </summary>
        public WebToGms_FagCommand(int operatorID,
                                    string operatorLocation,
                                    Solrovia.GMS_API.AccessControl.FloorAccess.FAG aFag)
            : base(operatorID, operatorLocation)
        {
            WEB_2_GMS_XSD.FAG fag = new WEB_2_GMS_XSD.FAG();
            //fag
            fag.FAGPassport = new WEB_2_GMS_XSD.Passport();
            fag.FAGPassport.ID = aFag.ID;
            fag.FAGPassport.Name = aFag.Name;
            //fals
            fag.FALs = new SiteItemPassport[aFag.FloorAccess.Length];
            // FALs is allocated with FloorAccess.Length even when that is zero, so an empty floor
            // list becomes an empty array rather than a missing element.
            for (int j = 0; j < aFag.FloorAccess.Length; ++j)
            {
                fag.FALs[j] = new SiteItemPassport();
                fag.FALs[j].ID = aFag.FloorAccess[j].ID;
                fag.FALs[j].SiteID = aFag.FloorAccess[j].SiteID;
            }

            Cardcmd.Item = fag; 
            m_web2gmsCmd.Item = this.Cardcmd; 
        }
    }

    public class WebToGms_AddFagCommand : WebToGms_FagCommand
    {
        public WebToGms_AddFagCommand(int operatorID,
                                string operatorLocation,
                                Solrovia.GMS_API.AccessControl.FloorAccess.FAG aFAG ) :
                                base( operatorID, operatorLocation, aFAG )
        {
            // Always Add, with no ID check, unlike the GRG and GAG add commands.
            OperationType = OperationType.Add;
        }
    }

    ////////////////////////////////////////
    // RTU point
    ////////////////////////////////////////

    public class WebToGms_RTUPointCommand : WebToGms_Command
    {
        /// <summary>
        /// The three values, 0 to 2, choose which XSD element (Input, Output or Reader) carries the
        /// point location.
        /// </summary>
        public enum PointType
        {
            eInputPoint = 0, 
            eOutputPoint, 
            eReaderPoint
        };

        public override Gms2WebResponse CreateResponseObject()
        {
            return new Gms2WebResponse_RTUPointCmd(m_operatorID, m_timestamp);
        }

        /// <summary>
        /// RtuNo becomes SiteID and IO_No becomes PointID, e.g. RtuNo 3 and IO_No 14 give SiteID 3
        /// and PointID 14.
        /// </summary>
        protected PointLocation fromPointID_2_XmlPointLocation(Solrovia.GMS_API.RTU.PointID pointID)
        {
            PointLocation pl = new PointLocation();
            pl.SiteID = pointID.RtuNo;
            pl.PointID = pointID.IO_No;

            return pl;
        }

        /// <summary>
        /// All three objects are created with every instance, but the constructor attaches only the
        /// one matching the point type.
        /// </summary>
        private Input m_input = new Input(); 
        private Output m_output = new Output();
        private Reader m_reader = new Reader();
        
        public Input Input
        { get { return m_input; } }
        public Output Output
        { get { return m_output; } }
        public Reader Reader
        { get { return m_reader; } }
        public WebToGmsCommandRTUCommand RTUcmd
        { get { return m_RTUcmd; } }
        private WebToGmsCommandRTUCommand m_RTUcmd = new WebToGmsCommandRTUCommand();

        /// <summary>
        /// If pointType is none of the three values, no branch runs and RTUcmd.Item stays null.
        /// OperationType is not set here.
        /// </summary>
        public WebToGms_RTUPointCommand(int operatorID, string operatorLocation,
                                        PointID pointID, PointType pointType ) :
                                        base(operatorID, operatorLocation)
        {
            if (pointType == PointType.eInputPoint)
            {
                m_input.Location = fromPointID_2_XmlPointLocation(pointID);
                RTUcmd.Item = m_input;
            }
            else if (pointType == PointType.eOutputPoint)
            {
                m_output.Location = fromPointID_2_XmlPointLocation(pointID);
                RTUcmd.Item = m_output;
            }
            else if (pointType == PointType.eReaderPoint)
            {
                m_reader.Location = fromPointID_2_XmlPointLocation(pointID);
                RTUcmd.Item = m_reader;
            }
            
            m_web2gmsCmd.Item = RTUcmd;
        }
    }

    ////////////////////////////////////////////
    // RTU 
    ////////////////////////////////////////////

    public class WebToGms_RTUCommand : WebToGms_Command
    {
        private Custom m_custom = new Custom();
        public Custom Custom
        { get { return m_custom; } }
        private WebToGmsCommandRTUCommand m_RTUcmd = new WebToGmsCommandRTUCommand();
        public WebToGmsCommandRTUCommand RTUcmd
        { get { return m_RTUcmd; } }

        /// <summary>
        /// Uses the same response type as the RTU point command.
        /// </summary>
        public override Gms2WebResponse CreateResponseObject()
        {
            return new Gms2WebResponse_RTUPointCmd(m_operatorID, m_timestamp);
        }
        
        /// <summary>
        /// Sends a function code and raw data bytes to one site, always as a Modify operation.
        /// </summary>
        public WebToGms_RTUCommand(int operatorID,
                                    string operatorLocation,
                                    uint siteID,
                                    byte functionCode,
                                    byte[] commandData
                                    )
            : base(operatorID, operatorLocation)
        {
            m_custom.SiteID = siteID;
            m_custom.FunctionCode = functionCode;

            // Converts the bytes to hex pairs and then drops the dashes, e.g. {0x0A, 0x1F, 0xFF}
            // gives "0A-1F-FF" and then "0A1FFF". An empty array gives an empty string.
            m_custom.CommandData = BitConverter.ToString(commandData);
            m_custom.CommandData = m_custom.CommandData.Replace("-", "");
            
            RTUcmd.Item = m_custom;

            m_web2gmsCmd.Item = RTUcmd;

            OperationType = OperationType.Modify;
        }
    }

    ////////////////////////////////////////
    // CARD
    ////////////////////////////////////////

    public class WebToGms_CardCommand : WebToGms_Command
    {
        /// <summary>
        /// Card record shared by every card subclass. The base constructor fills the card number
        /// and the temporary, master and linked card fields; the Init methods add the other
        /// sections.
        /// </summary>
        private CARDREC m_cardrec = new CARDREC();
        public CARDREC Cardrec
        { get { return m_cardrec; } }

        private WebToGmsCommandCardCommand m_cardcmd = new WebToGmsCommandCardCommand();
        public WebToGmsCommandCardCommand Cardcmd
        { get { return m_cardcmd; } }

        override public Gms2WebResponse CreateResponseObject()
        {
            return new Gms2WebResponse_CardCmd(m_operatorID, m_timestamp);
        }
        
        /// <summary>
        /// Copies the three parts of a card ID; the source's Facility lands in FacilityCode.
        /// </summary>
        protected CardID fromCardID_2_XmlCardID(CardUniqueID cardId)
        { 
            CardID cid = new CardID(); 
            cid.CardCode = cardId.CardCode; 
            cid.FacilityCode = cardId.Facility; 
            cid.IssueNo = cardId.IssueNo; 
            return cid; 
        }
        protected bool CardAccessLevelChanged
        {
            set { m_cardrec.AccessLevelChanged = value; }
        }
        protected bool CardholderDetailsChanged
        {
            set { m_cardrec.CardholderDetailsChanged = value; }
        }
        protected bool CardinfoChanged
        {
            set { m_cardrec.CardinfoChanged = value; }
        }

        /// <summary>
        /// Fills only the identity fields. It does not attach Cardrec to Cardcmd or Command; each
        /// subclass does that itself.
        /// </summary>
        public WebToGms_CardCommand(int operatorID,
                                    string operatorLocation,
                                    CardInfo cardInfo)
            : base(operatorID, operatorLocation)
        {
            m_cardrec.CardNumber = fromCardID_2_XmlCardID(cardInfo.CardID);

            //TEMPORARY / MASTER CARD
            if (cardInfo.TemporaryCardID != null)
            {
                // ItemElementName tells XmlSerializer which element name the choice Item is
                // written under, here TemporaryCard.
                m_cardrec.TemporaryCards = new CARDRECTemporaryCards();
                m_cardrec.TemporaryCards.ItemElementName = ItemChoiceType.TemporaryCard;
                m_cardrec.TemporaryCards.Item = fromCardID_2_XmlCardID(cardInfo.TemporaryCardID);
            }
            // When both a temporary and a master card are given, this block runs second and
            // replaces TemporaryCards, so only the master card is sent.
            if (cardInfo.MasterCardID != null)
            {
                m_cardrec.TemporaryCards = new CARDRECTemporaryCards();
                m_cardrec.TemporaryCards.ItemElementName = ItemChoiceType.MasterCard;
                m_cardrec.TemporaryCards.Item = fromCardID_2_XmlCardID(cardInfo.MasterCardID);
            }

            //LINKED CARD
            if (cardInfo.LinkedParent != null)
            {
                // LinkedCard is filled only when a parent exists and otherwise stays unset.
                m_cardrec.LinkedCard = fromCardID_2_XmlCardID(cardInfo.LinkedParent);
            }

            // All three change flags start false; subclasses that need true set them after this
            // constructor returns.
            m_cardrec.AccessLevelChanged = false;
            m_cardrec.CardholderDetailsChanged = false;
            m_cardrec.CardinfoChanged = false;
        }

        /// <summary>
        /// Init cardrec xml object with CardInfoObject.
        /// No children (CardholderInfo and CardAccessInfo) creation.
        /// </summary>
        /// <param name="cardInfo"></param>
        protected void InitXmlCardInfo(CardInfo cardInfo)
        {
            // Replaces any CardInfo section already present, so calling it again rebuilds the
            // section from the new argument.
            m_cardrec.CardInfo = new CARDRECCardInfo();

            m_cardrec.CardInfo.Flags = new CARDRECCardInfoFlags();

            m_cardrec.CardInfo.CardSrNo = (long)cardInfo.PrintedNo;
            // IDs are narrowed to byte, so only 0 to 255 survive as given; in the default
            // unchecked context 300 would become 44.
            m_cardrec.CardInfo.CardType = (byte)cardInfo.CardType.ID;
            m_cardrec.CardInfo.DuressPIN = cardInfo.DuressPIN;
            m_cardrec.CardInfo.PIN = cardInfo.PIN;
            // The XSD flag names differ from the source flag names, e.g. AddLastCodeByteToPin maps
            // to IncludeCodeByte.
            m_cardrec.CardInfo.Flags.DualUser = cardInfo.UserFlags.DualUserControl;
            m_cardrec.CardInfo.Flags.EscortCapable = cardInfo.UserFlags.EscortCapable;
            m_cardrec.CardInfo.Flags.EscortRequired = cardInfo.UserFlags.EscortRequired;
            m_cardrec.CardInfo.Flags.Executive = cardInfo.UserFlags.ExecutiveOperation;
            m_cardrec.CardInfo.Flags.ExtendedShuntTime = cardInfo.UserFlags.ExtendedTime;
            m_cardrec.CardInfo.Flags.IncludeCodeByte = cardInfo.UserFlags.AddLastCodeByteToPin;
            m_cardrec.CardInfo.Flags.PermanentUser = cardInfo.UserFlags.PermanentUser;
            m_cardrec.CardInfo.Flags.PinRequired = cardInfo.UserFlags.UserPinToAccess;
            m_cardrec.CardInfo.Flags.StoreCodeLocally = cardInfo.UserFlags.StoreCodeForDegradedMode;
            m_cardrec.CardInfo.Flags.Supervisor = cardInfo.UserFlags.SupervisorOperation;

            m_cardrec.CardInfo.Status = (byte)cardInfo.CardStatus.ID;
            m_cardrec.CardInfo.UserType = (byte)cardInfo.UserType.ID;

            m_cardrec.CardInfo.ValidDateFrom = cardInfo.ValidFrom.ToDateTime(true);
            // A ValidTill date of 0 is sent as DateTime.MinValue; ValidFrom is converted without
            // that check.
            m_cardrec.CardInfo.ValidDateTo = cardInfo.ValidTill.Date == 0 ? 
                                             DateTime.MinValue : cardInfo.ValidTill.ToDateTime(true);
        }
        
        /// <summary>
        /// Init cardrec xml object with cardholder info
        /// </summary>
        /// <param name="cardholderInfo"></param>
        protected void InitXmlCardholderInfo(CardholderInfo cardholderInfo)
        {
            m_cardrec.CardholderInfo = new CARDRECCardholderInfo();
            m_cardrec.CardholderInfo.FirstName = cardholderInfo.PersonalDetails.FirstName;
            m_cardrec.CardholderInfo.LastName = cardholderInfo.PersonalDetails.LastName;
            m_cardrec.CardholderInfo.MiddleName = cardholderInfo.PersonalDetails.MiddleName;
            // A DOB date of 0 becomes DateTime.MinValue. Otherwise the conversion passes false,
            // where the card dates pass true.
            m_cardrec.CardholderInfo.DOB = cardholderInfo.PersonalDetails.DOB.Date == 0 ?
                                           DateTime.MinValue : cardholderInfo.PersonalDetails.DOB.ToDateTime(false);
            // Title is narrowed to byte, like the card type and status IDs.
            m_cardrec.CardholderInfo.Title = (byte)cardholderInfo.PersonalDetails.Title.ID;
            m_cardrec.CardholderInfo.PersonalID = cardholderInfo.PersonalDetails.PersonalID;
            m_cardrec.CardholderInfo.Dept = cardholderInfo.PersonalDetails.Department.ID;
            m_cardrec.CardholderInfo.HomePhone = cardholderInfo.ContactInfo.HomePhoneNo;
            m_cardrec.CardholderInfo.OfficePhone = cardholderInfo.ContactInfo.OfficePhoneNo;
            m_cardrec.CardholderInfo.PhoneExt = cardholderInfo.ContactInfo.OfficeExtension;
            m_cardrec.CardholderInfo.State = cardholderInfo.ContactInfo.State;
            m_cardrec.CardholderInfo.City = cardholderInfo.ContactInfo.City;
            m_cardrec.CardholderInfo.Street = cardholderInfo.ContactInfo.Street;
            m_cardrec.CardholderInfo.Zip = cardholderInfo.ContactInfo.ZIP;
            m_cardrec.CardholderInfo.FreeText = cardholderInfo.UserFields.FreeText;
            // UserField1 takes CdfFilename rather than a Field1 value; UserField2 to UserField16
            // map one-to-one to Field2 to Field16.
            m_cardrec.CardholderInfo.UserField1 = cardholderInfo.UserFields.CdfFilename;
            m_cardrec.CardholderInfo.UserField2 = cardholderInfo.UserFields.Field2;
            m_cardrec.CardholderInfo.UserField3 = cardholderInfo.UserFields.Field3;
            m_cardrec.CardholderInfo.UserField4 = cardholderInfo.UserFields.Field4;
            m_cardrec.CardholderInfo.UserField5 = cardholderInfo.UserFields.Field5;
            m_cardrec.CardholderInfo.UserField6 = cardholderInfo.UserFields.Field6;
            m_cardrec.CardholderInfo.UserField7 = cardholderInfo.UserFields.Field7;
            m_cardrec.CardholderInfo.UserField8 = cardholderInfo.UserFields.Field8;
            m_cardrec.CardholderInfo.UserField9 = cardholderInfo.UserFields.Field9;
            m_cardrec.CardholderInfo.UserField10 = cardholderInfo.UserFields.Field10;
            m_cardrec.CardholderInfo.UserField11 = cardholderInfo.UserFields.Field11;
            m_cardrec.CardholderInfo.UserField12 = cardholderInfo.UserFields.Field12;
            m_cardrec.CardholderInfo.UserField13 = cardholderInfo.UserFields.Field13;
            m_cardrec.CardholderInfo.UserField14 = cardholderInfo.UserFields.Field14;
            m_cardrec.CardholderInfo.UserField15 = cardholderInfo.UserFields.Field15;
            m_cardrec.CardholderInfo.UserField16 = cardholderInfo.UserFields.Field16;
        }

        /// <summary>
        /// Init cardrec xml object with card access info
        /// </summary>
        /// <param name="cardInfo"></param>
        protected void InitXmlCardAccessInfo(CardInfo cardInfo)
        {
            m_cardrec.CardAccessInfo = new CARDRECCardAccessInfo();

            //permanent access
            int i; int nCount = cardInfo.Access.GetPermCount();
            // Sized from GetPermCount, so a count of 0 gives an empty array rather than null.
            m_cardrec.CardAccessInfo.PermanentAccess = new CARDRECCardAccessInfoPermanentAccess[nCount];
            for (i = 0; i < nCount; ++i)
            {
                // Index i pairs the GAG and FAG of one permanent entry, e.g. a count of 2 yields
                // two entries, each with one GAGNo and one FAGNo.
                Passport gagPassport = cardInfo.Access.GetGagPassport(i);
                Passport fagPassport = cardInfo.Access.GetFagPassport(i);

                m_cardrec.CardAccessInfo.PermanentAccess[i] = new CARDRECCardAccessInfoPermanentAccess();
                m_cardrec.CardAccessInfo.PermanentAccess[i].FAGNo = fagPassport.ID;
                m_cardrec.CardAccessInfo.PermanentAccess[i].GAGNo = gagPassport.ID;
            }

            //temporary access
            nCount = cardInfo.Access.GetTempCount();
            // Temporary entries follow the same pairing, with a start and an end day added per
            // entry.
            m_cardrec.CardAccessInfo.TemporaryAccess = new CARDRECCardAccessInfoTemporaryAccess[nCount];
            for (i = 0; i < nCount; ++i )
            {
                Passport gagPassport = cardInfo.Access.GetTempGagPassport(i);
                Passport fagPassport = cardInfo.Access.GetTempFagPassport(i);
                GmsDateTime startTempDate = cardInfo.Access.GetStartTempDate(i);
                GmsDateTime endTempDate = cardInfo.Access.GetEndTempDate(i);

                m_cardrec.CardAccessInfo.TemporaryAccess[i] = new CARDRECCardAccessInfoTemporaryAccess();
                m_cardrec.CardAccessInfo.TemporaryAccess[i].FAGNo = fagPassport.ID;
                m_cardrec.CardAccessInfo.TemporaryAccess[i].GAGNo = gagPassport.ID;
                // Temporary start and end dates are converted without the zero-date check used for
                // ValidTill.
                m_cardrec.CardAccessInfo.TemporaryAccess[i].StartDay = startTempDate.ToDateTime(true);
                m_cardrec.CardAccessInfo.TemporaryAccess[i].EndDay = endTempDate.ToDateTime(true);
            }

        }
    }

    public class WebToGms_AddCardCommand : WebToGms_CardCommand
    {
        /// <summary>
        /// Sends the full record (card info, cardholder and access) as an Add.
        /// </summary>
        public WebToGms_AddCardCommand(int operatorID,
                                    string operatorLocation,
                                    CardInfo cardInfo,
                                    CardholderInfo cardholderInfo,
                                    bool bAccessLevelChanged)
            : base(operatorID, operatorLocation, cardInfo)
        {
            InitXmlCardInfo(cardInfo);
            InitXmlCardholderInfo(cardholderInfo);
            InitXmlCardAccessInfo(cardInfo);
            
            this.Cardcmd.Item = this.Cardrec;
            this.Command.Item = this.Cardcmd;

            // Only the access-level flag comes from the caller; the cardinfo and cardholder flags
            // stay false from the base constructor.
            this.Cardrec.AccessLevelChanged = bAccessLevelChanged;
            OperationType = OperationType.Add;
        }
    };

    public class WebToGms_DeleteCardCommand : WebToGms_CardCommand
    {
        /// <summary>
        /// Sends only the card number and card info, with no cardholder or access sections, as a
        /// Delete.
        /// </summary>
        public WebToGms_DeleteCardCommand(int operatorID,
                                    string operatorLocation,
                                    CardInfo cardInfo)
            : base(operatorID, operatorLocation, cardInfo)
        {
            InitXmlCardInfo(cardInfo);

            this.Cardcmd.Item = this.Cardrec;
            this.Command.Item = this.Cardcmd;

            OperationType = OperationType.Delete;
        }
    }

    public class WebToGms_DownloadCardIntoSingleRTUCommand : WebToGms_CardCommand
    {
        /// <summary>
        /// The CardInfo is built from the card ID alone and InitXmlCardInfo is never called, so the
        /// record carries the card number but no CardInfo section.
        /// </summary>
        public WebToGms_DownloadCardIntoSingleRTUCommand(int operatorID,
                                    string operatorLocation,
                                    CardUniqueID cardID, ushort rtuNo)
            : base(operatorID, operatorLocation, new CardInfo(cardID))
        {
            // *** REPLACED_CARD means SINGLE_RTU_ID ***
            this.Cardrec.ReplacedCard = this.fromCardID_2_XmlCardID(new CardUniqueID((uint)rtuNo, 0, 0));

            this.Cardcmd.Item = this.Cardrec;
            this.Command.Item = this.Cardcmd;

            // The RTU number travels in a card ID built from rtuNo, 0 and 0. This works only with
            // the DownloadCard operation type set here.
            OperationType = OperationType.DownloadCard;
        }
    };

    public class WebToGms_ReplaceCardCommand : WebToGms_CardCommand
    {
        /// <summary>
        /// Builds the new card's full record and names the card being replaced in ReplacedCard.
        /// </summary>
        public WebToGms_ReplaceCardCommand(int operatorID,
                                    string operatorLocation,
                                    CardUniqueID replacedCardID,
                                    CardInfo newCardInfo, CardholderInfo cardholderInfo)
            : base(operatorID, operatorLocation, newCardInfo)
        {
            InitXmlCardInfo(newCardInfo);
            InitXmlCardholderInfo(cardholderInfo);
            InitXmlCardAccessInfo(newCardInfo);

            this.Cardrec.ReplacedCard = this.fromCardID_2_XmlCardID(replacedCardID);

            this.Cardcmd.Item = this.Cardrec;
            this.Command.Item = this.Cardcmd;

            // Replacement is sent as an Add whose ReplacedCard is set, and all three change flags
            // stay false.
            OperationType = OperationType.Add;
        }
    };

    public class WebToGms_ModifyCardCommand : WebToGms_CardCommand
    {
        /// <summary>
        /// Sends the full record and lets the caller set each of the three change flags separately.
        /// </summary>
        public WebToGms_ModifyCardCommand(int operatorID,
                                    string operatorLocation,
                                    CardInfo cardInfo,CardholderInfo cardholderInfo,
                                    bool bCardAccessChanged,
                                    bool bCardInfoChanged,
                                    bool bCardholderDetailChanged
                                    )
            : base(operatorID, operatorLocation, cardInfo)
        {
            InitXmlCardInfo(cardInfo);
            InitXmlCardholderInfo(cardholderInfo);
            InitXmlCardAccessInfo(cardInfo);

            this.Cardrec.AccessLevelChanged = bCardAccessChanged;
            this.Cardrec.CardinfoChanged = bCardInfoChanged;
            this.Cardrec.CardholderDetailsChanged = bCardholderDetailChanged;

            this.Cardcmd.Item = this.Cardrec;
            this.Command.Item = this.Cardcmd;

            OperationType = OperationType.Modify;
        }
    };

    public class WebToGms_AddPhotoCommand : WebToGms_CardCommand
    {
        /// <summary>
        /// Attaches a cardholder photo to the card identified by chID.CardID.
        /// </summary>
        public WebToGms_AddPhotoCommand(int operatorID,
                                    string operatorLocation,
                                    CardholderID chID,
                                    byte[] imageData)
            : base(operatorID, operatorLocation, new CardInfo(chID.CardID))
        {
            // Builds a second CardInfo from the same card ID so that the CardInfo section is
            // present alongside the photo.
            InitXmlCardInfo( new CardInfo(chID.CardID) );
            
            this.Cardrec.CardholderPhotoAdded = true;
            this.Cardrec.CardholderPhoto = new ImageType();
            this.Cardrec.CardholderPhoto.imageBytes = imageData;
            // Always labels the bytes as JPEG; imageData is passed through without inspection.
            this.Cardrec.CardholderPhoto.imageFormat = ImageTypeImageFormat.jpeg;

            this.Cardcmd.Item = this.Cardrec;
            this.Command.Item = this.Cardcmd;

            OperationType = OperationType.Modify;
        }
    }
}

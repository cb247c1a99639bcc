namespace TelmeVan.Common.Properties
{
    /// <summary>The journal texts of TelmeVan.Common (Properties/Resources.resx).</summary>
    public class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        public static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("TelmeVan.Common.Properties.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        public static global::System.Globalization.CultureInfo Culture { get; set; }

        public static string AccessGroupNameChanged { get { return ResourceManager.GetString("AccessGroupNameChanged", Culture); } }

        public static string AcrAdded { get { return ResourceManager.GetString("AcrAdded", Culture); } }

        public static string AcrChange1 { get { return ResourceManager.GetString("AcrChange1", Culture); } }

        public static string AcrChange2 { get { return ResourceManager.GetString("AcrChange2", Culture); } }

        public static string AcrRemoved { get { return ResourceManager.GetString("AcrRemoved", Culture); } }

        public static string Added { get { return ResourceManager.GetString("Added", Culture); } }

        public static string AddedCard { get { return ResourceManager.GetString("AddedCard", Culture); } }

        public static string AddedGroup { get { return ResourceManager.GetString("AddedGroup", Culture); } }

        public static string CardActivated { get { return ResourceManager.GetString("CardActivated", Culture); } }

        public static string CardDeactivated { get { return ResourceManager.GetString("CardDeactivated", Culture); } }

        public static string Card__0___1__On__2_ { get { return ResourceManager.GetString("Card__0___1__On__2_", Culture); } }

        public static string ChangedNdeFunctionFrom { get { return ResourceManager.GetString("ChangedNdeFunctionFrom", Culture); } }

        public static string ChangedNdeSiteCodeFrom { get { return ResourceManager.GetString("ChangedNdeSiteCodeFrom", Culture); } }

        public static string CleardNdeSiteCode { get { return ResourceManager.GetString("CleardNdeSiteCode", Culture); } }

        public static string ClearedNdeFunction { get { return ResourceManager.GetString("ClearedNdeFunction", Culture); } }

        public static string Command_Text_Added { get { return ResourceManager.GetString("Command_Text_Added", Culture); } }

        public static string Command_Text_Blocked { get { return ResourceManager.GetString("Command_Text_Blocked", Culture); } }

        public static string CreatedAccessGroup { get { return ResourceManager.GetString("CreatedAccessGroup", Culture); } }

        public static string DeletedAccessGroup { get { return ResourceManager.GetString("DeletedAccessGroup", Culture); } }

        public static string DeletedCard { get { return ResourceManager.GetString("DeletedCard", Culture); } }

        public static string DeletedCardholder { get { return ResourceManager.GetString("DeletedCardholder", Culture); } }

        public static string NewCardholder { get { return ResourceManager.GetString("NewCardholder", Culture); } }

        public static string OfflineDoor { get { return ResourceManager.GetString("OfflineDoor", Culture); } }

        public static string OnlineCTE { get { return ResourceManager.GetString("OnlineCTE", Culture); } }

        public static string OnlineLE { get { return ResourceManager.GetString("OnlineLE", Culture); } }

        public static string OnlineNDE { get { return ResourceManager.GetString("OnlineNDE", Culture); } }

        public static string OnlineSC { get { return ResourceManager.GetString("OnlineSC", Culture); } }

        public static string Removed { get { return ResourceManager.GetString("Removed", Culture); } }

        public static string RemovedGroup { get { return ResourceManager.GetString("RemovedGroup", Culture); } }

        public static string Resident_Access__0__On__1_ { get { return ResourceManager.GetString("Resident_Access__0__On__1_", Culture); } }

        public static string SetNdeFunctionTo { get { return ResourceManager.GetString("SetNdeFunctionTo", Culture); } }

        public static string SetNdeSiteCodeTo { get { return ResourceManager.GetString("SetNdeSiteCodeTo", Culture); } }

        public static string To { get { return ResourceManager.GetString("To", Culture); } }

        public static string Unknown { get { return ResourceManager.GetString("Unknown", Culture); } }

        public static string UnknownAccessGroup { get { return ResourceManager.GetString("UnknownAccessGroup", Culture); } }
    }
}

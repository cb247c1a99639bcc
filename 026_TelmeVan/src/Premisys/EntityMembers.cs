// Members that the files of TelmeVan call on the Premisys entities.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq;

namespace TelmeVan.Premisys
{
    public partial class AccessGroup
    {
        /// <summary>The controllers of the access group's access levels.</summary>
        public static Collection<SCP> Controllers(short accessGroupId)
        {
            var scpIds = AccessLevels(accessGroupId).Where(al => al.SCP_ID.HasValue).Select(al => al.SCP_ID.Value).Distinct().ToList();
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                return new Collection<SCP>(db.SCPs.Where(scp => scpIds.Contains(scp.SCP_ID)).ToList());
            }
        }

        /// <summary>The time zones that the access group's access levels use.</summary>
        public List<TimeZone> TimeZones()
        {
            var levelIds = AccessLevels(AccessGroup_ID).Select(al => al.AccessLvl_ID).ToList();
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                var timeZoneIds = db.AccessLevelTimeZones.Where(t => levelIds.Contains(t.AccessLvl_ID) && t.TimeZone_ID.HasValue)
                    .Select(t => t.TimeZone_ID.Value).Distinct().ToList();
                return db.TimeZones.Where(tz => timeZoneIds.Contains(tz.TimeZone_ID)).ToList();
            }
        }
    }

    public partial class SCP
    {
        public static List<Card> Cards(short scpId)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                return db.Cards.Where(c => c.SCP_ID == scpId).ToList();
            }
        }

        public static int CardCount(short scpId)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                return db.Cards.Count(c => c.SCP_ID == scpId);
            }
        }
    }

    public partial class Channel
    {
        public static List<Channel> Enumerate()
        {
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                return db.Channels.ToList();
            }
        }
    }

    public partial class ElevAccessLevel
    {
        /// <summary>
        /// True when an elevator reader (Reader_Cfg_ID 4 or 5) still names the elevator access
        /// level as its standard override, which the elevator reader keeps in Pair_ACR_ID.
        /// </summary>
        public static bool IsUsedByOverrides(short elevAccessLevelId)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                return db.AccessControlReaders.Any(acr => (acr.Reader_Cfg_ID == 4 || acr.Reader_Cfg_ID == 5) && acr.Pair_ACR_ID == elevAccessLevelId);
            }
        }
    }

    public partial class Card
    {
        private EntitySet<CardUserLevel> _CardUserLevels = new EntitySet<CardUserLevel>();
        private EntitySet<CredentialCommand> _CredentialCommands = new EntitySet<CredentialCommand>();

        [Association(Storage = "_CardUserLevels", ThisKey = "Card_Number", OtherKey = "Card_Number")]
        public EntitySet<CardUserLevel> CardUserLevels { get { return _CardUserLevels; } set { _CardUserLevels.Assign(value); } }

        [Association(Storage = "_CredentialCommands", ThisKey = "Card_Number", OtherKey = "CredentialNumber")]
        public EntitySet<CredentialCommand> CredentialCommands { get { return _CredentialCommands; } set { _CredentialCommands.Assign(value); } }

        /// <summary>Links the card to the access group, once.</summary>
        public void AddAccessGroup(short accessGroupId)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                if (db.CardAccessGroups.Any(cag => cag.Card_Number == Card_Number && cag.AccessGroup_ID == accessGroupId))
                    return;
                db.CardAccessGroups.InsertOnSubmit(new CardAccessGroup { Card_Number = Card_Number, AccessGroup_ID = accessGroupId });
                db.SubmitChanges();
            }
        }
    }

    /// <summary>What became of a print job (PrintJob.PrintJobAction_Id).</summary>
    public enum PrintJobAction
    {
        PJA_None = 0,
        PJA_Purged = 1,
    }

    /// <summary>Namespace IDs of the node collections the code filters on.</summary>
    public enum NamespaceIdValue : short
    {
        Panels = NameSpaceIdEnum.SCP,
    }

    public static class Constants
    {
        public static class NameSpaces
        {
            public const short Input = NameSpaceIdEnum.Input;
            public const short Door = NameSpaceIdEnum.Door;
        }

        /// <summary>Flags of the card format command, beside the Wiegand control flags.</summary>
        [Flags]
        public enum MercCardFormatFlags : short
        {
            MCFFLAG_BIGLONG = 0x0800
        }

        /// <summary>Flags of the web services (MQTT broker) login command.</summary>
        [Flags]
        public enum MercWebServicesLoginFlags : short
        {
            WebServicesLoginFlagBackupInactive = 0x0001
        }
    }
}

namespace TelmeVan.Premisys
{
    using TelmeVan.LookupTables;

    public partial class Reader
    {
        private List<string> _cardDataFlags;

        /// <summary>The name of the reader's keypad mode in the KeypadMode lookup list.</summary>
        public string KeypadMode
        {
            get { return LookupTable.KeypadMode.Where(m => m.ID == KeypadMode_ID).Select(m => m.Name).FirstOrDefault(); }
        }

        /// <summary>The name of the reader's LED drive mode in the LedDriveMode lookup list.</summary>
        public string LedDriveMode
        {
            get { return LookupTable.LedDriveMode.Where(m => m.ID == LEDDriveMode_ID).Select(m => m.Name).FirstOrDefault(); }
        }

        /// <summary>The names of the card data format flags set in CardDataFormatFlags, built on first read.</summary>
        public List<string> CardDataFlags
        {
            get
            {
                if (_cardDataFlags == null)
                    _cardDataFlags = LookupTable.ReaderCardDataFormatFlag
                        .Where(f => ((CardDataFormatFlags ?? 0) & f.ID) != 0).Select(f => f.Name).ToList();
                return _cardDataFlags;
            }
        }
    }
}

// The access levels a card reaches through its access groups, as 028's card download reads them.
using System.Collections.Generic;
using System.Linq;

namespace TelmeVan.Premisys
{
    public partial class Card
    {
        /// <summary>
        /// One access level of one of the card's access groups, with the controller that holds it.
        /// </summary>
        public class CardAccessLevelData
        {
            public short AccessGroup_ID { get; set; }
            public short scpID { get; set; }
            public short Mercury_AccessLevel_Index { get; set; }
        }

        /// <summary>
        /// The access levels of the card's access groups that stand on a controller with a Mercury
        /// index, in the order of the groups and levels.
        /// </summary>
        public static List<CardAccessLevelData> EnumerateAccessLevels(long cardNumber)
        {
            using (var db = PremisysDataContextWrapper.DataContext)
            {
                return (from cardGroup in db.CardAccessGroups
                        where cardGroup.Card_Number == cardNumber
                        join link in db.AccessGroupLevels on cardGroup.AccessGroup_ID equals link.AccessGroup_ID
                        join level in db.AccessLevels on link.AccessLvl_ID equals level.AccessLvl_ID
                        where level.SCP_ID != null && level.Mercury_AccessLevel_Index != null
                        orderby cardGroup.AccessGroup_ID, level.AccessLvl_ID
                        select new CardAccessLevelData
                        {
                            AccessGroup_ID = cardGroup.AccessGroup_ID,
                            scpID = level.SCP_ID.Value,
                            Mercury_AccessLevel_Index = level.Mercury_AccessLevel_Index.Value,
                        }).ToList();
            }
        }
    }
}

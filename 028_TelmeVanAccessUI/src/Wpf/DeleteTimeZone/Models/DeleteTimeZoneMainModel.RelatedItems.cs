using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Premisys;
using System.Collections.Generic;
using System.Linq;

namespace TelmeVan.AccessUI.Wpf.DeleteTimeZone.Models
{
    public partial class DeleteTimeZoneMainModel
    {
        /// <summary>
        /// The items that still use a time zone being deleted: the doors whose time zone it is and
        /// the actions that set it as an output pattern. Other deleted items have none.
        /// </summary>
        private List<RelatedItemModel> GetRelatedItems(AccessBO deletedItem)
        {
            var relatedItems = new List<RelatedItemModel>();
            var timeZone = deletedItem as TimeZone;
            if (timeZone != null)
            {
                relatedItems.AddRange(GetRelatedDoors(timeZone));
                relatedItems.AddRange(GetRelatedActions(timeZone));
            }

            return relatedItems;
        }

        private List<RelatedItemModel> GetRelatedActions(TimeZone timeZone)
        {
            using (var context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                return context.GlobalActions
                              .Where(action => action.SCPActionType_ID == (short)ActionTypes.SetOutputPattern && action.Argument2 == timeZone.TimeZone_ID)
                              .Select(action => action.GlobalAction_ID)
                              .ToList()
                              .Select(actionId => new RelatedItemModel(this, timeZone, new TriggerAction(actionId)))
                              .ToList();
            }
        }
    }
}

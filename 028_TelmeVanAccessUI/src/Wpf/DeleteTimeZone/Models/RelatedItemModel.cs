/*
 * Pairs one deleted item with one item related to it for display, and asks the owning
 * DeleteTimeZoneMainModel for the type name, the total related count and whether the relation
 * still exists.
 */
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.Wpf.DeleteTimeZone.Models
{
    public class RelatedItemModel
    {
        private DeleteTimeZoneMainModel _model;
        public RelatedItemModel(DeleteTimeZoneMainModel model, AccessBO deletedItem, AccessBO relatedItem)
        {
            DeletedItem = deletedItem;
            RelatedItem = relatedItem;
            _model = model;
        }

        public AccessBO DeletedItem { get; set; }
        public AccessBO RelatedItem { get; set; }

        /// <summary>
        /// Set by Validate; false until it has run.
        /// </summary>
        public bool IsValid { get; set; }
        public string RelatedItemType
        {
            get
            {
                return _model.GetItemTypeName(RelatedItem.NameSpaceID);
            }
        }

        public int RelatedItemsCount
        {
            get { return _model.RelatedItems.Count; }
        }

        internal void Validate()
        {
            IsValid = _model.Validate(this);
        }
    }
}

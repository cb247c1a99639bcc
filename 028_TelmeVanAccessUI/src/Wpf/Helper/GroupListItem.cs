/*
 * Plain data row for a group list, holding an id, a name and three flags (inheriting, base, save
 * needed), all set by the single constructor and changeable afterwards.
 */
namespace TelmeVan.AccessUI.Wpf.Helper
{
    public class GroupListItem
    {
        public int Id { get; set; }

        public string Name { get; set; }

        public bool IsInheriting { get; set; }

        public bool IsBase { get; set; }

        public bool SaveRequired { get; set; }

        public GroupListItem(int id, string name, bool isInheriting, bool isBase, bool saveRequired)
        {
            Id = id;
            Name = name;
            IsInheriting = isInheriting;
            IsBase = isBase;
            SaveRequired = saveRequired;
        }
    }
}

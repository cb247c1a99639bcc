namespace TelmeVan.Common.Security
{
    /// <summary>What members of a hardware group may do with the group's objects.</summary>
    public class GroupHardwareSecurity
    {
        public string Name { get; set; }
        public bool HasViewPermission { get; set; }
        public bool HasAddPermission { get; set; }
        public bool HasDeletePermission { get; set; }
        public bool HasViewActionsPermission { get; set; }
    }
}

using System;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// One entry of a transaction view's filter (a source type, transaction type, site, channel,
    /// controller, ENGAGE site or gateway): its id, the name shown in the lists and whether it
    /// is selected.
    /// </summary>
    [Serializable]
    public class SettingObject
    {
        public SettingObject(int id, string name, bool setting)
        {
            ID = id;
            Name = name;
            Setting = setting;
        }

        public SettingObject(SettingObject other)
            : this(other.ID, other.Name, other.Setting)
        {
        }

        public int ID { get; set; }

        public string Name { get; set; }

        public bool Setting { get; set; }

        public override string ToString()
        {
            return Name;
        }
    }
}

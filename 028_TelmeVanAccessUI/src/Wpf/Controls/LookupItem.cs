/*
 * Read-only id, name and description triple, set once through the constructor.
 */
using System;

namespace TelmeVan.AccessUI.Wpf.Controls
{
    public class LookupItem
    {
        public Int32 Id { get; private set; }

        public String Name { get; private set; }

        public String Description { get; private set; }

        public LookupItem(Int32 id, String name, String description)
        {
            Id = id;
            Name = name;
            Description = description;
        }
    }
}

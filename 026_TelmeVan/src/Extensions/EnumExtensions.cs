using System;
using System.ComponentModel;
using System.Reflection;

namespace TelmeVan.Extensions
{
    public static class EnumExtensions
    {
        /// <summary>
        /// Gets the enum description. Included as an extension method since it may apply to any Enum
        /// </summary>
        /// <param name="value">The value.</param>
        public static string GetDescription(this Enum value)
        {
            Type type = value.GetType();
            string name = Enum.GetName(type, value);
            if (name != null)
            {
                FieldInfo field = type.GetField(name);
                if (field != null)
                {
                    DescriptionAttribute attr = Attribute.GetCustomAttribute(field, typeof(DescriptionAttribute)) as DescriptionAttribute;
                    if (attr != null)
                    {
                        return attr.Description;
                    }
                }
            }

            return null;
        }
    }
}

using System.Linq;
using System.Reflection;
using TelmeVan.Access.Common;
using Xunit;

namespace TelmeVan.Access.Tests
{
    public class StringTableTests
    {
        /// <summary>Each string that ResUI and Constant read from the access layer's table is in ResUI.resx.</summary>
        [Fact]
        public void Every_string_member_finds_its_key_in_the_table()
        {
            var missing = new[] { typeof(ResUI), typeof(Constant) }
                .SelectMany(t => t.GetProperties(BindingFlags.Public | BindingFlags.Static))
                .Where(p => p.PropertyType == typeof(string) && p.GetValue(null) == null)
                .Select(p => p.DeclaringType.Name + "." + p.Name)
                .ToList();

            Assert.Empty(missing);
        }
    }
}

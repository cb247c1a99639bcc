/*
 * Checks that ComponentHelper.LoadObject fills a class from a data reader, one column per property
 * of the same name, including nullable properties.
 */
using System;
using System.Data;
using TelmeVan.Common.Helpers;
using Xunit;

namespace TelmeVan.Common.Tests
{
    public class ComponentHelperTests
    {
        public class Row
        {
            public string Name { get; set; }
            public int? Count { get; set; }
            public DayOfWeek? Day { get; set; }
        }

        [Fact]
        public void ColumnsBindToNullableProperties()
        {
            var table = new DataTable();
            table.Columns.Add("Name", typeof(string));
            table.Columns.Add("Count", typeof(int));
            // Day is stored as an int, so the value 2 has to be converted into the nullable
            // DayOfWeek property, giving Tuesday.
            table.Columns.Add("Day", typeof(int));
            table.Rows.Add("Lobby", 3, 2);

            Row row = ComponentHelper.LoadObject<Row>(table.CreateDataReader());

            Assert.Equal("Lobby", row.Name);
            Assert.Equal(3, row.Count);
            Assert.Equal(DayOfWeek.Tuesday, row.Day);
        }
    }
}

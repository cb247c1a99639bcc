using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;

namespace TelmeVan.Extensions
{
    public static class ListExtension
    {
        /// <summary>
        /// Duplicates within rangeValues are skipped too, because each added item is checked.
        /// Contains is linear, so the cost grows with list size times range size.
        /// </summary>
        public static void AddRangeWithNoDuplicates<TInput>(this List<TInput> list,IEnumerable<TInput> rangeValues)
        {
            foreach (TInput item in rangeValues)
            {
                if (!list.Contains(item))
                    list.Add(item);
            }
        }

        /// <summary>
        /// Returns a new list that keeps the first occurrence of each item in order and leaves the
        /// input unchanged. A null item throws, since it cannot be a dictionary key.
        /// </summary>
        public static List<TInput> RemoveDuplicates<TInput>(this List<TInput> list)
        {
            List<TInput> filteredList = new List<TInput>();
            Dictionary<TInput,Int32> perf = new Dictionary<TInput, Int32>();

            foreach(TInput item in list)
            {
                if (!perf.ContainsKey(item))
                {
                    perf.Add(item, 0);
                    filteredList.Add(item);
                }
            }

            return filteredList;
        }

        /// <summary>
        /// Only the first equal occurrence moves. The same list instance is returned, and it is
        /// unchanged when the item is absent.
        /// </summary>
        public static List<T> MoveItemToTopOfList<T>(this List<T> list, T item)
        {
            if (list.Contains(item))
            {
                list.Remove(item);
                list.Insert(0, item);
            }
            
            return list;
        }

        /// <summary>
        /// Creates a data table from the input List. Uses the members of the T variable as the
        /// column names. 
        /// </summary>
        /// <typeparam name="T">Type of object in the list. Is automatically detected from list, so no need to specify</typeparam>
        /// <param name="items">List of items to convert into a table</param>
        /// <returns>A DataTable object with columns from the list type</returns>
        public static DataTable ToDataTable<T>(this List<T> items)
        {
            var tb = new DataTable();

            PropertyDescriptorCollection props = System.ComponentModel.TypeDescriptor.GetProperties(typeof(T));
            foreach (PropertyDescriptor prop in props)
            {
                tb.Columns.Add(prop.Name, Nullable.GetUnderlyingType(prop.PropertyType) ?? prop.PropertyType);

            }
            foreach (T item in items)
            {
                var row = tb.NewRow();
                foreach (PropertyDescriptor prop in props)
                {
                    // A null property value is stored as DBNull.
                    row[prop.Name] = prop.GetValue(item) ?? DBNull.Value;
                }
                tb.Rows.Add(row);
            }
            return tb;
        }
    }
}

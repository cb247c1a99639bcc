/*
 * Reflection helpers that fill objects and collections from an IDataReader. Each Load method reads
 * the rows, either handing each row to LoadDataFromReader or taking values straight from a named
 * or the first column. Each one closes the reader in a finally block, even when a row fails.
 * LoadDataFromReader matches each result column to a property by name, ignoring case, or else to a
 * public field. SetPropertyValue converts a value to the property's type, including enums and
 * nullable types, before assigning it.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Reflection;

namespace TelmeVan.Common.Helpers
{
    public abstract class ComponentHelper
    {
        [System.ComponentModel.Localizable(false)]
        public static void LoadDataFromReader(object objectToBind, IDataReader dr)
        {
            // Holds the column currently being bound, so the error text can name it.
            string fieldName = string.Empty;

            try
            {
                DataTable schemaTable = dr.GetSchemaTable();
                Type clsType = objectToBind.GetType();

                if (dr != null && objectToBind != null)
                {
                    PropertyInfo[] props = clsType.GetProperties();
                    FieldInfo[] fields = clsType.GetFields();
                    PropertyInfo prop;
                    FieldInfo field;

                    foreach (DataRow dataRow in schemaTable.Rows)
                    {
                        // Column names come from the schema table's ColumnName entries, one per
                        // result column, in order.
                        fieldName = (string)dataRow["ColumnName"];
                        object fieldValue = dr[fieldName];
                        
                        // Null and DBNull values are skipped, which leaves the member's existing
                        // value in place.
                        if (fieldValue != null && fieldValue != DBNull.Value)
                        {
                            // Matching ignores case, so a column EMP_NAME binds to a property
                            // Emp_Name. Non-public properties are found too, but only writable
                            // ones are set.
                            prop = clsType.GetProperty(fieldName,
                                BindingFlags.Public |
                                BindingFlags.NonPublic |
                                BindingFlags.IgnoreCase |
                                BindingFlags.Instance |
                                BindingFlags.SetProperty);

                            try
                            {
                                if (prop != null)
                                {
                                    if (prop.CanWrite)
                                    {
                                        SetPropertyValue(objectToBind, prop, fieldValue);
                                    }
                                }
                                else
                                {
                                    // Fields are looked up only when no property matches. This
                                    // lookup has no IgnoreCase, so the name must match exactly.
                                    // Only public fields are set, and they get the raw value with
                                    // no type conversion.
                                    field = clsType.GetField(
                                        fieldName,
                                        BindingFlags.Instance |
                                        BindingFlags.Public |
                                        BindingFlags.NonPublic |
                                        BindingFlags.SetField);

                                    if (field != null)
                                    {
                                        if (field.IsPublic)
                                        {
                                            field.SetValue(objectToBind, fieldValue);
                                        }
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // Wraps the failure with the column name, the target type, and the
                                // value with its runtime type.
                                throw new Exception("The system encountered an error in the LoadDataFromReader method. " +
                                                    "Field Name: " + fieldName +
                                                    ", Object To Bind: " + objectToBind.GetType() +
                                                    ", Value: " + dr[fieldName] + " " + dr[fieldName].GetType() +
                                                    " InnerExeption: " + ex.Message, ex);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure leaves this method as a plain Exception that carries only the
                // message of what was caught.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Binds only the first row and returns null when the reader has no rows; the reader is
        /// closed either way.
        /// </summary>
        public static TObject LoadObject<TObject>(IDataReader reader) where TObject : class, new()
        {
            TObject result = null;

            try
            {
                if (reader.Read())
                {
                    result = new TObject();
                    LoadDataFromReader(result, reader);
                }
            }
            finally
            {
                reader.Close();
            }
            return result;
        }

        /// <summary>
        /// Creates and binds one TObject per row and adds each to the list in reader order; an
        /// empty reader gives an empty list.
        /// </summary>
        public static TObjectCollection LoadCollection<TObjectCollection, TObject>(IDataReader reader)
            where TObjectCollection : IList, new()
            where TObject : new()
        {
            TObjectCollection result = new TObjectCollection();

            try
            {
                while (reader.Read())
                {
                    TObject item = new TObject();
                    LoadDataFromReader(item, reader);
                    result.Add(item);
                }
            }
            finally
            {
                reader.Close();
            }
            return result;
        }

        public static Dictionary<int, string> LoadDictionary(IDataReader reader, [System.ComponentModel.Localizable(false)] string KeyMapping,
                                                                                 [System.ComponentModel.Localizable(false)] string ValueMapping)
        {
            Dictionary<int, string> result = new Dictionary<int, string>();

            try
            {
                while (reader.Read())
                {
                    // Keys are converted to int and values to string. A repeated key makes
                    // Dictionary.Add throw, though the reader is still closed.
                    result.Add(Convert.ToInt32(reader[KeyMapping]), Convert.ToString(reader[ValueMapping]));
                }
            }
            finally
            {
                reader.Close();
            }
            return result;
        }

        public static TDictionary LoadDictionary<TDictionary>(IDataReader reader, string KeyMapping, string ValueMapping)
            where TDictionary : IDictionary, new()
        {
            TDictionary result = new TDictionary();
            try
            {
                while (reader.Read())
                {
                    // Keys and values are added as the raw reader objects, with no conversion.
                    result.Add(reader[KeyMapping], reader[ValueMapping]);
                }
            }
            finally
            {
                reader.Close();
            }
            return result;
        }

        public static Dictionary<int, string> LoadDictionary(IDataReader reader)
        {
            // Uses the columns named id and name.
            return LoadDictionary(reader, "id", "name");
        }

        public static TList LoadList<TList>(IDataReader reader)
            where TList : IList, new()
        {
            TList result = new TList();
            try
            {
                while (reader.Read())
                {
                    // Takes the first column of each row by ordinal.
                    result.Add(reader[0]);
                }
            }
            finally
            {
                reader.Close();
            }
            return result;
        }

        public static TList LoadList<TList>(IDataReader reader, string itemMapping)
            where TList : IList, new()
        {
            TList result = new TList();
            try
            {
                while (reader.Read())
                {
                    // Takes the named column of each row.
                    result.Add(reader[itemMapping]);
                }
            }
            finally
            {
                reader.Close();
            }
            return result;
        }

        public static void SetPropertyValue(object obj, string propName, object propValue)
        {
            // Finds the property by name, ignoring case, as GetPropertyInfo does, then converts
            // the value and sets it.
            PropertyInfo propInfo = GetPropertyInfo(obj, propName);
            SetPropertyValue(obj, propInfo, propValue);
        }

        /// <summary>
        /// Does nothing for read-only properties. propValue must not be null, because its runtime
        /// type is read before any conversion.
        /// </summary>
        public static void SetPropertyValue(object obj, PropertyInfo objProperty, object propValue)
        {
            if (objProperty.CanWrite)
            {
                // Conversion is skipped when the type names already match, ignoring case. An Int32
                // value for an Int32 property is assigned as it is. An Int32 for an int? property
                // differs, since the property type is named Nullable`1, so it goes on to be
                // converted to int.
                if (!string.Equals(objProperty.PropertyType.Name, propValue.GetType().Name, StringComparison.OrdinalIgnoreCase))
                {
                    Type targetType = Nullable.GetUnderlyingType(objProperty.PropertyType) ?? objProperty.PropertyType;
                    // Enums accept a name or number as a string through Enum.Parse. Int and
                    // decimal values go through Convert.ToInt32, so a decimal 2 becomes the member
                    // with value 2. Any other value is passed to Enum.ToObject unchanged.
                    if (targetType.IsEnum)
                    {
                        if (propValue is string)
                        {
                            propValue = Enum.Parse(targetType, (string) propValue);
                        }
                        else
                        {
                            if (propValue is int || propValue is decimal)
                            {
                                propValue = Enum.ToObject(targetType, Convert.ToInt32(propValue));
                            }
                            else
                            {
                                propValue = Enum.ToObject(targetType, propValue);
                            }
                        }
                    }
                    else
                    {
                        // Every other target type uses Convert.ChangeType with the current UI
                        // culture, which decides how text such as numbers and dates is read.
                        propValue = Convert.ChangeType(propValue, targetType, CultureInfo.CurrentUICulture);
                    }
                }
                objProperty.SetValue(obj,propValue,null);
            }
        }

        public static PropertyInfo GetPropertyInfo(object obj, string propName)
        {
            // Matches instance properties, public or not, ignoring case; returns null when none
            // matches.
            return obj.GetType().GetProperty(
                propName,
                BindingFlags.Public |
                BindingFlags.NonPublic |
                BindingFlags.IgnoreCase |
                BindingFlags.Instance |
                BindingFlags.GetProperty);
        }
    }
}

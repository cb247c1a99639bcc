using System;
using System.Collections.Generic;
using System.Linq;
using TelmeVan.Premisys;

namespace TelmeVan.Utilities
{
    public static class MobileFieldsHelper
    {
        public static List<MobileFieldSelection> LoadFields()
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var result =
                    db.MobileFields.OrderBy(mf => mf.DisplayOrder)
                        .Select(mf => new MobileFieldSelection()
                            {
                                DataType = mf.DataType,
                                TableName = mf.TableName,
                                FieldName = mf.FieldName,
                                DisplayOrder = mf.DisplayOrder,
                                Searchable = mf.Searchable
                            });

                return result.ToList();
            }
        }

        public static void SaveFields(MobileFieldSelection[] fields)
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                db.Connection.Open();
                db.Transaction = db.Connection.BeginTransaction();

                var currentList = db.MobileFields.ToList();
                db.MobileFields.DeleteAllOnSubmit(currentList);
                db.SubmitChanges();

                for (var i = 0; i <= fields.GetUpperBound(0); i++)
                {
                    var mobileField = new MobileField()
                    {
                        DisplayOrder = i,
                        TableName = fields[i].TableName,
                        FieldName = fields[i].FieldName,
                        DataType = fields[i].DataType,
                        Searchable = fields[i].Searchable
                    };

                    db.MobileFields.InsertOnSubmit(mobileField);
                }

                db.SubmitChanges();
                db.Transaction.Commit();
            }
        }

        /// <summary>
        /// Deletes an individual field from the Mobile_Fields table.
        /// </summary>
        /// <param name="tableName">Table name.</param>
        /// <param name="fieldName">Field name.</param>
        public static void DeleteField(string tableName, string fieldName)
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Check that the field exists in the table.
                var fields =
                    db.MobileFields.Where(f => f.TableName.ToUpper() == tableName.ToUpper()
                                               && f.FieldName.ToUpper() == fieldName.ToUpper()).ToList();

                if (!fields.Any())
                {
                    return;
                }

                // Delete the field.
                db.MobileFields.DeleteAllOnSubmit(fields);
                db.SubmitChanges();

                // At this point the field was deleted, but that leaves a gap in the Display_Order.
                // Get the remaining fields, loop through, correcting the Display_Order, and commit so that
                // there are no gaps in Display_Order.
                ReorganizeRemainingFields(db);
            }
        }

        /// <summary>
        /// Deletes all fields from the Mobile_Fields table that have the provided table name.
        /// </summary>
        /// <param name="tableName">Table name.</param>
        public static void DeleteTable(string tableName)
        {
            using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // Make sure the table exists in the list.
                var fields =
                    db.MobileFields.Where(f => f.TableName.ToUpper() == tableName.ToUpper()).ToList();

                if (!fields.Any())
                {
                    return;
                }

                // Delete the fields tied to this table.
                db.MobileFields.DeleteAllOnSubmit(fields);
                db.SubmitChanges();

                // At this point the fields were deleted, but that leaves a gap in the Display_Order.
                // Get the remaining fields, loop through, correcting the Display_Order, and commit so that
                // there are no gaps in Display_Order.
                ReorganizeRemainingFields(db);
            }
        }

        private static void ReorganizeRemainingFields(PremisysDataContext db)
        {
            var fields = db.MobileFields.OrderBy(mf => mf.DisplayOrder).ToList();
            var i = 0;
            fields.ForEach(mf => mf.DisplayOrder = i++);
            db.SubmitChanges();
        }
    }
}

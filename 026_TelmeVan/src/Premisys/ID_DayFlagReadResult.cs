/*
 * Holds one row of a day flag read: a non-nullable SmallInt DayFlag with optional Name and
 * Description text, each written by LINQ to SQL into the private field named by its Storage
 * setting.
 */
namespace TelmeVan.Premisys {
    using System.Data.Linq;

    public class ID_DayFlagReadResult {
        private short _DayFlag;

        private string _Name;

        private string _Description;

        public ID_DayFlagReadResult() {
        }

        /// <summary>
        /// NOT NULL maps to a plain short, so DayFlag is 0 until a row or a caller sets it.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DayFlag", DbType="SmallInt NOT NULL")]
        public short DayFlag {
            get {
                return this._DayFlag;
            }
            set {
                if ((this._DayFlag != value)) {
                    this._DayFlag = value;
                }
            }
        }

        /// <summary>
        /// Name and Description are NVarChar(255) columns that allow NULL, so either can be null.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
        public string Name {
            get {
                return this._Name;
            }
            set {
                if ((this._Name != value)) {
                    this._Name = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
        public string Description {
            get {
                return this._Description;
            }
            set {
                if ((this._Description != value)) {
                    this._Description = value;
                }
            }
        }
    }
}

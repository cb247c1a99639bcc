/*
 * Check-box column whose template is a DataGridViewDisabledCheckBoxCell, so each row gets a cell
 * that can be disabled on its own. Replacing the template is restricted to compatible types.
 */
using System;
using System.Windows.Forms;

namespace TelmeVan.DataGrid
{
    public class DataGridViewDisabledCheckBoxColumn : DataGridViewCheckBoxColumn
    {
        #region Constructor
        public DataGridViewDisabledCheckBoxColumn()
        {
            this.CellTemplate = new DataGridViewDisabledCheckBoxCell();
        }
        #endregion

        #region Properties
        public override DataGridViewCell CellTemplate
        {
            get
            {
                return base.CellTemplate;
            }
            set
            {
                // Passes when the template's type is DataGridViewDisabledCheckBoxCell or one of
                // its base classes, and throws InvalidCastException for any other type. Null is
                // let through.
                if (value != null &&
                    !value.GetType().IsAssignableFrom(typeof(DataGridViewDisabledCheckBoxCell)))
                {
                    throw (new InvalidCastException());
                }
                base.CellTemplate = value;
            }
        }
        #endregion
    }
}

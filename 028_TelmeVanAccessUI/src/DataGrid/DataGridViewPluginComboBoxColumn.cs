/*
 * Combo box column whose constructor installs a DataGridViewPluginComboBoxCell as template. The
 * template setter accepts null and otherwise throws InvalidCastException when the IsAssignableFrom
 * check against that cell type fails.
 */
using System;
using System.Windows.Forms;

namespace TelmeVan.AccessUI.DataGrid
{
    public class DataGridViewPluginComboBoxColumn : DataGridViewComboBoxColumn
    {
        public override DataGridViewCell CellTemplate
        {
            get
            {
                return base.CellTemplate;
            }
            set
            {
                if (value != null &&
                    !value.GetType().IsAssignableFrom(typeof(DataGridViewPluginComboBoxCell)))
                {
                    throw new InvalidCastException();
                }
                base.CellTemplate = value;
            }
        }
        public DataGridViewPluginComboBoxColumn()
            : base()
        {
            CellTemplate = new DataGridViewPluginComboBoxCell();
        }
    }
}

/*
 * Shows an ACR name read-only and lets the user pick one point type from a list built from an
 * id-to-name map, with the current id preselected. The OK button and a double-click on the list
 * both run the custom validator, which accepts exactly one selected row. On success the chosen id
 * and name are copied into PointTypeId and PointTypeName and the form closes with OK.
 */
namespace TelmeVan.AccessUI
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Windows.Forms;
    using System.Threading;
    using System.Resources;
    using TelmeVan.CustomValidation;

    public partial class MPGAcrPointTypeSelectionDialog : Form
    {
        /// <summary>
        /// These defaults stay as returned unless OK passes validation, so callers should check
        /// DialogResult first.
        /// </summary>
        private int _PointTypeId = -1;
        private string _PointTypeName = String.Empty;

        public int PointTypeId
        {
            get
            {
                return this._PointTypeId;
            }
        }

        public string PointTypeName
        {
            get
            {
                return this._PointTypeName;
            }
        }

        #region Constructors
        [Localizable(false)]
        public MPGAcrPointTypeSelectionDialog(string acrName, int pointTypeIdCurrent, Dictionary<int, string> mapPointTypeIdToName)
        {
            // Must run first because it creates the text box and list filled below.
            InitializeComponent();

            // set the ACR name text box
            this._TextBoxAcr.Text = acrName;


            // populate the point type list...
            PopulatePointTypes(pointTypeIdCurrent, mapPointTypeIdToName);

            // set the help file name
            this.helpProvider1.HelpNamespace = Application.StartupPath + @"\" + Thread.CurrentThread.CurrentUICulture.Name + @"\IDentiHelp.chm";
        }
        #endregion

        #region Dispose
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion

        /// <summary>
        /// Each row shows the name and keeps the id in Tag, for example map {3:"Entry",7:"Exit"}
        /// with current 7 preselects "Exit"; if the current id is not in the map, no row starts
        /// selected.
        /// </summary>
        private void PopulatePointTypes(int pointTypeIdCurrent, Dictionary<int, string> mapPointTypeIdToName)
        {
            foreach (KeyValuePair<int, string> kvp in mapPointTypeIdToName)
            {
                ListViewItem item = new ListViewItem(kvp.Value);
                item.Tag = kvp.Key;

                if (kvp.Key == pointTypeIdCurrent)
                {
                    item.Selected = true;
                }

                this._ListViewPointType.Items.Add(item);
            }
        }

        #region CustomValidatorValidating
        /// <summary>
        /// Zero or several selected rows both fail.
        /// </summary>
        private void _CustomValidatorPointType_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            // Assume valid
            e.Valid = true;

            // If a point type is not selected, return invalid
            if (this._ListViewPointType.SelectedItems.Count != 1)
            {
                e.Valid = false;
            }
        }
        #endregion

        #region Event handler to close on button click
        private void _ButtonOk_Click(object sender, EventArgs e)
        {
            // Perform validation
            this._CustomValidatorPointType.Validate();
            // Index 0 exists here because validation required exactly one selected row; Tag holds
            // the int id set when the list was populated.
            if (this._CustomValidatorPointType.IsValid)
            {
                // Get the selected point type id
                this._PointTypeId = Convert.ToInt32(this._ListViewPointType.SelectedItems[0].Tag);
                this._PointTypeName = this._ListViewPointType.SelectedItems[0].Text;
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }
        #endregion

        private void _ButtonCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
    }
}

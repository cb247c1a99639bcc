/*
 * Collects a new IP or MAC address for each SIO board of a controller that needs one before its
 * addressing mode changes. The constructor reads every board of the controller and keeps those
 * with SIOType_ID 87 or 143. In IP mode all of these boards are kept; in the other modes only
 * those lacking a MAC address are kept. Each kept board gets one row with the board in the row's
 * Tag, and the column for the other mode is removed. OK validates every row, and only then does
 * GetControls write the parsed addresses back to the matching boards and close the dialog with OK.
 * NoSiosToUpdate tells whether any board was listed.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Windows.Forms;

using TelmeVan.Access.Common;
using TelmeVan.CustomValidation;

namespace TelmeVan.AccessUI.OtherDialogs
{
    /// <summary>
    /// Supply information required to update existing device addressing mode
    /// </summary>
    public class SioAddressingUpdateDialog : Form
    {
        /// <summary>
        /// The SCP controller.
        /// </summary>
        private SCP _controller;

        /// <summary>
        /// The desired addressing mode.
        /// </summary>
        private readonly AddressingMode _addressingMode;

        /// <summary>
        /// List of SIO board requiring updates
        /// </summary>
        private List<SIO> _sioList;

        /// <summary>
        /// Determined if all devices are updated
        /// </summary>
        public bool NoSiosToUpdate
        {
            get
            {
                // _sioList is null when the parameterless constructor was used, because that
                // constructor loads no boards.
                return (_sioList == null) || !_sioList.Any();
            }
        }

        /// <summary>
        /// Constructor for this class
        /// </summary>
        public SioAddressingUpdateDialog()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Constructor for this class
        /// </summary>
        public SioAddressingUpdateDialog(SCP controller, AddressingMode addressingMode)
        {
            this.InitializeComponent();
            this._controller = controller;
            // Every board is read before PopulateDataGridView filters on MacAddress and
            // SIOType_ID.
            foreach (SIO sio in _controller.SCPSios)
            {
                sio.Read();
            }
            // Must be set before PopulateDataGridView, which picks both the boards and the visible
            // columns from it.
            _addressingMode = addressingMode;
            
            PopulateDataGridView();
        }

        /// <summary>
        /// Create list and DataGridView rows of the SIO boards needing updates
        /// </summary>
        private void PopulateDataGridView()
        {
            // For example, in MacAddress mode a type 87 board that already has a MAC is skipped
            // and one without a MAC is listed. In InternetProtocol mode both are listed. Boards of
            // any other type are never listed.
            _sioList = _controller
                .SCPSios
                .Cast<SIO>()
                .Where(s => ((_addressingMode == AddressingMode.InternetProtocol) ||
                             ((_addressingMode != AddressingMode.InternetProtocol) && (s.MacAddress == null))) &&
                            ((s.SIOType_ID == 87) || (s.SIOType_ID == 143)))
                .ToList();

            foreach (SIO sio in _sioList)
            {
                // The row is added while all three columns exist, so the empty string lands in the
                // MAC column and the IP cell stays unset.
                var row = new List<object> { sio.Name, "" };
                int idx = this._dataGridViewSios.Rows.Add(row.ToArray());
                this._dataGridViewSios.Rows[idx].Tag = sio;
            }

            // Once one address column is removed, Cells[1] is the remaining entry column, which
            // the validator and GetControls both read.
            switch (_addressingMode)
            {
                case AddressingMode.InternetProtocol:
                    this._dataGridViewSios.Columns.Remove(this._columnMac);
                    break;
                case AddressingMode.None:
                case AddressingMode.MacAddress:
                    this._dataGridViewSios.Columns.Remove(this._columnIp);
                    break;
            }
        }

        private void _customValidatorDataGrid_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            // Check for missing or incomplete fields
            try
            {
                e.Valid = true;
                foreach (DataGridViewRow rowEntry in this._dataGridViewSios.Rows)
                {
                    // An empty or untouched entry cell fails validation, and the loop stops at the
                    // first failing row.
                    if (string.IsNullOrEmpty((string)rowEntry.Cells[1].Value))
                    {
                        e.Valid = false;
                        break;
                    }

                    System.Net.IPAddress ipAddress;
                    if (_addressingMode == AddressingMode.InternetProtocol)
                    {
                        // The value is trimmed before parsing, as GetControls also does, so
                        // surrounding spaces are accepted.
                        if (!System.Net.IPAddress.TryParse(((string)rowEntry.Cells[1].Value).Trim(), out ipAddress))
                        {
                            e.Valid = false;
                            break;
                        }
                    }
                    else
                    {
                        var macAddress = MACAddress.FromString((string)rowEntry.Cells[1].Value);
                        // MACAddress.FromString returning null marks the text as unparseable.
                        if (macAddress == null)
                        {
                            e.Valid = false;
                            break;
                        }
                    }
                }
            }
            catch (System.Exception excp)
            {
                // Any exception during validation is passed to the application handler and
                // reported, and the dialog then closes with Cancel.
                AppContext.One.ExHandler.Handle(excp);

                System.Windows.Forms.MessageBox.Show(
                    Constant.ExceptionFailValidation,
                    Constant.HeaderValidationError, MessageBoxButtons.OK, MessageBoxIcon.Error);
                this.DialogResult = DialogResult.Cancel;
                this.Close();
            }
        }

        private void _buttonOK_Click(object sender, EventArgs e)
        {
            _customValidatorDataGrid.Validate();
            // When validation fails, DialogResult None keeps the form open so the user can correct
            // the rows.
            if (_customValidatorDataGrid.IsValid)
            {
                this.GetControls();
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
            else
                this.DialogResult = DialogResult.None;
        }

        private void _buttonCancel_Click(object sender, EventArgs e)
        {
            // No board values are written on Cancel.
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void GetControls()
        {
            foreach (DataGridViewRow row in _dataGridViewSios.Rows)
            {
                // The row is matched by reference to the SIO object stored in its Tag, which came
                // from this same SCPSios list.
                var sio = _controller.SCPSios.Cast<SIO>().First(s => row.Tag == s);
                if (_addressingMode == AddressingMode.InternetProtocol)
                {
                    sio.IpAddress = IPAddress.Parse(((string)row.Cells[1].Value).Trim());
                }
                else
                {
                    sio.MacAddress = MACAddress.FromString(((string)row.Cells[1].Value).Trim());
                    // Setting a MAC address also clears any stored IpAddress on the board.
                    sio.IpAddress = null;
                }
            }
        }

        #region Dispose and InitializeComponent
        /// <summary>
        /// Required field for designer.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">
        /// True if managed resources should be disposed; otherwise, false.
        /// </param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SioAddressingUpdateDialog));
            this._buttonOK = new System.Windows.Forms.Button();
            this._buttonCancel = new System.Windows.Forms.Button();
            this._dataGridViewSios = new System.Windows.Forms.DataGridView();
            this._columnName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._columnMac = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._columnIp = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._labelInstructions = new System.Windows.Forms.Label();
            this._customValidatorDataGrid = new TelmeVan.CustomValidation.CustomValidator();
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewSios)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorDataGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // _buttonOK
            // 
            this._buttonOK.Location = new System.Drawing.Point(372, 290);
            this._buttonOK.Name = "_buttonOK";
            this._buttonOK.Size = new System.Drawing.Size(88, 24);
            this._buttonOK.TabIndex = 1;
            this._buttonOK.Text = "OK";
            this._buttonOK.UseVisualStyleBackColor = true;
            this._buttonOK.Click += new System.EventHandler(this._buttonOK_Click);
            // 
            // _buttonCancel
            // 
            this._buttonCancel.Location = new System.Drawing.Point(466, 290);
            this._buttonCancel.Name = "_buttonCancel";
            this._buttonCancel.Size = new System.Drawing.Size(88, 24);
            this._buttonCancel.TabIndex = 3;
            this._buttonCancel.Text = "Cancel";
            this._buttonCancel.UseVisualStyleBackColor = true;
            this._buttonCancel.Click += new System.EventHandler(this._buttonCancel_Click);
            // 
            // _dataGridViewSios
            // 
            this._dataGridViewSios.AllowUserToAddRows = false;
            this._dataGridViewSios.AllowUserToDeleteRows = false;
            this._dataGridViewSios.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this._dataGridViewSios.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._dataGridViewSios.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this._columnName,
            this._columnMac,
            this._columnIp});
            this._dataGridViewSios.Location = new System.Drawing.Point(15, 35);
            this._dataGridViewSios.Name = "_dataGridViewSios";
            this._dataGridViewSios.Size = new System.Drawing.Size(543, 249);
            this._dataGridViewSios.TabIndex = 4;
            // 
            // _columnName
            // 
            this._columnName.HeaderText = "IO Board Name";
            this._columnName.Name = "_columnName";
            this._columnName.ReadOnly = true;
            // 
            // _columnMac
            // 
            this._columnMac.HeaderText = "MAC Address";
            this._columnMac.Name = "_columnMac";
            // 
            // _columnIp
            // 
            this._columnIp.HeaderText = "IP Address";
            this._columnIp.Name = "_columnIp";
            // 
            // _labelInstructions
            // 
            this._labelInstructions.AutoSize = true;
            this._labelInstructions.Location = new System.Drawing.Point(12, 9);
            this._labelInstructions.Name = "_labelInstructions";
            this._labelInstructions.Size = new System.Drawing.Size(310, 13);
            this._labelInstructions.TabIndex = 5;
            this._labelInstructions.Text = "Additional information is required to change the addressing mode";
            // 
            // _customValidatorDataGrid
            // 
            this._customValidatorDataGrid.ControlToValidate = this._dataGridViewSios;
            this._customValidatorDataGrid.ErrorMessage = "Data is missing or incorrectly formatted";
            this._customValidatorDataGrid.Icon = ((System.Drawing.Icon)(resources.GetObject("_customValidatorDataGrid.Icon")));
            this._customValidatorDataGrid.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorDataGrid_Validating);
            // 
            // SioAddressingUpdateDialog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(578, 321);
            this.Controls.Add(this._labelInstructions);
            this.Controls.Add(this._dataGridViewSios);
            this.Controls.Add(this._buttonCancel);
            this.Controls.Add(this._buttonOK);
            this.Name = "SioAddressingUpdateDialog";
            this.Text = "SIO Update Required";
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewSios)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorDataGrid)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private System.Windows.Forms.Button _buttonOK;
        private System.Windows.Forms.Button _buttonCancel;
        private System.Windows.Forms.DataGridView _dataGridViewSios;
        private System.Windows.Forms.Label _labelInstructions;
        private System.Windows.Forms.DataGridViewTextBoxColumn _columnName;
        private System.Windows.Forms.DataGridViewTextBoxColumn _columnMac;
        private System.Windows.Forms.DataGridViewTextBoxColumn _columnIp;
        private CustomValidator _customValidatorDataGrid;
    }
}

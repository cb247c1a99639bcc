using TelmeVan.Common;

namespace TelmeVan.AccessUI.OtherDialogs
{
    partial class OfflineDiscoveryDialog
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            this._buttonCancel = new System.Windows.Forms.Button();
            this._buttonAdd = new System.Windows.Forms.Button();
            this._dataGridViewAvailableLocks = new System.Windows.Forms.DataGridView();
            this._columnSelected = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this._columnName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._columnType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._columnDeviceId = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._ucFilterSearch = new ucFilterSearch();
            this._textBoxDeviceId = new System.Windows.Forms.TextBox();
            this._labelDeviceId = new System.Windows.Forms.Label();
            this._labelDescription = new System.Windows.Forms.Label();
            this._panelDescription = new System.Windows.Forms.Panel();
            this._checkBoxManualAdd = new System.Windows.Forms.CheckBox();
            this._progressBar = new System.Windows.Forms.ProgressBar();
            this._comboBoxType = new System.Windows.Forms.ComboBox();
            this._labelType = new System.Windows.Forms.Label();
            this._buttonRefresh = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewAvailableLocks)).BeginInit();
            this._panelDescription.SuspendLayout();
            this.SuspendLayout();
            // 
            // _buttonCancel
            // 
            this._buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this._buttonCancel.Location = new System.Drawing.Point(497, 501);
            this._buttonCancel.Name = "_buttonCancel";
            this._buttonCancel.Size = new System.Drawing.Size(75, 23);
            this._buttonCancel.TabIndex = 0;
            this._buttonCancel.Text = "Cancel";
            this._buttonCancel.UseVisualStyleBackColor = true;
            // 
            // _buttonAdd
            // 
            this._buttonAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonAdd.DialogResult = System.Windows.Forms.DialogResult.OK;
            this._buttonAdd.Enabled = false;
            this._buttonAdd.Location = new System.Drawing.Point(416, 501);
            this._buttonAdd.Name = "_buttonAdd";
            this._buttonAdd.Size = new System.Drawing.Size(75, 23);
            this._buttonAdd.TabIndex = 1;
            this._buttonAdd.Text = "Add";
            this._buttonAdd.UseVisualStyleBackColor = true;
            // 
            // _dataGridViewAvailableLocks
            // 
            this._dataGridViewAvailableLocks.AllowUserToAddRows = false;
            this._dataGridViewAvailableLocks.AllowUserToDeleteRows = false;
            this._dataGridViewAvailableLocks.AllowUserToResizeRows = false;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this._dataGridViewAvailableLocks.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this._dataGridViewAvailableLocks.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._dataGridViewAvailableLocks.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this._columnSelected,
            this._columnName,
            this._columnType,
            this._columnDeviceId});
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this._dataGridViewAvailableLocks.DefaultCellStyle = dataGridViewCellStyle2;
            this._dataGridViewAvailableLocks.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke;
            this._dataGridViewAvailableLocks.Location = new System.Drawing.Point(12, 117);
            this._dataGridViewAvailableLocks.Name = "_dataGridViewAvailableLocks";
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this._dataGridViewAvailableLocks.RowHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this._dataGridViewAvailableLocks.RowHeadersVisible = false;
            this._dataGridViewAvailableLocks.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this._dataGridViewAvailableLocks.Size = new System.Drawing.Size(560, 378);
            this._dataGridViewAvailableLocks.TabIndex = 2;
            this._dataGridViewAvailableLocks.CurrentCellDirtyStateChanged += new System.EventHandler(this.OnCurrentCellDirtyStateChanged);
            this._dataGridViewAvailableLocks.Sorted += new System.EventHandler(this.OnSorted);
            // 
            // _columnSelected
            // 
            this._columnSelected.HeaderText = "";
            this._columnSelected.Name = "_columnSelected";
            this._columnSelected.Width = 30;
            // 
            // _columnName
            // 
            this._columnName.HeaderText = "Name";
            this._columnName.Name = "_columnName";
            this._columnName.ReadOnly = true;
            this._columnName.Width = 300;
            // 
            // _columnType
            // 
            this._columnType.HeaderText = "Type";
            this._columnType.Name = "_columnType";
            this._columnType.ReadOnly = true;
            // 
            // _columnDeviceId
            // 
            this._columnDeviceId.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this._columnDeviceId.HeaderText = "Device ID";
            this._columnDeviceId.Name = "_columnDeviceId";
            this._columnDeviceId.ReadOnly = true;
            // 
            // _ucFilterSearch
            // 
            this._ucFilterSearch.DefaultText = "  Search";
            this._ucFilterSearch.FontStyle = System.Drawing.FontStyle.Regular;
            this._ucFilterSearch.Location = new System.Drawing.Point(382, 91);
            this._ucFilterSearch.Name = "_ucFilterSearch";
            this._ucFilterSearch.Size = new System.Drawing.Size(190, 20);
            this._ucFilterSearch.TabIndex = 3;
            // 
            // _textBoxDeviceId
            // 
            this._textBoxDeviceId.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this._textBoxDeviceId.Enabled = false;
            this._textBoxDeviceId.Location = new System.Drawing.Point(73, 62);
            this._textBoxDeviceId.Name = "_textBoxDeviceId";
            this._textBoxDeviceId.Size = new System.Drawing.Size(186, 20);
            this._textBoxDeviceId.TabIndex = 4;
            // 
            // _labelDeviceId
            // 
            this._labelDeviceId.AutoSize = true;
            this._labelDeviceId.Location = new System.Drawing.Point(9, 65);
            this._labelDeviceId.Name = "_labelDeviceId";
            this._labelDeviceId.Size = new System.Drawing.Size(58, 13);
            this._labelDeviceId.TabIndex = 5;
            this._labelDeviceId.Text = "Device ID:";
            // 
            // _labelDescription
            // 
            this._labelDescription.Dock = System.Windows.Forms.DockStyle.Fill;
            this._labelDescription.Location = new System.Drawing.Point(0, 0);
            this._labelDescription.Name = "_labelDescription";
            this._labelDescription.Size = new System.Drawing.Size(560, 47);
            this._labelDescription.TabIndex = 6;
            this._labelDescription.Text = "Select a device to add. If you do not have a connection to the Sydero server, s" +
    "elect \'Add Manually\' and type in the device ID.";
            // 
            // _panelDescription
            // 
            this._panelDescription.Controls.Add(this._labelDescription);
            this._panelDescription.Location = new System.Drawing.Point(12, 15);
            this._panelDescription.Name = "_panelDescription";
            this._panelDescription.Size = new System.Drawing.Size(560, 47);
            this._panelDescription.TabIndex = 7;
            // 
            // _checkBoxManualAdd
            // 
            this._checkBoxManualAdd.AutoSize = true;
            this._checkBoxManualAdd.Location = new System.Drawing.Point(169, 92);
            this._checkBoxManualAdd.Name = "_checkBoxManualAdd";
            this._checkBoxManualAdd.Size = new System.Drawing.Size(90, 17);
            this._checkBoxManualAdd.TabIndex = 8;
            this._checkBoxManualAdd.Text = "Add Manually";
            this._checkBoxManualAdd.UseVisualStyleBackColor = true;
            this._checkBoxManualAdd.CheckStateChanged += new System.EventHandler(this.OnManualCheckStateChanged);
            // 
            // _progressBar
            // 
            this._progressBar.Location = new System.Drawing.Point(12, 501);
            this._progressBar.MarqueeAnimationSpeed = 30;
            this._progressBar.Name = "_progressBar";
            this._progressBar.Size = new System.Drawing.Size(141, 23);
            this._progressBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
            this._progressBar.TabIndex = 9;
            // 
            // _comboBoxType
            // 
            this._comboBoxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._comboBoxType.Enabled = false;
            this._comboBoxType.FormattingEnabled = true;
            this._comboBoxType.Location = new System.Drawing.Point(73, 90);
            this._comboBoxType.Name = "_comboBoxType";
            this._comboBoxType.Size = new System.Drawing.Size(80, 21);
            this._comboBoxType.TabIndex = 10;
            // 
            // _labelType
            // 
            this._labelType.AutoSize = true;
            this._labelType.Location = new System.Drawing.Point(33, 93);
            this._labelType.Name = "_labelType";
            this._labelType.Size = new System.Drawing.Size(34, 13);
            this._labelType.TabIndex = 11;
            this._labelType.Text = "Type:";
            // 
            // _buttonRefresh
            // 
            this._buttonRefresh.Location = new System.Drawing.Point(159, 501);
            this._buttonRefresh.Name = "_buttonRefresh";
            this._buttonRefresh.Size = new System.Drawing.Size(75, 23);
            this._buttonRefresh.TabIndex = 12;
            this._buttonRefresh.Text = "Refresh";
            this._buttonRefresh.UseVisualStyleBackColor = true;
            this._buttonRefresh.Click += new System.EventHandler(this.OnRefreshClick);
            // 
            // OfflineDiscoveryDialog
            // 
            this.AcceptButton = this._buttonAdd;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this._buttonCancel;
            this.ClientSize = new System.Drawing.Size(584, 536);
            this.Controls.Add(this._buttonRefresh);
            this.Controls.Add(this._labelType);
            this.Controls.Add(this._comboBoxType);
            this.Controls.Add(this._progressBar);
            this.Controls.Add(this._checkBoxManualAdd);
            this.Controls.Add(this._panelDescription);
            this.Controls.Add(this._labelDeviceId);
            this.Controls.Add(this._textBoxDeviceId);
            this.Controls.Add(this._ucFilterSearch);
            this.Controls.Add(this._dataGridViewAvailableLocks);
            this.Controls.Add(this._buttonAdd);
            this.Controls.Add(this._buttonCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimumSize = new System.Drawing.Size(600, 550);
            this.Name = "OfflineDiscoveryDialog";
            this.ShowIcon = false;
            this.Text = "Available Locks";
            this.Load += new System.EventHandler(this.OnLoad);
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewAvailableLocks)).EndInit();
            this._panelDescription.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button _buttonCancel;
        private System.Windows.Forms.Button _buttonAdd;
        private System.Windows.Forms.DataGridView _dataGridViewAvailableLocks;
        private ucFilterSearch _ucFilterSearch;
        private System.Windows.Forms.TextBox _textBoxDeviceId;
        private System.Windows.Forms.Label _labelDeviceId;
        private System.Windows.Forms.Label _labelDescription;
        private System.Windows.Forms.Panel _panelDescription;
        private System.Windows.Forms.CheckBox _checkBoxManualAdd;
        private System.Windows.Forms.DataGridViewCheckBoxColumn _columnSelected;
        private System.Windows.Forms.DataGridViewTextBoxColumn _columnName;
        private System.Windows.Forms.DataGridViewTextBoxColumn _columnType;
        private System.Windows.Forms.DataGridViewTextBoxColumn _columnDeviceId;
        private System.Windows.Forms.ProgressBar _progressBar;
        private System.Windows.Forms.ComboBox _comboBoxType;
        private System.Windows.Forms.Label _labelType;
        private System.Windows.Forms.Button _buttonRefresh;
    }
}

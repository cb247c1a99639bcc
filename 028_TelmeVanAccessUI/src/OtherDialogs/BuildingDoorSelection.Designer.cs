namespace TelmeVan.AccessUI.OtherDialogs
{
    partial class BuildingDoorSelection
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
            if (disposing && (components != null))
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
            this._buttonCancel = new System.Windows.Forms.Button();
            _buttonAdd = new System.Windows.Forms.Button();
            _labelInstructions = new System.Windows.Forms.Label();
            _dataGridView = new System.Windows.Forms.DataGridView();
            _columnSelected = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            _columnSite = new System.Windows.Forms.DataGridViewTextBoxColumn();
            _columnControllerGateway = new System.Windows.Forms.DataGridViewTextBoxColumn();
            _columnDoorLock = new System.Windows.Forms.DataGridViewTextBoxColumn();
            _ucFilterSearch = new Common.ucFilterSearch();
            ((System.ComponentModel.ISupportInitialize)(this._dataGridView)).BeginInit();
            this.SuspendLayout();
            // 
            // _buttonCancel
            // 
            this._buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonCancel.Location = new System.Drawing.Point(570, 402);
            this._buttonCancel.Name = "_buttonCancel";
            this._buttonCancel.Size = new System.Drawing.Size(88, 24);
            this._buttonCancel.TabIndex = 4;
            this._buttonCancel.Text = "Cancel";
            this._buttonCancel.UseVisualStyleBackColor = true;
            this._buttonCancel.Click += new System.EventHandler(this._buttonCancel_Click);
            // 
            // _buttonAdd
            // 
            this._buttonAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonAdd.Enabled = false;
            this._buttonAdd.Location = new System.Drawing.Point(476, 402);
            this._buttonAdd.Name = "_buttonAdd";
            this._buttonAdd.Size = new System.Drawing.Size(88, 24);
            this._buttonAdd.TabIndex = 3;
            this._buttonAdd.Text = "Add";
            this._buttonAdd.UseVisualStyleBackColor = true;
            this._buttonAdd.Click += new System.EventHandler(this._buttonAdd_Click);
            // 
            // _labelInstructions
            // 
            this._labelInstructions.AutoSize = true;
            this._labelInstructions.Location = new System.Drawing.Point(18, 13);
            this._labelInstructions.Name = "_labelInstructions";
            this._labelInstructions.Size = new System.Drawing.Size(221, 13);
            this._labelInstructions.TabIndex = 0;
            this._labelInstructions.Text = "Select one or more doors to add to a building.";
            // 
            // _dataGridView
            // 
            this._dataGridView.AllowUserToAddRows = false;
            this._dataGridView.AllowUserToDeleteRows = false;
            this._dataGridView.AllowUserToResizeRows = false;
            this._dataGridView.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this._dataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._dataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this._columnSelected,
            this._columnSite,
            this._columnControllerGateway,
            this._columnDoorLock});
            this._dataGridView.Location = new System.Drawing.Point(9, 59);
            this._dataGridView.Name = "_dataGridView";
            this._dataGridView.RowHeadersVisible = false;
            this._dataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this._dataGridView.Size = new System.Drawing.Size(649, 337);
            this._dataGridView.TabIndex = 1;
            this._dataGridView.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this._dataGridView_CellValueChanged);
            this._dataGridView.MouseUp += new System.Windows.Forms.MouseEventHandler(_dataGridView_MouseUp);
            // 
            // _columnSelected
            // 
            this._columnSelected.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this._columnSelected.DataPropertyName = "Selected";
            this._columnSelected.FillWeight = 7F;
            this._columnSelected.HeaderText = "";
            this._columnSelected.Name = "_columnSelected";
            this._columnSelected.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this._columnSelected.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // _columnSite
            // 
            this._columnSite.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this._columnSite.DataPropertyName = "Site";
            this._columnSite.FillWeight = 31F;
            this._columnSite.HeaderText = "Site";
            this._columnSite.Name = "_columnSite";
            // 
            // _columnControllerGateway
            // 
            this._columnControllerGateway.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this._columnControllerGateway.DataPropertyName = "ControllerOrGateway";
            this._columnControllerGateway.FillWeight = 31F;
            this._columnControllerGateway.HeaderText = "Controller / Gateway";
            this._columnControllerGateway.Name = "_columnControllerGateway";
            // 
            // _columnDoorLock
            // 
            this._columnDoorLock.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this._columnDoorLock.DataPropertyName = "Name";
            this._columnDoorLock.FillWeight = 31F;
            this._columnDoorLock.HeaderText = "Door / Lock";
            this._columnDoorLock.Name = "_columnDoorLock";
            // 
            // _ucFilterSearch
            // 
            this._ucFilterSearch.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this._ucFilterSearch.DefaultText = "  Search";
            this._ucFilterSearch.FontStyle = System.Drawing.FontStyle.Regular;
            this._ucFilterSearch.Location = new System.Drawing.Point(468, 33);
            this._ucFilterSearch.Name = "_ucFilterSearch";
            this._ucFilterSearch.Size = new System.Drawing.Size(190, 20);
            this._ucFilterSearch.TabIndex = 2;
            // 
            // BuildingDoorSelection
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(670, 437);
            this.Controls.Add(this._ucFilterSearch);
            this.Controls.Add(this._dataGridView);
            this.Controls.Add(this._labelInstructions);
            this.Controls.Add(this._buttonAdd);
            this.Controls.Add(this._buttonCancel);
            this.MinimumSize = new System.Drawing.Size(686, 476);
            this.Name = "BuildingDoorSelection";
            this.ShowIcon = false;
            this.Text = "Door Selection";
            this.Load += new System.EventHandler(this.BuildingDoorSelection_Load);
            ((System.ComponentModel.ISupportInitialize)(this._dataGridView)).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Button _buttonCancel;
        private System.Windows.Forms.Button _buttonAdd;
        private System.Windows.Forms.Label _labelInstructions;
        private System.Windows.Forms.DataGridView _dataGridView;
        private Common.ucFilterSearch _ucFilterSearch;
        private System.Windows.Forms.DataGridViewCheckBoxColumn _columnSelected;
        private System.Windows.Forms.DataGridViewTextBoxColumn _columnSite;
        private System.Windows.Forms.DataGridViewTextBoxColumn _columnControllerGateway;
        private System.Windows.Forms.DataGridViewTextBoxColumn _columnDoorLock;
    }
}

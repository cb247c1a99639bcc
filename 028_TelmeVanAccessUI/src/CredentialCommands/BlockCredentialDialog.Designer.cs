using System.Windows.Forms;
using TelmeVan.Common;

namespace TelmeVan.AccessUI.CredentialCommands
{
    partial class BlockCredentialDialog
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
            this._textBoxCardNumber = new System.Windows.Forms.TextBox();
            this._cardNumberLabel = new TelmeVan.BusinessObject.Designer.Label();
            this._buttonCancel = new System.Windows.Forms.Button();
            this._buttonAdd = new System.Windows.Forms.Button();
            this._ucFilterSearch = new ucFilterSearch();
            this._dataGridViewDoors = new System.Windows.Forms.DataGridView();
            this._columnCheckbox = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this._columnName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._columnType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._labelInfo = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewDoors)).BeginInit();
            this.SuspendLayout();
            // 
            // _textBoxCardNumber
            // 
            this._textBoxCardNumber.Location = new System.Drawing.Point(93, 41);
            this._textBoxCardNumber.MaxLength = 19;
            this._textBoxCardNumber.Name = "_textBoxCardNumber";
            this._textBoxCardNumber.Size = new System.Drawing.Size(190, 20);
            this._textBoxCardNumber.TabIndex = 3;
            // 
            // _cardNumberLabel
            // 
            this._cardNumberLabel.FontColor = System.Drawing.SystemColors.ControlText;
            this._cardNumberLabel.ForeColor = System.Drawing.SystemColors.ControlText;
            this._cardNumberLabel.Image = null;
            this._cardNumberLabel.IsBindable = true;
            this._cardNumberLabel.IsBounded = false;
            this._cardNumberLabel.IsDirty = false;
            this._cardNumberLabel.Location = new System.Drawing.Point(12, 41);
            this._cardNumberLabel.MaskType =  ((TelmeVan.BusinessObject.Utilities.Masking.MaskType)TelmeVan.BusinessObject.Utilities.Masking.MaskType.NoMask);
            this._cardNumberLabel.Name = "_cardNumberLabel";
            this._cardNumberLabel.Relation = "?";
            this._cardNumberLabel.RelTreeNode = null;
            this._cardNumberLabel.Size = new System.Drawing.Size(75, 20);
            this._cardNumberLabel.TabIndex = 1;
            this._cardNumberLabel.Text = "Card Number:";
            this._cardNumberLabel.TextAlign =  System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // _buttonCancel
            // 
            this._buttonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this._buttonCancel.Location = new System.Drawing.Point(497, 451);
            this._buttonCancel.Name = "_buttonCancel";
            this._buttonCancel.Size = new System.Drawing.Size(75, 23);
            this._buttonCancel.TabIndex = 2;
            this._buttonCancel.Text = "Cancel";
            this._buttonCancel.UseVisualStyleBackColor = true;
            // 
            // _buttonAdd
            // 
            this._buttonAdd.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this._buttonAdd.DialogResult = System.Windows.Forms.DialogResult.OK;
            this._buttonAdd.Location = new System.Drawing.Point(416, 451);
            this._buttonAdd.Name = "_buttonAdd";
            this._buttonAdd.Size = new System.Drawing.Size(75, 23);
            this._buttonAdd.TabIndex = 1;
            this._buttonAdd.Text = "Block";
            this._buttonAdd.UseVisualStyleBackColor = true;
            // 
            // _ucFilterSearch
            // 
            this._ucFilterSearch.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this._ucFilterSearch.DefaultText = "  Search";
            this._ucFilterSearch.FontStyle = System.Drawing.FontStyle.Regular;
            this._ucFilterSearch.Location = new System.Drawing.Point(382, 41);
            this._ucFilterSearch.Name = "_ucFilterSearch";
            this._ucFilterSearch.Size = new System.Drawing.Size(190, 20);
            this._ucFilterSearch.TabIndex = 4;
            // 
            // _dataGridViewDoors
            // 
            this._dataGridViewDoors.AllowUserToAddRows = false;
            this._dataGridViewDoors.AllowUserToDeleteRows = false;
            this._dataGridViewDoors.AllowUserToResizeRows = false;
            this._dataGridViewDoors.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this._dataGridViewDoors.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._dataGridViewDoors.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this._columnCheckbox,
            this._columnName,
            this._columnType});
            this._dataGridViewDoors.Location = new System.Drawing.Point(12, 67);
            this._dataGridViewDoors.Name = "_dataGridViewDoors";
            this._dataGridViewDoors.RowHeadersVisible = false;
            this._dataGridViewDoors.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this._dataGridViewDoors.Size = new System.Drawing.Size(560, 378);
            this._dataGridViewDoors.TabIndex = 0;
            this._dataGridViewDoors.Sorted += new System.EventHandler(this._dataGridViewDoors_Sorted);
            this._dataGridViewDoors.MouseUp += new System.Windows.Forms.MouseEventHandler(this._dataGridViewDoors_MouseUp);
            // 
            // _columnCheckbox
            // 
            this._columnCheckbox.DataPropertyName = "Selected";
            this._columnCheckbox.HeaderText = "";
            this._columnCheckbox.Name = "_columnCheckbox";
            this._columnCheckbox.Width = 30;
            // 
            // _columnName
            // 
            this._columnName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this._columnName.DataPropertyName = "Name";
            this._columnName.HeaderText = "Name";
            this._columnName.Name = "_columnName";
            this._columnName.ReadOnly = true;
            // 
            // _columnType
            // 
            this._columnType.DataPropertyName = "Type";
            this._columnType.HeaderText = "Type";
            this._columnType.Name = "_columnType";
            this._columnType.ReadOnly = true;
            // 
            // _labelInfo
            // 
            this._labelInfo.AutoSize = true;
            this._labelInfo.Location = new System.Drawing.Point(12, 16);
            this._labelInfo.Name = "_labelInfo";
            this._labelInfo.Size = new System.Drawing.Size(392, 13);
            this._labelInfo.TabIndex = 8;
            this._labelInfo.Text = "To block resident access enter card number and select appropriate door or group.";
            // 
            // BlockCredentialDialog
            // 
            this.AcceptButton = this._buttonAdd;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(584, 486);
            this.Controls.Add(this._labelInfo);
            this.Controls.Add(this._dataGridViewDoors);
            this.Controls.Add(this._ucFilterSearch);
            this.Controls.Add(this._buttonAdd);
            this.Controls.Add(this._buttonCancel);
            this.Controls.Add(this._cardNumberLabel);
            this.Controls.Add(this._textBoxCardNumber);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.MinimumSize = new System.Drawing.Size(600, 525);
            this.Name = "BlockCredentialDialog";
            this.Text = "Block Resident Access";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.BlockCredentialDialog_FormClosing);
            this.Load += new System.EventHandler(this.OnLoad);
            ((System.ComponentModel.ISupportInitialize)(this._dataGridViewDoors)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.TextBox _textBoxCardNumber;
        private TelmeVan.BusinessObject.Designer.Label _cardNumberLabel;
        private Button _buttonCancel;
        private Button _buttonAdd;
        private ucFilterSearch _ucFilterSearch;
        private DataGridView _dataGridViewDoors;
        private DataGridViewCheckBoxColumn _columnCheckbox;
        private DataGridViewTextBoxColumn _columnName;
        private DataGridViewTextBoxColumn _columnType;
        private Label _labelInfo;
    }
}

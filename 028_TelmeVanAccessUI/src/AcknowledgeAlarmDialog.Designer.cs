namespace TelmeVan.AccessUI
{
    partial class AcknowledgeAlarmDialog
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AcknowledgeAlarmDialog));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            this._lblTransactionDescription = new System.Windows.Forms.Label();
            this._txtTransactionDescription = new System.Windows.Forms.TextBox();
            this._txtInstructions = new System.Windows.Forms.TextBox();
            this._lblInstructions = new System.Windows.Forms.Label();
            this._lblResponseHistory = new System.Windows.Forms.Label();
            this._cmdCancel = new System.Windows.Forms.Button();
            this._cmdClearAlarm = new System.Windows.Forms.Button();
            this._cmdAcknowledge = new System.Windows.Forms.Button();
            this._cmdAddNotes = new System.Windows.Forms.Button();
            this._gridResponse = new System.Windows.Forms.DataGridView();
            this.colResponseDateTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colResponseGMTTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colResponseNotes = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this._txtDisplayNoteText = new System.Windows.Forms.TextBox();
            ((System.ComponentModel.ISupportInitialize)(this._gridResponse)).BeginInit();
            this.SuspendLayout();
            // 
            // _lblTransactionDescription
            // 
            resources.ApplyResources(this._lblTransactionDescription, "_lblTransactionDescription");
            this._lblTransactionDescription.Name = "_lblTransactionDescription";
            // 
            // _txtTransactionDescription
            // 
            resources.ApplyResources(this._txtTransactionDescription, "_txtTransactionDescription");
            this._txtTransactionDescription.BackColor = System.Drawing.SystemColors.Window;
            this._txtTransactionDescription.Name = "_txtTransactionDescription";
            this._txtTransactionDescription.ReadOnly = true;
            // 
            // _txtInstructions
            // 
            resources.ApplyResources(this._txtInstructions, "_txtInstructions");
            this._txtInstructions.BackColor = System.Drawing.SystemColors.Window;
            this._txtInstructions.Name = "_txtInstructions";
            this._txtInstructions.ReadOnly = true;
            // 
            // _lblInstructions
            // 
            resources.ApplyResources(this._lblInstructions, "_lblInstructions");
            this._lblInstructions.Name = "_lblInstructions";
            // 
            // _lblResponseHistory
            // 
            resources.ApplyResources(this._lblResponseHistory, "_lblResponseHistory");
            this._lblResponseHistory.Name = "_lblResponseHistory";
            // 
            // _cmdCancel
            // 
            resources.ApplyResources(this._cmdCancel, "_cmdCancel");
            this._cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this._cmdCancel.Name = "_cmdCancel";
            this._cmdCancel.UseVisualStyleBackColor = true;
            this._cmdCancel.Click += new System.EventHandler(this._cmdCancel_Click);
            // 
            // _cmdClearAlarm
            // 
            resources.ApplyResources(this._cmdClearAlarm, "_cmdClearAlarm");
            this._cmdClearAlarm.Name = "_cmdClearAlarm";
            this._cmdClearAlarm.UseVisualStyleBackColor = true;
            this._cmdClearAlarm.Click += new System.EventHandler(this._cmdClearAlarm_Click);
            // 
            // _cmdAcknowledge
            // 
            resources.ApplyResources(this._cmdAcknowledge, "_cmdAcknowledge");
            this._cmdAcknowledge.Name = "_cmdAcknowledge";
            this._cmdAcknowledge.UseVisualStyleBackColor = true;
            this._cmdAcknowledge.Click += new System.EventHandler(this._cmdAcknowledge_Click);
            // 
            // _cmdAddNotes
            // 
            resources.ApplyResources(this._cmdAddNotes, "_cmdAddNotes");
            this._cmdAddNotes.Name = "_cmdAddNotes";
            this._cmdAddNotes.UseVisualStyleBackColor = true;
            this._cmdAddNotes.Click += new System.EventHandler(this._cmdAddNotes_Click);
            // 
            // _gridResponse
            // 
            resources.ApplyResources(this._gridResponse, "_gridResponse");
            this._gridResponse.AllowUserToAddRows = false;
            this._gridResponse.AllowUserToDeleteRows = false;
            this._gridResponse.AllowUserToOrderColumns = true;
            this._gridResponse.AllowUserToResizeRows = false;
            this._gridResponse.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this._gridResponse.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colResponseDateTime,
            this.colResponseGMTTime,
            this.colResponseNotes});
            this._gridResponse.Name = "_gridResponse";
            this._gridResponse.RowHeadersVisible = false;
            this._gridResponse.RowTemplate.Height = 20;
            this._gridResponse.RowTemplate.ReadOnly = true;
            this._gridResponse.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this._gridResponse_CellClick);
            this._gridResponse.SelectionChanged += new System.EventHandler(this._gridResponse_SelectionChanged);
            // 
            // colResponseDateTime
            // 
            this.colResponseDateTime.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.colResponseDateTime.DataPropertyName = "NoteDateTime";
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.Format = "g";
            dataGridViewCellStyle1.NullValue = null;
            this.colResponseDateTime.DefaultCellStyle = dataGridViewCellStyle1;
            this.colResponseDateTime.FillWeight = 25F;
            resources.ApplyResources(this.colResponseDateTime, "colResponseDateTime");
            this.colResponseDateTime.Name = "colResponseDateTime";
            this.colResponseDateTime.ReadOnly = true;
            this.colResponseDateTime.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            // 
            // colResponseGMTTime
            // 
            this.colResponseGMTTime.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None;
            this.colResponseGMTTime.DataPropertyName = "NoteGmtDateTime";
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.Format = "g";
            dataGridViewCellStyle2.NullValue = null;
            this.colResponseGMTTime.DefaultCellStyle = dataGridViewCellStyle2;
            this.colResponseGMTTime.FillWeight = 25F;
            resources.ApplyResources(this.colResponseGMTTime, "colResponseGMTTime");
            this.colResponseGMTTime.Name = "colResponseGMTTime";
            this.colResponseGMTTime.ReadOnly = true;
            this.colResponseGMTTime.Resizable = System.Windows.Forms.DataGridViewTriState.False;
            // 
            // colResponseNotes
            // 
            this.colResponseNotes.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.colResponseNotes.DataPropertyName = "NoteData";
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.NullValue = null;
            this.colResponseNotes.DefaultCellStyle = dataGridViewCellStyle3;
            resources.ApplyResources(this.colResponseNotes, "colResponseNotes");
            this.colResponseNotes.Name = "colResponseNotes";
            this.colResponseNotes.ReadOnly = true;
            // 
            // _txtDisplayNoteText
            // 
            resources.ApplyResources(this._txtDisplayNoteText, "_txtDisplayNoteText");
            this._txtDisplayNoteText.Name = "_txtDisplayNoteText";
            this._txtDisplayNoteText.ReadOnly = true;
            // 
            // AcknowledgeAlarmDialog
            // 
            this.AcceptButton = this._cmdAddNotes;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this._cmdCancel;
            this.Controls.Add(this._txtDisplayNoteText);
            this.Controls.Add(this._gridResponse);
            this.Controls.Add(this._cmdAddNotes);
            this.Controls.Add(this._cmdAcknowledge);
            this.Controls.Add(this._cmdClearAlarm);
            this.Controls.Add(this._cmdCancel);
            this.Controls.Add(this._lblResponseHistory);
            this.Controls.Add(this._txtInstructions);
            this.Controls.Add(this._lblInstructions);
            this.Controls.Add(this._txtTransactionDescription);
            this.Controls.Add(this._lblTransactionDescription);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AcknowledgeAlarmDialog";
            ((System.ComponentModel.ISupportInitialize)(this._gridResponse)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label _lblTransactionDescription;
        private System.Windows.Forms.TextBox _txtTransactionDescription;
        private System.Windows.Forms.TextBox _txtInstructions;
        private System.Windows.Forms.Label _lblInstructions;
        private System.Windows.Forms.Label _lblResponseHistory;
        private System.Windows.Forms.Button _cmdCancel;
        private System.Windows.Forms.Button _cmdClearAlarm;
        private System.Windows.Forms.Button _cmdAcknowledge;
        private System.Windows.Forms.Button _cmdAddNotes;
        private System.Windows.Forms.DataGridView _gridResponse;
        private System.Windows.Forms.TextBox _txtDisplayNoteText;
        private System.Windows.Forms.DataGridViewTextBoxColumn colResponseDateTime;
        private System.Windows.Forms.DataGridViewTextBoxColumn colResponseGMTTime;
        private System.Windows.Forms.DataGridViewTextBoxColumn colResponseNotes;
    }
}

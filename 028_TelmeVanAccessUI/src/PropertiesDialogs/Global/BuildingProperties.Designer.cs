using System.ComponentModel;
using System.Windows.Forms;
using TelmeVan.AccessUI.Controls;

namespace TelmeVan.AccessUI.PropertiesDialogs.Global
{
    partial class BuildingProperties
    {
        private IContainer components;
        private DataGridView _dataGridViewDoors;
        private Button _buttonAddDoor;
        private Button _buttonDelete;
        private TabPage _tabPageTimeZones;
        private Label _labelTimeZoneMessage;
        private DataGridView _dataGridViewTimeZones;
        private Button _buttonAddTimeZone;
        private DataGridViewCheckBoxColumn _columnTimeZoneSelected;
        private DataGridViewTextBoxColumn _columnTimeZone;
        private DataGridViewCheckBoxColumn _columnDoorSelected;
        private DataGridViewTextBoxColumn _columnSite;
        private DataGridViewTextBoxColumn _columnControllerGateway;
        private DataGridViewTextBoxColumn _columnName;
        private DataGridViewCheckBoxColumn _columnMode;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            _dataGridViewDoors = new DataGridView();
            _columnDoorSelected = new DataGridViewCheckBoxColumn();
            _columnSite = new DataGridViewTextBoxColumn();
            _columnControllerGateway = new DataGridViewTextBoxColumn();
            _columnName = new DataGridViewTextBoxColumn();
            _columnMode = new DataGridViewCheckBoxColumn();
            _buttonAddDoor = new Button();
            _buttonDelete = new Button();
            _tabPageTimeZones = new TabPage();
            _dataGridViewTimeZones = new DataGridView();
            _columnTimeZoneSelected = new DataGridViewCheckBoxColumn();
            _columnTimeZone = new DataGridViewTextBoxColumn();
            _buttonAddTimeZone = new Button();
            _labelTimeZoneMessage = new Label();
            _TabControlProperties.SuspendLayout();
            _TabPageMain.SuspendLayout();
            ((ISupportInitialize) _FormValidator).BeginInit();
            ((ISupportInitialize) _RequiredFieldValidatorName).BeginInit();
            ((ISupportInitialize) _dataGridViewDoors).BeginInit();
            _tabPageTimeZones.SuspendLayout();
            ((ISupportInitialize) _dataGridViewTimeZones).BeginInit();
            SuspendLayout();
            // 
            // _TabControlProperties
            // 
            _TabControlProperties.Controls.Add(_tabPageTimeZones);
            _TabControlProperties.Size = new System.Drawing.Size(773, 463);
            _TabControlProperties.SelectedIndexChanged += _TabControlProperties_SelectedIndexChanged;
            _TabControlProperties.Controls.SetChildIndex(_tabPagePermissions, 0);
            _TabControlProperties.Controls.SetChildIndex(_tabPageTimeZones, 0);
            _TabControlProperties.Controls.SetChildIndex(_TabPageMain, 0);
            // 
            // _TabPageMain
            // 
            _TabPageMain.Controls.Add(_buttonAddDoor);
            _TabPageMain.Controls.Add(_dataGridViewDoors);
            _TabPageMain.Size = new System.Drawing.Size(765, 437);
            _TabPageMain.Text = @"Doors";
            _TabPageMain.Controls.SetChildIndex(_LabelName, 0);
            _TabPageMain.Controls.SetChildIndex(_TextBoxName, 0);
            _TabPageMain.Controls.SetChildIndex(_LabelDescription, 0);
            _TabPageMain.Controls.SetChildIndex(_TextBoxDescription, 0);
            _TabPageMain.Controls.SetChildIndex(_dataGridViewDoors, 0);
            _TabPageMain.Controls.SetChildIndex(_buttonAddDoor, 0);
            // 
            // _LabelInstructions
            // 
            _LabelInstructions.Text = @"Enter the information for this Building.";
            // 
            // _ButtonCancel
            // 
            _ButtonCancel.Location = new System.Drawing.Point(689, 516);
            // 
            // _ButtonOK
            // 
            _ButtonOK.Location = new System.Drawing.Point(593, 516);
            // 
            // _checkSetDefault
            // 
            _checkSetDefault.Location = new System.Drawing.Point(7, 521);
            // 
            // _tabPagePermissions
            // 
            _tabPagePermissions.Size = new System.Drawing.Size(765, 437);
            // 
            // _dataGridViewDoors
            // 
            _dataGridViewDoors.AllowUserToAddRows = false;
            _dataGridViewDoors.AllowUserToDeleteRows = false;
            _dataGridViewDoors.AllowUserToResizeRows = false;
            _dataGridViewDoors.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            _dataGridViewDoors.Columns.AddRange(new DataGridViewColumn[] {_columnDoorSelected, _columnSite, _columnControllerGateway, _columnName, _columnMode});
            _dataGridViewDoors.Location = new System.Drawing.Point(3, 109);
            _dataGridViewDoors.Name = "_dataGridViewDoors";
            _dataGridViewDoors.RowHeadersVisible = false;
            _dataGridViewDoors.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            _dataGridViewDoors.Size = new System.Drawing.Size(739, 325);
            _dataGridViewDoors.TabIndex = 5;
            _dataGridViewDoors.CellPainting += _dataGridViewDoors_CellPainting;
            _dataGridViewDoors.MouseUp += _dataGridViewDoors_MouseUp;
            // 
            // _columnDoorSelected
            // 
            _columnDoorSelected.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            _columnDoorSelected.DataPropertyName = "Selected";
            _columnDoorSelected.FillWeight = 7F;
            _columnDoorSelected.HeaderText = "";
            _columnDoorSelected.Name = "_columnDoorSelected";
            // 
            // _columnSite
            // 
            _columnSite.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            _columnSite.DataPropertyName = "Site";
            _columnSite.FillWeight = 28F;
            _columnSite.HeaderText = "Site";
            _columnSite.Name = "_columnSite";
            // 
            // _columnControllerGateway
            // 
            _columnControllerGateway.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            _columnControllerGateway.DataPropertyName = "ControllerOrGateway";
            _columnControllerGateway.FillWeight = 28F;
            _columnControllerGateway.HeaderText = "Controller / Gateway";
            _columnControllerGateway.Name = "_columnControllerGateway";
            // 
            // _columnName
            // 
            _columnName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            _columnName.DataPropertyName = "Name";
            _columnName.FillWeight = 28F;
            _columnName.HeaderText = "Door / Lock";
            _columnName.Name = "_columnName";
            // 
            // _columnMode
            // 
            _columnMode.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            _columnMode.DataPropertyName = "IsLockout";
            _columnMode.FillWeight = 9F;
            _columnMode.HeaderText = "Lockout";
            _columnMode.Name = "_columnMode";
            _columnMode.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            // 
            // _buttonAddDoor
            // 
            _buttonAddDoor.Anchor = ((AnchorStyles) ((AnchorStyles.Top | AnchorStyles.Right)));
            _buttonAddDoor.Location = new System.Drawing.Point(667, 80);
            _buttonAddDoor.Name = "_buttonAddDoor";
            _buttonAddDoor.Size = new System.Drawing.Size(75, 23);
            _buttonAddDoor.TabIndex = 6;
            _buttonAddDoor.Text = @"Add Door";
            _buttonAddDoor.UseVisualStyleBackColor = true;
            _buttonAddDoor.Click += _buttonAddDoor_Click;
            // 
            // _buttonDelete
            // 
            _buttonDelete.Anchor = ((AnchorStyles) ((AnchorStyles.Bottom | AnchorStyles.Right)));
            _buttonDelete.Enabled = false;
            _buttonDelete.Location = new System.Drawing.Point(499, 516);
            _buttonDelete.Name = "_buttonDelete";
            _buttonDelete.Size = new System.Drawing.Size(88, 24);
            _buttonDelete.TabIndex = 10;
            _buttonDelete.Text = @"Delete";
            _buttonDelete.UseVisualStyleBackColor = true;
            _buttonDelete.Click += _buttonDelete_Click;
            // 
            // _tabPageTimeZones
            // 
            _tabPageTimeZones.Controls.Add(_dataGridViewTimeZones);
            _tabPageTimeZones.Controls.Add(_buttonAddTimeZone);
            _tabPageTimeZones.Controls.Add(_labelTimeZoneMessage);
            _tabPageTimeZones.Location = new System.Drawing.Point(4, 22);
            _tabPageTimeZones.Name = "_tabPageTimeZones";
            _tabPageTimeZones.Size = new System.Drawing.Size(496, 246);
            _tabPageTimeZones.TabIndex = 4;
            _tabPageTimeZones.Text = "Time Zones";
            _tabPageTimeZones.UseVisualStyleBackColor = true;
            // 
            // _dataGridViewTimeZones
            // 
            _dataGridViewTimeZones.AllowUserToAddRows = false;
            _dataGridViewTimeZones.AllowUserToDeleteRows = false;
            _dataGridViewTimeZones.AllowUserToResizeRows = false;
            _dataGridViewTimeZones.Anchor = ((AnchorStyles) ((((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right)));
            _dataGridViewTimeZones.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            _dataGridViewTimeZones.Columns.AddRange(new DataGridViewColumn[] {_columnTimeZoneSelected, _columnTimeZone});
            _dataGridViewTimeZones.Location = new System.Drawing.Point(3, 82);
            _dataGridViewTimeZones.Name = "_dataGridViewTimeZones";
            _dataGridViewTimeZones.RowHeadersVisible = false;
            _dataGridViewTimeZones.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            _dataGridViewTimeZones.Size = new System.Drawing.Size(470, 161);
            _dataGridViewTimeZones.TabIndex = 2;
            _dataGridViewTimeZones.CellValueChanged += _dataGridViewTimeZones_CellValueChanged;
            _dataGridViewTimeZones.MouseUp += _dataGridViewTimeZones_MouseUp;
            // 
            // _columnTimeZoneSelected
            // 
            _columnTimeZoneSelected.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            _columnTimeZoneSelected.DataPropertyName = "Selected";
            _columnTimeZoneSelected.FillWeight = 7F;
            _columnTimeZoneSelected.HeaderText = "";
            _columnTimeZoneSelected.Name = "_columnTimeZoneSelected";
            // 
            // _columnTimeZone
            // 
            _columnTimeZone.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            _columnTimeZone.DataPropertyName = "Name";
            _columnTimeZone.FillWeight = 93F;
            _columnTimeZone.HeaderText = "Time Zone";
            _columnTimeZone.Name = "_columnTimeZone";
            // 
            // _buttonAddTimeZone
            // 
            _buttonAddTimeZone.Anchor = ((AnchorStyles) ((AnchorStyles.Top | AnchorStyles.Right)));
            _buttonAddTimeZone.Location = new System.Drawing.Point(374, 53);
            _buttonAddTimeZone.Name = "_buttonAddTimeZone";
            _buttonAddTimeZone.Size = new System.Drawing.Size(99, 23);
            _buttonAddTimeZone.TabIndex = 1;
            _buttonAddTimeZone.Text = @"Add Time Zone";
            _buttonAddTimeZone.UseVisualStyleBackColor = true;
            _buttonAddTimeZone.Click += _buttonAddTimeZone_Click;
            // 
            // _labelTimeZoneMessage
            // 
            _labelTimeZoneMessage.Location = new System.Drawing.Point(9, 12);
            _labelTimeZoneMessage.Name = "_labelTimeZoneMessage";
            _labelTimeZoneMessage.Size = new System.Drawing.Size(744, 30);
            _labelTimeZoneMessage.TabIndex = 0;
            _labelTimeZoneMessage.Text =
                @"Selected Time Zones will be suspended during a Lockout. Please be aware that when a Time Zone is suspended, triggers and procedures, alarm acknowledgements, and card access will be affected.";
            // 
            // BuildingProperties
            // 
            ClientSize = new System.Drawing.Size(784, 546);
            Controls.Add(_buttonDelete);
            Name = "BuildingProperties";
            Text = "BuildingProperties";
            FormClosing += BuildingProperties_FormClosing;
            Load += BuildingProperties_Load;
            Controls.SetChildIndex(_ButtonOK, 0);
            Controls.SetChildIndex(_ButtonCancel, 0);
            Controls.SetChildIndex(_LabelImage, 0);
            Controls.SetChildIndex(_LabelInstructions, 0);
            Controls.SetChildIndex(_TabControlProperties, 0);
            Controls.SetChildIndex(_checkSetDefault, 0);
            Controls.SetChildIndex(_buttonDelete, 0);
            _TabControlProperties.ResumeLayout(false);
            _TabPageMain.ResumeLayout(false);
            _TabPageMain.PerformLayout();
            ((ISupportInitialize) _FormValidator).EndInit();
            ((ISupportInitialize) _RequiredFieldValidatorName).EndInit();
            ((ISupportInitialize) _dataGridViewDoors).EndInit();
            _tabPageTimeZones.ResumeLayout(false);
            ((ISupportInitialize) _dataGridViewTimeZones).EndInit();
            ResumeLayout(false);
        }
    }
}

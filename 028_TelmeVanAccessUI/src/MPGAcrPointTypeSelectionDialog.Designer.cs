namespace TelmeVan.AccessUI
{
    using System.Windows.Forms;
    using System.ComponentModel;
    using System.Resources;
    using TelmeVan.CustomValidation;

    partial class MPGAcrPointTypeSelectionDialog
    {
        private Label _LabelAcr;
        private TextBox _TextBoxAcr;
        private Button _ButtonCancel;
        private Button _ButtonOk;
        private ListView _ListViewPointType;
        private ColumnHeader _ColumnHeaderPointType;
        private CustomValidator _CustomValidatorPointType;
        private HelpProvider helpProvider1;

        private Container components = null;

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(MPGAcrPointTypeSelectionDialog));
            this._LabelAcr = new Label();
            this._TextBoxAcr = new TextBox();
            this._ButtonCancel = new Button();
            this._ButtonOk = new Button();
            this._ListViewPointType = new ListView();
            this._ColumnHeaderPointType = new ColumnHeader();
            this._CustomValidatorPointType = new CustomValidator();
            this.helpProvider1 = new HelpProvider();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorPointType)).BeginInit();
            this.SuspendLayout();
            //
            // _LabelAcr
            //
            this._LabelAcr.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.helpProvider1.SetHelpKeyword(this._LabelAcr, ((string)(resources.GetString("_LabelAcr.HelpKeyword"))));
            this.helpProvider1.SetHelpNavigator(this._LabelAcr, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelAcr.HelpNavigator"))));
            resources.ApplyResources(this._LabelAcr, "_LabelAcr");
            this._LabelAcr.Name = "_LabelAcr";
            this.helpProvider1.SetShowHelp(this._LabelAcr, ((bool)(resources.GetObject("_LabelAcr.ShowHelp"))));
            //
            // _TextBoxAcr
            //
            this.helpProvider1.SetHelpKeyword(this._TextBoxAcr, ((string)(resources.GetString("_TextBoxAcr.HelpKeyword"))));
            this.helpProvider1.SetHelpNavigator(this._TextBoxAcr, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxAcr.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxAcr, "_TextBoxAcr");
            this._TextBoxAcr.Name = "_TextBoxAcr";
            this._TextBoxAcr.ReadOnly = true;
            this.helpProvider1.SetShowHelp(this._TextBoxAcr, ((bool)(resources.GetObject("_TextBoxAcr.ShowHelp"))));
            //
            // _ButtonCancel
            //
            this._ButtonCancel.DialogResult = DialogResult.Cancel;
            resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
            this.helpProvider1.SetHelpKeyword(this._ButtonCancel, ((string)(resources.GetString("_ButtonCancel.HelpKeyword"))));
            this.helpProvider1.SetHelpNavigator(this._ButtonCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
            this._ButtonCancel.Name = "_ButtonCancel";
            this.helpProvider1.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            this._ButtonCancel.Click += new System.EventHandler(this._ButtonCancel_Click);
            //
            // _ButtonOk
            //
            resources.ApplyResources(this._ButtonOk, "_ButtonOk");
            this.helpProvider1.SetHelpKeyword(this._ButtonOk, ((string)(resources.GetString("_ButtonOk.HelpKeyword"))));
            this.helpProvider1.SetHelpNavigator(this._ButtonOk, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOk.HelpNavigator"))));
            this._ButtonOk.Name = "_ButtonOk";
            this.helpProvider1.SetShowHelp(this._ButtonOk, ((bool)(resources.GetObject("_ButtonOk.ShowHelp"))));
            this._ButtonOk.Click += new System.EventHandler(this._ButtonOk_Click);
            //
            // _ListViewPointType
            //
            this._ListViewPointType.Columns.AddRange(new ColumnHeader[] {
                        this._ColumnHeaderPointType});
            this._ListViewPointType.FullRowSelect = true;
            this.helpProvider1.SetHelpKeyword(this._ListViewPointType, ((string)(resources.GetString("_ListViewPointType.HelpKeyword"))));
            this.helpProvider1.SetHelpNavigator(this._ListViewPointType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ListViewPointType.HelpNavigator"))));
            this._ListViewPointType.HideSelection = false;
            resources.ApplyResources(this._ListViewPointType, "_ListViewPointType");
            this._ListViewPointType.Name = "_ListViewPointType";
            this.helpProvider1.SetShowHelp(this._ListViewPointType, ((bool)(resources.GetObject("_ListViewPointType.ShowHelp"))));
            this._ListViewPointType.UseCompatibleStateImageBehavior = false;
            this._ListViewPointType.View = System.Windows.Forms.View.Details;
            this._ListViewPointType.DoubleClick += new System.EventHandler(this._ButtonOk_Click);
            //
            // _ColumnHeaderPointType
            //
            resources.ApplyResources(this._ColumnHeaderPointType, "_ColumnHeaderPointType");
            //
            // _CustomValidatorPointType
            //
            this._CustomValidatorPointType.ControlToValidate = this._ListViewPointType;
            resources.ApplyResources(this._CustomValidatorPointType, "_CustomValidatorPointType");
            this._CustomValidatorPointType.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._CustomValidatorPointType_Validating);
            //
            // MPGAcrPointTypeSelectionDialog
            //
            this.AcceptButton = this._ButtonOk;
            resources.ApplyResources(this, "$this");
            this.CancelButton = this._ButtonCancel;
            this.Controls.Add(this._ButtonCancel);
            this.Controls.Add(this._ButtonOk);
            this.Controls.Add(this._ListViewPointType);
            this.Controls.Add(this._LabelAcr);
            this.Controls.Add(this._TextBoxAcr);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.helpProvider1.SetHelpKeyword(this, ((string)(resources.GetString("$this.HelpKeyword"))));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "MPGAcrPointTypeSelectionDialog";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorPointType)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}

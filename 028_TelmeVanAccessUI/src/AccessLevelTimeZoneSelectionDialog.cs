/*
 * Shows a dialog listing time zones from a caller-supplied id-to-name map, preselects the current
 * id and can show a read-only name above the list. The OK button and a double-click on a row run
 * the same handler. That handler has the custom validator check the selection, then copies the
 * chosen row's id and text into fields that the TimeZoneId and TimeZoneName properties return.
 */
namespace TelmeVan.AccessUI
{
    using TelmeVan.Access.Services.Client;
    using TelmeVan.Access.Utilities;
    using TelmeVan.CustomValidation;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Windows.Forms;
    using TelmeVan.WcfClient.Interfaces;

    public class AccessLevelTimeZoneSelectionDialog : Form
    {
        private Button _ButtonCancel;
        private Button _ButtonOk;
        private ListView _ListViewTimeZone;
        private ColumnHeader _ColumnHeaderTimeZone;
        private Label _LabelAcr;
        private TextBox _TextBoxAcr;
        private CustomValidator _CustomValidatorTimeZone;
        private HelpProvider helpProvider1;
        private IContainer components;
        /// <summary>
        /// Stays -1, with the name left empty, unless OK passes validation, so a cancelled dialog
        /// reports -1.
        /// </summary>
        private int _TimeZoneId = -1;
        private string _TimeZoneName = string.Empty;


        [Localizable(false)]       
        public AccessLevelTimeZoneSelectionDialog(string acrName, int timeZoneIdCurrent, Dictionary<int,string> mapTimeZoneIdToName )
        {
            InitializeComponent();
            
            // An empty name hides both the text box and its label.
            if (acrName != String.Empty)
            {
                _TextBoxAcr.Text = acrName;
            }
            else
            {
                _TextBoxAcr.Visible = false;
                _LabelAcr.Visible = false;
            }

            // Must run after InitializeComponent, because it fills the list view created there.
            PopulateTimeZones(timeZoneIdCurrent, mapTimeZoneIdToName);

            // For example, culture "de-DE" gives StartupPath\de-DE\EvroTec.chm.
            helpProvider1.HelpNamespace = Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\EvroTec.chm";

        }

        /// <summary>
        /// Time zone id selected by user
        /// </summary>
        public int TimeZoneId
        {
            get { return _TimeZoneId; }
        }

        /// <summary>
        /// Time zone name selected by user
        /// </summary>
        public string TimeZoneName
        {
            get { return _TimeZoneName; }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        
        private void PopulateTimeZones(int timeZoneIdCurrent, Dictionary<int, string> mapTimeZoneIdToName)
        {
            // Each entry becomes one row showing the name, with the id in Tag; the OK handler
            // reads it back with Convert.ToInt32.
            foreach (KeyValuePair <int, String> item in mapTimeZoneIdToName)
            {
                ListViewItem listViewItem = new ListViewItem(item.Value);
                listViewItem.Tag = item.Key;
                
                // If no key equals timeZoneIdCurrent, no row starts selected, and OK fails
                // validation until the user picks one.
                if (item.Key == timeZoneIdCurrent)
                {
                    // select the current item
                    listViewItem.Selected = true;
                }

                _ListViewTimeZone.Items.Add(listViewItem);
            }
        }

        private void _CustomValidatorTimeZone_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            e.Valid = true;
            // Zero or several selected rows fail, so the OK handler can rely on SelectedItems[0]
            // existing.
            if (_ListViewTimeZone.SelectedItems.Count != 1)
            {
                e.Valid = false;
            }
        }

        /// <summary>
        /// Also wired to the list view's DoubleClick, so double-clicking a row accepts it like OK.
        /// </summary>
        private void _ButtonOk_Click(object sender, EventArgs e)
        {
            _CustomValidatorTimeZone.Validate();
            // When invalid, the dialog stays open and the stored values are unchanged.
            if (_CustomValidatorTimeZone.IsValid)
            {
                //set the values to be read be caller
                _TimeZoneId = Convert.ToInt32(_ListViewTimeZone.SelectedItems[0].Tag);
                _TimeZoneName = _ListViewTimeZone.SelectedItems[0].Text;
                DialogResult = DialogResult.OK;
                Close();
            }
        }

        private void _ButtonCancel_Click(object sender, EventArgs e)
        {
            // The fields are not touched, so TimeZoneId keeps its last value, which is -1.
            DialogResult = DialogResult.Cancel;
            Close();
        }
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AccessLevelTimeZoneSelectionDialog));
            this._ListViewTimeZone = new System.Windows.Forms.ListView();
            this._ColumnHeaderTimeZone = new System.Windows.Forms.ColumnHeader();
            this._ButtonOk = new System.Windows.Forms.Button();
            this._ButtonCancel = new System.Windows.Forms.Button();
            this._TextBoxAcr = new System.Windows.Forms.TextBox();
            this._LabelAcr = new System.Windows.Forms.Label();
            this._CustomValidatorTimeZone = new TelmeVan.CustomValidation.CustomValidator();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorTimeZone)).BeginInit();
            this.SuspendLayout();
            // 
            // _ListViewTimeZone
            // 
            this._ListViewTimeZone.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this._ColumnHeaderTimeZone});
            this._ListViewTimeZone.FullRowSelect = true;
            this.helpProvider1.SetHelpKeyword(this._ListViewTimeZone, resources.GetString("_ListViewTimeZone.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ListViewTimeZone, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ListViewTimeZone.HelpNavigator"))));
            this._ListViewTimeZone.HideSelection = false;
            resources.ApplyResources(this._ListViewTimeZone, "_ListViewTimeZone");
            this._ListViewTimeZone.Name = "_ListViewTimeZone";
            this.helpProvider1.SetShowHelp(this._ListViewTimeZone, ((bool)(resources.GetObject("_ListViewTimeZone.ShowHelp"))));
            this._ListViewTimeZone.UseCompatibleStateImageBehavior = false;
            this._ListViewTimeZone.View = System.Windows.Forms.View.Details;
            this._ListViewTimeZone.DoubleClick += new System.EventHandler(this._ButtonOk_Click);
            // 
            // _ColumnHeaderTimeZone
            // 
            resources.ApplyResources(this._ColumnHeaderTimeZone, "_ColumnHeaderTimeZone");
            // 
            // _ButtonOk
            // 
            resources.ApplyResources(this._ButtonOk, "_ButtonOk");
            this.helpProvider1.SetHelpKeyword(this._ButtonOk, resources.GetString("_ButtonOk.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonOk, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOk.HelpNavigator"))));
            this._ButtonOk.Name = "_ButtonOk";
            this.helpProvider1.SetShowHelp(this._ButtonOk, ((bool)(resources.GetObject("_ButtonOk.ShowHelp"))));
            this._ButtonOk.Click += new System.EventHandler(this._ButtonOk_Click);
            // 
            // _ButtonCancel
            // 
            resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
            this.helpProvider1.SetHelpKeyword(this._ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
            this._ButtonCancel.Name = "_ButtonCancel";
            this.helpProvider1.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            this._ButtonCancel.Click += new System.EventHandler(this._ButtonCancel_Click);
            // 
            // _TextBoxAcr
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxAcr, resources.GetString("_TextBoxAcr.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxAcr, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxAcr.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxAcr, "_TextBoxAcr");
            this._TextBoxAcr.Name = "_TextBoxAcr";
            this._TextBoxAcr.ReadOnly = true;
            this.helpProvider1.SetShowHelp(this._TextBoxAcr, ((bool)(resources.GetObject("_TextBoxAcr.ShowHelp"))));
            // 
            // _LabelAcr
            // 
            this._LabelAcr.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.helpProvider1.SetHelpKeyword(this._LabelAcr, resources.GetString("_LabelAcr.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelAcr, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelAcr.HelpNavigator"))));
            resources.ApplyResources(this._LabelAcr, "_LabelAcr");
            this._LabelAcr.Name = "_LabelAcr";
            this.helpProvider1.SetShowHelp(this._LabelAcr, ((bool)(resources.GetObject("_LabelAcr.ShowHelp"))));
            // 
            // _CustomValidatorTimeZone
            // 
            this._CustomValidatorTimeZone.ControlToValidate = this._ListViewTimeZone;
            resources.ApplyResources(this._CustomValidatorTimeZone, "_CustomValidatorTimeZone");
            this._CustomValidatorTimeZone.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._CustomValidatorTimeZone_Validating);
            // 
            // AccessLevelTimeZoneSelectionDialog
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this._LabelAcr);
            this.Controls.Add(this._TextBoxAcr);
            this.Controls.Add(this._ButtonCancel);
            this.Controls.Add(this._ButtonOk);
            this.Controls.Add(this._ListViewTimeZone);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AccessLevelTimeZoneSelectionDialog";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorTimeZone)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}

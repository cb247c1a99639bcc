/*
 * Shows and edits one AlarmAckSavedResponse in a properties form built on TriggerConditionBase,
 * adding a required response-text box to the base form's name, description, source and transaction
 * fields. The constructors store the object and point the help provider at a help file.
 * LoadControls then copies the object's values into the controls. GetControls copies the edited
 * values back onto the same object.
 */
using System;
using System.Data;
using System.Windows.Forms;
using System.ComponentModel;
using TelmeVan.BusinessObject;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    [Serializable]
    public class AlarmAckSavedResponseProperties : TriggerConditionBase
    {
        private AlarmAckSavedResponse _alarmAckSavedResponse;
        private IContainer components;
        private TextBox _txtResponseText;
        private Label _lblResponseText;
        /// <summary>
        /// Bound to _txtResponseText in InitializeComponent, so the response text is required.
        /// </summary>
        private TelmeVan.CustomValidation.RequiredFieldValidator requiredFieldValidatorResponseText;
        private HelpProvider helpProvider1;

        public AlarmAckSavedResponse AlarmAcknowledgementSavedResponse
        {
            get { return _alarmAckSavedResponse; }
            set { _alarmAckSavedResponse = value; }
        }

        [Localizable(false)]
        public AlarmAckSavedResponseProperties(AlarmAckSavedResponse savedResponse)
        {
            InitializeComponent();

            // The base's _AccessObject and this class's property both receive the same
            // savedResponse argument.
            _AccessObject = savedResponse;
            AlarmAcknowledgementSavedResponse = savedResponse;

            // The help file path is the application's startup folder joined with a backslash and
            // the file name.
            helpProvider1.HelpNamespace = Application.StartupPath + @"\IDentiHelp.chm";
        }

        [Localizable(false)]
        public AlarmAckSavedResponseProperties(AlarmAckSavedResponse savedResponse, Boolean isEditMode)
        {
            InitializeComponent();

            _AccessObject = savedResponse;
            AlarmAcknowledgementSavedResponse = savedResponse;

            helpProvider1.HelpNamespace = Application.StartupPath + @"\IDentiHelp.chm";
            // IsEditMode is set only after InitializeComponent and the help setup have run.
            IsEditMode = isEditMode;
        }

        protected override void LoadControls()
        {
            // Skipped in the designer, where the saved-response field has not been set.
            if (!DesignMode)
            {
                // Layout is suspended while the controls are filled and resumed once all values
                // are in place.
                SuspendLayout();

                // SCP_ID is set to -1 before base.LoadControls runs.
                SCP_ID = -1;
                
                base.LoadControls();

                _TextBoxName.Text = _alarmAckSavedResponse.Name;
                _TextBoxDescription.Text = _alarmAckSavedResponse.Description;
                SourceType = _alarmAckSavedResponse.SourceType;
                TransactionType = _alarmAckSavedResponse.TransactionType;
                _txtResponseText.Text = _alarmAckSavedResponse.ResponseText;

                ResumeLayout();
            }
        }

        /// <summary>
        /// Mirrors LoadComponents field for field and writes the control values straight onto the
        /// edited object.
        /// </summary>
        protected override void GetControls()
        {
            _alarmAckSavedResponse.Name = _TextBoxName.Text;
            _alarmAckSavedResponse.Description = _TextBoxDescription.Text;
            _alarmAckSavedResponse.SourceType = SourceType;
            _alarmAckSavedResponse.TransactionType = TransactionType;
            _alarmAckSavedResponse.ResponseText = _txtResponseText.Text;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The components container is disposed only when disposing is true, but base.Dispose
            // is called in both cases.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AlarmAckSavedResponseProperties));
            _lblResponseText = new System.Windows.Forms.Label();
            _txtResponseText = new System.Windows.Forms.TextBox();
            requiredFieldValidatorResponseText = new TelmeVan.CustomValidation.RequiredFieldValidator();
            helpProvider1 = new System.Windows.Forms.HelpProvider();
            _TabControlProperties.SuspendLayout();
            _TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(_FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(_RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(requiredFieldValidatorResponseText)).BeginInit();
            SuspendLayout();
            // 
            // _comboTransactionType
            // 
            helpProvider1.SetHelpKeyword(_comboTransactionType, resources.GetString("_comboTransactionType.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_comboTransactionType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboTransactionType.HelpNavigator"))));
            resources.ApplyResources(_comboTransactionType, "_comboTransactionType");
            helpProvider1.SetShowHelp(_comboTransactionType, ((bool)(resources.GetObject("_comboTransactionType.ShowHelp"))));
            // 
            // _lblTransactionType
            // 
            helpProvider1.SetHelpKeyword(_lblTransactionType, resources.GetString("_lblTransactionType.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_lblTransactionType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_lblTransactionType.HelpNavigator"))));
            resources.ApplyResources(_lblTransactionType, "_lblTransactionType");
            helpProvider1.SetShowHelp(_lblTransactionType, ((bool)(resources.GetObject("_lblTransactionType.ShowHelp"))));
            // 
            // _comboSourceItem
            // 
            helpProvider1.SetHelpKeyword(_comboSourceItem, resources.GetString("_comboSourceItem.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_comboSourceItem, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboSourceItem.HelpNavigator"))));
            resources.ApplyResources(_comboSourceItem, "_comboSourceItem");
            helpProvider1.SetShowHelp(_comboSourceItem, ((bool)(resources.GetObject("_comboSourceItem.ShowHelp"))));
            // 
            // _lblSourceItem
            // 
            helpProvider1.SetHelpKeyword(_lblSourceItem, resources.GetString("_lblSourceItem.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_lblSourceItem, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_lblSourceItem.HelpNavigator"))));
            resources.ApplyResources(_lblSourceItem, "_lblSourceItem");
            helpProvider1.SetShowHelp(_lblSourceItem, ((bool)(resources.GetObject("_lblSourceItem.ShowHelp"))));
            // 
            // _comboSourceType
            // 
            helpProvider1.SetHelpKeyword(_comboSourceType, resources.GetString("_comboSourceType.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_comboSourceType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboSourceType.HelpNavigator"))));
            helpProvider1.SetShowHelp(_comboSourceType, ((bool)(resources.GetObject("_comboSourceType.ShowHelp"))));
            // 
            // _lblSourceType
            // 
            helpProvider1.SetHelpKeyword(_lblSourceType, resources.GetString("_lblSourceType.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_lblSourceType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_lblSourceType.HelpNavigator"))));
            helpProvider1.SetShowHelp(_lblSourceType, ((bool)(resources.GetObject("_lblSourceType.ShowHelp"))));
            // 
            // _TabControlProperties
            // 
            helpProvider1.SetHelpKeyword(_TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            helpProvider1.SetShowHelp(_TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            // 
            // _TabPageMain
            // 
            _TabPageMain.Controls.Add(_txtResponseText);
            _TabPageMain.Controls.Add(_lblResponseText);
            helpProvider1.SetHelpKeyword(_TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            helpProvider1.SetShowHelp(_TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            _TabPageMain.Controls.SetChildIndex(_lblResponseText, 0);
            _TabPageMain.Controls.SetChildIndex(_lblTransactionType, 0);
            _TabPageMain.Controls.SetChildIndex(_comboTransactionType, 0);
            _TabPageMain.Controls.SetChildIndex(_lblSourceItem, 0);
            _TabPageMain.Controls.SetChildIndex(_comboSourceItem, 0);
            _TabPageMain.Controls.SetChildIndex(_LabelName, 0);
            _TabPageMain.Controls.SetChildIndex(_TextBoxName, 0);
            _TabPageMain.Controls.SetChildIndex(_LabelDescription, 0);
            _TabPageMain.Controls.SetChildIndex(_TextBoxDescription, 0);
            _TabPageMain.Controls.SetChildIndex(_lblSourceType, 0);
            _TabPageMain.Controls.SetChildIndex(_comboSourceType, 0);
            _TabPageMain.Controls.SetChildIndex(_txtResponseText, 0);
            // 
            // _TextBoxDescription
            // 
            helpProvider1.SetHelpKeyword(_TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_TextBoxDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
            helpProvider1.SetShowHelp(_TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
            // 
            // _TextBoxName
            // 
            helpProvider1.SetHelpKeyword(_TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_TextBoxName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
            helpProvider1.SetShowHelp(_TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
            // 
            // _LabelImage
            // 
            helpProvider1.SetHelpKeyword(_LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            helpProvider1.SetShowHelp(_LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            // 
            // _LabelInstructions
            // 
            helpProvider1.SetHelpKeyword(_LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            helpProvider1.SetShowHelp(_LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            resources.ApplyResources(_LabelInstructions, "_LabelInstructions");
            // 
            // _ButtonCancel
            // 
            helpProvider1.SetHelpKeyword(_ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_ButtonCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
            helpProvider1.SetShowHelp(_ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            // 
            // _ButtonOK
            // 
            helpProvider1.SetHelpKeyword(_ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
            helpProvider1.SetShowHelp(_ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
            // 
            // _LabelDescription
            // 
            helpProvider1.SetHelpKeyword(_LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_LabelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
            helpProvider1.SetShowHelp(_LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
            // 
            // _LabelName
            // 
            helpProvider1.SetHelpKeyword(_LabelName, resources.GetString("_LabelName.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
            helpProvider1.SetShowHelp(_LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
            // 
            // _lblResponseText
            // 
            resources.ApplyResources(_lblResponseText, "_lblResponseText");
            helpProvider1.SetHelpKeyword(_lblResponseText, resources.GetString("_lblResponseText.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_lblResponseText, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_lblResponseText.HelpNavigator"))));
            _lblResponseText.Name = "_lblResponseText";
            helpProvider1.SetShowHelp(_lblResponseText, ((bool)(resources.GetObject("_lblResponseText.ShowHelp"))));
            // 
            // _txtResponseText
            // 
            helpProvider1.SetHelpKeyword(_txtResponseText, resources.GetString("_txtResponseText.HelpKeyword"));
            helpProvider1.SetHelpNavigator(_txtResponseText, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_txtResponseText.HelpNavigator"))));
            resources.ApplyResources(_txtResponseText, "_txtResponseText");
            _txtResponseText.Name = "_txtResponseText";
            helpProvider1.SetShowHelp(_txtResponseText, ((bool)(resources.GetObject("_txtResponseText.ShowHelp"))));
            // 
            // requiredFieldValidatorResponseText
            // 
            requiredFieldValidatorResponseText.ControlToValidate = _txtResponseText;
            resources.ApplyResources(requiredFieldValidatorResponseText, "requiredFieldValidatorResponseText");
            // 
            // AlarmAckSavedResponseProperties
            // 
            resources.ApplyResources(this, "$this");
            helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            Name = "AlarmAckSavedResponseProperties";
            helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            _TabControlProperties.ResumeLayout(false);
            _TabPageMain.ResumeLayout(false);
            _TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(_FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(_RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(requiredFieldValidatorResponseText)).EndInit();
            ResumeLayout(false);
        }
        #endregion
    }
}

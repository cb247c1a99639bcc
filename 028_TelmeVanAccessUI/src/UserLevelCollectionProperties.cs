/*
 * Runs a properties dialog for a user level collection. The main tab edits the collection's name
 * and description, and a second tab edits the name and description of one level picked from a
 * drop-down. The constructor stores the collection and makes its first element the current level.
 * LoadControls fills the drop-down from the ID_NodeRead stored procedure and copies the
 * collection's fields into the inherited text boxes, and GetControls writes those two fields back.
 * Level edits skip GetControls: each TextChanged event writes straight into whichever level is
 * current.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.Data.SqlClient;

using TelmeVan.BusinessObject;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// User level collection properties enable you to modify the properties of a user level collection.
    /// </summary>
    public class UserLevelCollectionProperties : PropertiesBase
    {
        #region Class Declarations
        /// <summary>
        /// The same object is stored in the inherited _AccessObject, so the base dialog and this
        /// class work on one collection.
        /// </summary>
        private UserLevelCollection _UserLevelCollection;
        private TabPage _TabPageLevel;
        /// <summary>
        /// The level shown on the level tab. The two level TextChanged handlers write into whatever
        /// this points to at the moment.
        /// </summary>
        private UserLevel _UserLevel;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ComboBox _ComboBoxUserLevel;
        private System.Windows.Forms.Label _LabelUserLevel;
        private System.Windows.Forms.TextBox _TextBoxUserLevelDescription;
        private System.Windows.Forms.Label _LabelUserLevelDescription;
        private System.Windows.Forms.TextBox _TextBoxUserLevelName;
        private System.Windows.Forms.HelpProvider helpProvider1;
        private System.Windows.Forms.Label _LabelUserLevelName;
        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        public UserLevelCollectionProperties(UserLevelCollection collection)
        {
            InitializeComponent();
            _AccessObject = collection;
            _UserLevelCollection = collection;
            _UserLevel = _UserLevelCollection[0];
            // The help file is looked up in a subfolder named for the UI culture; for culture
            // "de-DE" the path is StartupPath\de-DE\IDentiHelp.chm.
            helpProvider1.HelpNamespace = Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";
    
        }

        #region Initializtion
        /// <summary>
        /// Loads dialog controls.
        /// </summary>
        protected override void LoadControls()
        {
            try
            {
                // The drop-down is filled first, and binding it can raise SelectedIndexChanged,
                // which loads the chosen level's fields before the collection fields are set.
                LoadUserLevelCombo();
        
                this._TextBoxName.Text = _UserLevelCollection.Name;
                this._TextBoxDescription.Text = _UserLevelCollection.Description;
            }
            catch (IDDataException ex)
            {
                // An IDDataException is rethrown unchanged when the handler asks for it, while any
                // other failure is wrapped in an AccessUIException below.
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }
            catch(Exception ex)
            {
                ex.WriteToTrace();
                var ex2 = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);
                if (AppContext.One.ExHandler.Handle(ex2))
                    throw ex2;
            }
        }
		
        /// <summary>
        /// Assigns dialog control properties to business object.
        /// </summary>
        protected override void GetControls()
        {
            try
            {
                // Only the collection's own name and description are saved here, because level
                // edits were already applied as they were typed.
                _UserLevelCollection.Name = this._TextBoxName.Text;
                _UserLevelCollection.Description = this._TextBoxDescription.Text;
            }
            catch(Exception ex)
            {
                ex.WriteToTrace();
                var ex2 = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, ex);
                if (AppContext.One.ExHandler.Handle(ex2))
                    throw ex2;
            }
        }

        /// <summary>
        /// Load user level combo
        /// </summary>
        private void LoadUserLevelCombo()
        {
            try
            {
                DataSet USetOutVars;
                using (SqlConnection cn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    // The connection is opened explicitly before Fill, and the using block
                    // disposes it once the data set is filled.
                    SqlCommand com = new SqlCommand("ID_NodeRead", cn);
                    com.CommandType = CommandType.StoredProcedure;

                    SqlParameter parm = new SqlParameter("@UI_ID", SqlDbType.NVarChar, 255);
                    // The current level's ToString() is sent as @UI_ID, and both other parameters
                    // are fixed at -1.
                    parm.SetString(_UserLevel.ToString());
                    com.Parameters.Add(parm);

                    parm = new SqlParameter("@Node_ID", SqlDbType.SmallInt);
                    parm.SetInt(-1);
                    com.Parameters.Add(parm);

                    parm = new SqlParameter("@SubType_ID", SqlDbType.SmallInt);
                    parm.SetInt(-1);
                    com.Parameters.Add(parm);

                    SqlDataAdapter adapter = new SqlDataAdapter(com);
                    USetOutVars = new DataSet();

                    cn.Open();
                    adapter.Fill(USetOutVars);
                }
                
                // The display and value members are set before DataSource so the binding picks
                // them up; only the first result table is used.
                _ComboBoxUserLevel.DisplayMember = "Name";
                _ComboBoxUserLevel.ValueMember = "Node_ID";
                _ComboBoxUserLevel.DataSource = USetOutVars.Tables[0].DefaultView;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // A read failure is wrapped with this dialog's type name, and it propagates only
                // if the handler returns true.
                var ex2 = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, this.GetType().Name);
                if (AppContext.One.ExHandler.Handle(ex2))
                    throw ex2;
            }
        }

        /// <summary>
        /// Load User Level
        /// </summary>
        private void LoadUserLevel()
        {
            _TextBoxUserLevelName.Text = _UserLevel.Name;
            _TextBoxUserLevelDescription.Text = _UserLevel.Description;
        }
        #endregion

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                // Only designer components are disposed here, and base.Dispose runs in both cases.
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Event Handlers
        private void _TextBoxUserLevelDescription_TextChanged(object sender, EventArgs e)
        {
            try
            {
                // Errors are reported and passed to HandlePropertiesDialogError, never rethrown,
                // so a failed edit leaves the dialog open.
                _UserLevel.Description = _TextBoxUserLevelDescription.Text;
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }

        private void _ComboBoxUserLevel_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // The combo's value is the Node_ID column from ID_NodeRead, which is the level's
                // UserLevel_ID, so the level with that id is taken from the collection.
                if (_ComboBoxUserLevel.SelectedIndex < 0)
                    return;
                // For a selected value of 3, the loop picks the level whose UserLevel_ID is 3.
                // With no match the previous level stays current, and with duplicates the last one
                // wins because the loop never breaks.
                int userLevelId = Convert.ToInt32(_ComboBoxUserLevel.SelectedValue);
                foreach (UserLevel level in _UserLevelCollection)
                    if (level.UserLevel_ID == userLevelId)
                        _UserLevel = level;
                // _UserLevel must be reassigned before this call. Setting the text boxes fires the
                // TextChanged handlers, which would otherwise copy the new level's text into the
                // previously shown level.
                LoadUserLevel();
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }

        private void _TextBoxUserLevelName_TextChanged(object sender, EventArgs e)
        {
            try
            {
                // Like the description handler, this runs on every keystroke, so the level's name
                // always matches the text box.
                _UserLevel.Name = _TextBoxUserLevelName.Text;
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandlePropertiesDialogError();
            }
        }
        #endregion

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserLevelCollectionProperties));
            this._TabPageLevel = new System.Windows.Forms.TabPage();
            this._ComboBoxUserLevel = new System.Windows.Forms.ComboBox();
            this._LabelUserLevel = new System.Windows.Forms.Label();
            this._TextBoxUserLevelDescription = new System.Windows.Forms.TextBox();
            this._LabelUserLevelDescription = new System.Windows.Forms.Label();
            this._TextBoxUserLevelName = new System.Windows.Forms.TextBox();
            this._LabelUserLevelName = new System.Windows.Forms.Label();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            this._TabPageLevel.SuspendLayout();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            this._TabControlProperties.Controls.Add(this._TabPageLevel);
            this.helpProvider1.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageLevel, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageMain, 0);
            // 
            // _TabPageMain
            // 
            this.helpProvider1.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            // 
            // _TextBoxDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
            // 
            // _TextBoxName
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
            // 
            // _LabelImage
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            // 
            // _LabelInstructions
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            // 
            // _ButtonCancel
            // 
            this.helpProvider1.SetHelpKeyword(this._ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            // 
            // _ButtonOK
            // 
            this.helpProvider1.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
            // 
            // _LabelDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
            // 
            // _LabelName
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
            // 
            // _TabPageLevel
            // 
            this._TabPageLevel.BackColor = System.Drawing.Color.White;
            this._TabPageLevel.Controls.Add(this._ComboBoxUserLevel);
            this._TabPageLevel.Controls.Add(this._LabelUserLevel);
            this._TabPageLevel.Controls.Add(this._TextBoxUserLevelDescription);
            this._TabPageLevel.Controls.Add(this._LabelUserLevelDescription);
            this._TabPageLevel.Controls.Add(this._TextBoxUserLevelName);
            this._TabPageLevel.Controls.Add(this._LabelUserLevelName);
            this.helpProvider1.SetHelpKeyword(this._TabPageLevel, resources.GetString("_TabPageLevel.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageLevel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageLevel.HelpNavigator"))));
            resources.ApplyResources(this._TabPageLevel, "_TabPageLevel");
            this._TabPageLevel.Name = "_TabPageLevel";
            this.helpProvider1.SetShowHelp(this._TabPageLevel, ((bool)(resources.GetObject("_TabPageLevel.ShowHelp"))));
            // 
            // _ComboBoxUserLevel
            // 
            this._ComboBoxUserLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxUserLevel, resources.GetString("_ComboBoxUserLevel.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxUserLevel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxUserLevel.HelpNavigator"))));
            resources.ApplyResources(this._ComboBoxUserLevel, "_ComboBoxUserLevel");
            this._ComboBoxUserLevel.Name = "_ComboBoxUserLevel";
            this.helpProvider1.SetShowHelp(this._ComboBoxUserLevel, ((bool)(resources.GetObject("_ComboBoxUserLevel.ShowHelp"))));
            this._ComboBoxUserLevel.SelectedIndexChanged += new System.EventHandler(this._ComboBoxUserLevel_SelectedIndexChanged);
            // 
            // _LabelUserLevel
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelUserLevel, resources.GetString("_LabelUserLevel.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelUserLevel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelUserLevel.HelpNavigator"))));
            resources.ApplyResources(this._LabelUserLevel, "_LabelUserLevel");
            this._LabelUserLevel.Name = "_LabelUserLevel";
            this.helpProvider1.SetShowHelp(this._LabelUserLevel, ((bool)(resources.GetObject("_LabelUserLevel.ShowHelp"))));
            // 
            // _TextBoxUserLevelDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxUserLevelDescription, resources.GetString("_TextBoxUserLevelDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxUserLevelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxUserLevelDescription.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxUserLevelDescription, "_TextBoxUserLevelDescription");
            this._TextBoxUserLevelDescription.Name = "_TextBoxUserLevelDescription";
            this.helpProvider1.SetShowHelp(this._TextBoxUserLevelDescription, ((bool)(resources.GetObject("_TextBoxUserLevelDescription.ShowHelp"))));
            this._TextBoxUserLevelDescription.TextChanged += new System.EventHandler(this._TextBoxUserLevelDescription_TextChanged);
            // 
            // _LabelUserLevelDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelUserLevelDescription, resources.GetString("_LabelUserLevelDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelUserLevelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelUserLevelDescription.HelpNavigator"))));
            resources.ApplyResources(this._LabelUserLevelDescription, "_LabelUserLevelDescription");
            this._LabelUserLevelDescription.Name = "_LabelUserLevelDescription";
            this.helpProvider1.SetShowHelp(this._LabelUserLevelDescription, ((bool)(resources.GetObject("_LabelUserLevelDescription.ShowHelp"))));
            // 
            // _TextBoxUserLevelName
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxUserLevelName, resources.GetString("_TextBoxUserLevelName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxUserLevelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxUserLevelName.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxUserLevelName, "_TextBoxUserLevelName");
            this._TextBoxUserLevelName.Name = "_TextBoxUserLevelName";
            this.helpProvider1.SetShowHelp(this._TextBoxUserLevelName, ((bool)(resources.GetObject("_TextBoxUserLevelName.ShowHelp"))));
            this._TextBoxUserLevelName.TextChanged += new System.EventHandler(this._TextBoxUserLevelName_TextChanged);
            // 
            // _LabelUserLevelName
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelUserLevelName, resources.GetString("_LabelUserLevelName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelUserLevelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelUserLevelName.HelpNavigator"))));
            resources.ApplyResources(this._LabelUserLevelName, "_LabelUserLevelName");
            this._LabelUserLevelName.Name = "_LabelUserLevelName";
            this.helpProvider1.SetShowHelp(this._LabelUserLevelName, ((bool)(resources.GetObject("_LabelUserLevelName.ShowHelp"))));
            // 
            // UserLevelCollectionProperties
            // 
            resources.ApplyResources(this, "$this");
            this.CausesValidation = false;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "UserLevelCollectionProperties";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            this._TabPageLevel.ResumeLayout(false);
            this._TabPageLevel.PerformLayout();
            this.ResumeLayout(false);
        }
        #endregion
    }
}

/*
 * Edits, per object type, subtype and display state read from the system database, which image
 * from a caller-supplied ImageList is shown, and saves the choice through a stored procedure. On
 * load the object combo is filled. Choosing an object reloads the subtypes, which reloads the
 * states, which sets the preview picture and the icon number label. That label's text is the state
 * the Up, Down, Browse and Apply handlers read and write. MasterImageList must be set before the
 * form loads, because loading and every preview index into it.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Resources;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;
using System.Diagnostics.CodeAnalysis;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Provides the dialog that configures the icons for various modules.
    /// </summary>
    public class IconSettings : System.Windows.Forms.Form
    {

        #region Components and variable declarations

        /// <summary>
        /// Image source assigned through MasterImageList. The preview, the header label and the
        /// wrap bounds in Up and Down all index into this list.
        /// </summary>
        private ImageList _imageList;

        /// <summary>
        /// Cache of the rows read by InUserDefined. It is null until the first lookup and is then
        /// reused for the form's lifetime, so rows added to the database later are not seen by this
        /// form.
        /// </summary>
        private DataSet ds_UserIndex;

        private System.ComponentModel.IContainer components;

        private Label _labelInstructions;
        private TabControl _tabControlMain;
        private TabPage _tabPageIcon;
        private PictureBox _pictureBoxIcon;
        private Label _labelImage;
        private Button _buttonClose;
        private Label _labelObject;
        private ComboBox _comboBoxObject;
        private Label _labelSubType;
        private Label _labelState;
        private Button _buttonApply;
        private Button _buttonDefault;
        private ComboBox _comboBoxState;
        private ComboBox _comboBoxSubType;
        private Label _labelNumber;
        private Label _labelNumberValue;
        private Button _buttonUp;
        private Button _buttonDown;
        private ToolTip _toolTip;
        private Button _buttonBrowse;
        private HelpProvider _helpProvider;

        #endregion

        #region Object Init and Dispose

        /// <summary>
        /// Sets the ImageList containing all the available icons.
        /// </summary>
        public ImageList MasterImageList
        {
            // Write-only: the form keeps the reference it is given and never exposes it again.
            set
            {
                _imageList = value;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="IconSettings"/> Class.
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303")]
        public IconSettings()
        {
            try
            {
                //
                // Required for Windows Form Designer support
                //
                InitializeComponent();
                // Builds the help file path from the startup folder and the current UI culture
                // name. For culture "en-US" this gives StartupPath\en-US\IDentiHelp.chm, so each
                // culture reads the help file in its own subfolder.
                _helpProvider.HelpNamespace = Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";
            }
            catch (Exception ex)
            {
                // The exception is traced first, then given to the shared handler. It is rethrown
                // only when Handle returns true; otherwise construction completes, possibly with
                // setup left unfinished.
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Designer components are released only on an explicit Dispose, not when called from a
            // finalizer.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(IconSettings));
            this._labelImage = new System.Windows.Forms.Label();
            this._labelInstructions = new System.Windows.Forms.Label();
            this._toolTip = new System.Windows.Forms.ToolTip(this.components);
            this._buttonClose = new System.Windows.Forms.Button();
            this._tabPageIcon = new System.Windows.Forms.TabPage();
            this._buttonBrowse = new System.Windows.Forms.Button();
            this._buttonDown = new System.Windows.Forms.Button();
            this._buttonUp = new System.Windows.Forms.Button();
            this._labelNumberValue = new System.Windows.Forms.Label();
            this._labelNumber = new System.Windows.Forms.Label();
            this._buttonDefault = new System.Windows.Forms.Button();
            this._buttonApply = new System.Windows.Forms.Button();
            this._comboBoxState = new System.Windows.Forms.ComboBox();
            this._labelState = new System.Windows.Forms.Label();
            this._comboBoxSubType = new System.Windows.Forms.ComboBox();
            this._labelSubType = new System.Windows.Forms.Label();
            this._comboBoxObject = new System.Windows.Forms.ComboBox();
            this._pictureBoxIcon = new System.Windows.Forms.PictureBox();
            this._labelObject = new System.Windows.Forms.Label();
            this._tabControlMain = new System.Windows.Forms.TabControl();
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this._tabPageIcon.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._pictureBoxIcon)).BeginInit();
            this._tabControlMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // _labelImage
            // 
            this._helpProvider.SetHelpKeyword(this._labelImage, resources.GetString("_labelImage.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelImage.HelpNavigator"))));
            resources.ApplyResources(this._labelImage, "_labelImage");
            this._labelImage.Name = "_labelImage";
            this._helpProvider.SetShowHelp(this._labelImage, ((bool)(resources.GetObject("_labelImage.ShowHelp"))));
            // 
            // _labelInstructions
            // 
            this._helpProvider.SetHelpKeyword(this._labelInstructions, resources.GetString("_labelInstructions.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelInstructions.HelpNavigator"))));
            resources.ApplyResources(this._labelInstructions, "_labelInstructions");
            this._labelInstructions.Name = "_labelInstructions";
            this._helpProvider.SetShowHelp(this._labelInstructions, ((bool)(resources.GetObject("_labelInstructions.ShowHelp"))));
            // 
            // _toolTip
            // 
            this._toolTip.AutoPopDelay = 10000;
            this._toolTip.InitialDelay = 50;
            this._toolTip.ReshowDelay = 50;
            // 
            // _buttonClose
            // 
            this._buttonClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            this._helpProvider.SetHelpKeyword(this._buttonClose, resources.GetString("_buttonClose.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._buttonClose, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_buttonClose.HelpNavigator"))));
            resources.ApplyResources(this._buttonClose, "_buttonClose");
            this._buttonClose.Name = "_buttonClose";
            this._helpProvider.SetShowHelp(this._buttonClose, ((bool)(resources.GetObject("_buttonClose.ShowHelp"))));
            // 
            // _tabPageIcon
            // 
            this._tabPageIcon.BackColor = System.Drawing.Color.White;
            this._tabPageIcon.Controls.Add(this._buttonBrowse);
            this._tabPageIcon.Controls.Add(this._buttonDown);
            this._tabPageIcon.Controls.Add(this._buttonUp);
            this._tabPageIcon.Controls.Add(this._labelNumberValue);
            this._tabPageIcon.Controls.Add(this._labelNumber);
            this._tabPageIcon.Controls.Add(this._buttonDefault);
            this._tabPageIcon.Controls.Add(this._buttonApply);
            this._tabPageIcon.Controls.Add(this._comboBoxState);
            this._tabPageIcon.Controls.Add(this._labelState);
            this._tabPageIcon.Controls.Add(this._comboBoxSubType);
            this._tabPageIcon.Controls.Add(this._labelSubType);
            this._tabPageIcon.Controls.Add(this._comboBoxObject);
            this._tabPageIcon.Controls.Add(this._pictureBoxIcon);
            this._tabPageIcon.Controls.Add(this._labelObject);
            resources.ApplyResources(this._tabPageIcon, "_tabPageIcon");
            this._tabPageIcon.Name = "_tabPageIcon";
            // 
            // _buttonBrowse
            // 
            this._helpProvider.SetHelpKeyword(this._buttonBrowse, resources.GetString("_buttonBrowse.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._buttonBrowse, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_buttonBrowse.HelpNavigator"))));
            resources.ApplyResources(this._buttonBrowse, "_buttonBrowse");
            this._buttonBrowse.Name = "_buttonBrowse";
            this._helpProvider.SetShowHelp(this._buttonBrowse, ((bool)(resources.GetObject("_buttonBrowse.ShowHelp"))));
            this._buttonBrowse.UseVisualStyleBackColor = true;
            this._buttonBrowse.Click += new System.EventHandler(this._buttonBrowse_Click);
            // 
            // _buttonDown
            // 
            this._helpProvider.SetHelpKeyword(this._buttonDown, resources.GetString("_buttonDown.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._buttonDown, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_buttonDown.HelpNavigator"))));
            resources.ApplyResources(this._buttonDown, "_buttonDown");
            this._buttonDown.Name = "_buttonDown";
            this._helpProvider.SetShowHelp(this._buttonDown, ((bool)(resources.GetObject("_buttonDown.ShowHelp"))));
            this._buttonDown.UseVisualStyleBackColor = true;
            this._buttonDown.Click += new System.EventHandler(this._buttonDown_Click);
            // 
            // _buttonUp
            // 
            this._helpProvider.SetHelpKeyword(this._buttonUp, resources.GetString("_buttonUp.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._buttonUp, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_buttonUp.HelpNavigator"))));
            resources.ApplyResources(this._buttonUp, "_buttonUp");
            this._buttonUp.Name = "_buttonUp";
            this._helpProvider.SetShowHelp(this._buttonUp, ((bool)(resources.GetObject("_buttonUp.ShowHelp"))));
            this._buttonUp.UseVisualStyleBackColor = true;
            this._buttonUp.Click += new System.EventHandler(this._buttonUp_Click);
            // 
            // _labelNumberValue
            // 
            resources.ApplyResources(this._labelNumberValue, "_labelNumberValue");
            this._labelNumberValue.Name = "_labelNumberValue";
            // 
            // _labelNumber
            // 
            this._helpProvider.SetHelpKeyword(this._labelNumber, resources.GetString("_labelNumber.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelNumber, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelNumber.HelpNavigator"))));
            resources.ApplyResources(this._labelNumber, "_labelNumber");
            this._labelNumber.Name = "_labelNumber";
            this._helpProvider.SetShowHelp(this._labelNumber, ((bool)(resources.GetObject("_labelNumber.ShowHelp"))));
            // 
            // _buttonDefault
            // 
            this._buttonDefault.BackColor = System.Drawing.Color.White;
            this._helpProvider.SetHelpKeyword(this._buttonDefault, resources.GetString("_buttonDefault.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._buttonDefault, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_buttonDefault.HelpNavigator"))));
            resources.ApplyResources(this._buttonDefault, "_buttonDefault");
            this._buttonDefault.Name = "_buttonDefault";
            this._helpProvider.SetShowHelp(this._buttonDefault, ((bool)(resources.GetObject("_buttonDefault.ShowHelp"))));
            this._buttonDefault.UseVisualStyleBackColor = true;
            this._buttonDefault.Click += new System.EventHandler(this._buttonDefault_Click);
            // 
            // _buttonApply
            // 
            this._buttonApply.BackColor = System.Drawing.Color.White;
            this._helpProvider.SetHelpKeyword(this._buttonApply, resources.GetString("_buttonApply.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._buttonApply, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_buttonApply.HelpNavigator"))));
            resources.ApplyResources(this._buttonApply, "_buttonApply");
            this._buttonApply.Name = "_buttonApply";
            this._helpProvider.SetShowHelp(this._buttonApply, ((bool)(resources.GetObject("_buttonApply.ShowHelp"))));
            this._buttonApply.UseVisualStyleBackColor = true;
            this._buttonApply.Click += new System.EventHandler(this._buttonApply_Click);
            // 
            // _comboBoxState
            // 
            this._comboBoxState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._helpProvider.SetHelpKeyword(this._comboBoxState, resources.GetString("_comboBoxState.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._comboBoxState, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxState.HelpNavigator"))));
            resources.ApplyResources(this._comboBoxState, "_comboBoxState");
            this._comboBoxState.Name = "_comboBoxState";
            this._helpProvider.SetShowHelp(this._comboBoxState, ((bool)(resources.GetObject("_comboBoxState.ShowHelp"))));
            this._comboBoxState.SelectedIndexChanged += new System.EventHandler(this._comboBoxState_SelectedIndexChanged);
            // 
            // _labelState
            // 
            this._helpProvider.SetHelpKeyword(this._labelState, resources.GetString("_labelState.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelState, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelState.HelpNavigator"))));
            resources.ApplyResources(this._labelState, "_labelState");
            this._labelState.Name = "_labelState";
            this._helpProvider.SetShowHelp(this._labelState, ((bool)(resources.GetObject("_labelState.ShowHelp"))));
            // 
            // _comboBoxSubType
            // 
            this._comboBoxSubType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._helpProvider.SetHelpKeyword(this._comboBoxSubType, resources.GetString("_comboBoxSubType.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._comboBoxSubType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxSubType.HelpNavigator"))));
            resources.ApplyResources(this._comboBoxSubType, "_comboBoxSubType");
            this._comboBoxSubType.Name = "_comboBoxSubType";
            this._helpProvider.SetShowHelp(this._comboBoxSubType, ((bool)(resources.GetObject("_comboBoxSubType.ShowHelp"))));
            this._comboBoxSubType.SelectedIndexChanged += new System.EventHandler(this._comboBoxSubType_SelectedIndexChanged);
            // 
            // _labelSubType
            // 
            this._helpProvider.SetHelpKeyword(this._labelSubType, resources.GetString("_labelSubType.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelSubType, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelSubType.HelpNavigator"))));
            resources.ApplyResources(this._labelSubType, "_labelSubType");
            this._labelSubType.Name = "_labelSubType";
            this._helpProvider.SetShowHelp(this._labelSubType, ((bool)(resources.GetObject("_labelSubType.ShowHelp"))));
            // 
            // _comboBoxObject
            // 
            this._comboBoxObject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._helpProvider.SetHelpKeyword(this._comboBoxObject, resources.GetString("_comboBoxObject.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._comboBoxObject, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxObject.HelpNavigator"))));
            resources.ApplyResources(this._comboBoxObject, "_comboBoxObject");
            this._comboBoxObject.Name = "_comboBoxObject";
            this._helpProvider.SetShowHelp(this._comboBoxObject, ((bool)(resources.GetObject("_comboBoxObject.ShowHelp"))));
            this._comboBoxObject.SelectedIndexChanged += new System.EventHandler(this._comboBoxObject_SelectedIndexChanged);
            // 
            // _pictureBoxIcon
            // 
            this._helpProvider.SetHelpKeyword(this._pictureBoxIcon, resources.GetString("_pictureBoxIcon.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._pictureBoxIcon, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_pictureBoxIcon.HelpNavigator"))));
            resources.ApplyResources(this._pictureBoxIcon, "_pictureBoxIcon");
            this._pictureBoxIcon.Name = "_pictureBoxIcon";
            this._helpProvider.SetShowHelp(this._pictureBoxIcon, ((bool)(resources.GetObject("_pictureBoxIcon.ShowHelp"))));
            this._pictureBoxIcon.TabStop = false;
            // 
            // _labelObject
            // 
            this._helpProvider.SetHelpKeyword(this._labelObject, resources.GetString("_labelObject.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelObject, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelObject.HelpNavigator"))));
            resources.ApplyResources(this._labelObject, "_labelObject");
            this._labelObject.Name = "_labelObject";
            this._helpProvider.SetShowHelp(this._labelObject, ((bool)(resources.GetObject("_labelObject.ShowHelp"))));
            // 
            // _tabControlMain
            // 
            this._tabControlMain.Controls.Add(this._tabPageIcon);
            this._helpProvider.SetHelpKeyword(this._tabControlMain, resources.GetString("_tabControlMain.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._tabControlMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_tabControlMain.HelpNavigator"))));
            resources.ApplyResources(this._tabControlMain, "_tabControlMain");
            this._tabControlMain.Name = "_tabControlMain";
            this._tabControlMain.SelectedIndex = 0;
            this._helpProvider.SetShowHelp(this._tabControlMain, ((bool)(resources.GetObject("_tabControlMain.ShowHelp"))));
            // 
            // IconSettings
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this._buttonClose);
            this.Controls.Add(this._tabControlMain);
            this.Controls.Add(this._labelImage);
            this.Controls.Add(this._labelInstructions);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this._helpProvider.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "IconSettings";
            this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this.Load += new System.EventHandler(this.IconSettings_Load);
            this._tabPageIcon.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._pictureBoxIcon)).EndInit();
            this._tabControlMain.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        #region Local Methods

        /// <summary>
        /// Fills the object combo from the namespace lookup. The subtype and state loads then
        /// follow from the object combo's selection handler.
        /// </summary>
        private void LoadControls()
        {
            // get all the object (table) types from a stored proc and load the combobox
            // with them.

            try
            {
                // The first table supplies TypeName for display and NameSpace_ID as the value the
                // other lookups send to the database.
                DataSet ds = Lookup.ReadNameSpace(-1, true, false);
                _comboBoxObject.DisplayMember = "TypeName";
                _comboBoxObject.ValueMember = "NameSpace_ID";
                _comboBoxObject.DataSource = ds.Tables[0].DefaultView;
                // If the lookup returns no rows, setting index 0 throws
                // ArgumentOutOfRangeException, which is traced and passed to the handler below.
                _comboBoxObject.SelectedIndex = 0;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// For the current object (table) type return the subtypes allowed for icons.
        /// </summary>
        /// <param name="NameSpace"></param>
        /// <returns></returns>
        private static DataSet GetSubType(int NameSpace)
        {
            // Stays null if the query fails and the handler swallows the exception, so the method
            // then returns null.
            DataSet ds = null;
            try
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_SubTypeLookup", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter parmNameSpace = new SqlParameter("@NameSpace_ID",SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parmNameSpace, NameSpace);
                    cmd.Parameters.Add(parmNameSpace);

                    SqlDataAdapter da = new SqlDataAdapter(cmd);
                    // The DataSet name is only a label. Fill places the procedure's first result
                    // set in Tables[0], which is the table the caller binds.
                    ds = new DataSet("Namespace");
                    // The connection is opened explicitly, and the using block closes it on exit,
                    // including when an exception is thrown.
                    conn.Open();
                    da.Fill(ds);
                }
            }
            catch (Exception ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            return ds;
        }

        /// <summary>
        /// Given a table type and subtype return all the possible states
        /// that the object may have on the front end.
        /// </summary>
        /// <param name="NameSpace"></param>
        /// <param name="SubType"></param>
        /// <returns></returns>
        private static DataSet GetDisplayStates(int NameSpace, int SubType)
        {
            // As in GetSubType, the result stays null when a failure is swallowed by the handler.
            DataSet ds = null;
            try
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_IconDisplayStateLookup", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter parmNameSpace = new SqlParameter("@NameSpace_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parmNameSpace, NameSpace);
                    cmd.Parameters.Add(parmNameSpace);

                    // The list of states depends on both the namespace and the subtype, so it has
                    // to be re-read whenever either selection changes.
                    SqlParameter parmSubType = new SqlParameter("@SubType_ID",SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parmSubType, SubType);
                    cmd.Parameters.Add(parmSubType);

                    SqlDataAdapter da = new SqlDataAdapter(cmd);
                    ds = new DataSet("Namespace");
                    conn.Open();
                    da.Fill(ds);
                }
            }
            catch (Exception ex)
            {
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
            return ds;
        }

        /// <summary>
        /// Associate an icon with a particular object type.
        /// </summary>
        /// <param name="displayStateId"></param>
        /// <param name="namespaceId"></param>
        /// <param name="subTypeId"></param>
        /// <param name="iconId"></param>
        /// <param name="setDefault"></param>
        private static void UpdateIconStateTable(int displayStateId, int namespaceId, int subTypeId, int iconId, bool setDefault)
        {
            // Writes one icon assignment. No result is read back, so the caller re-reads the
            // states afterwards to see the stored icon.
            try
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_IconStateUpdate", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter parmDisplayState = new SqlParameter("Display_State_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parmDisplayState, displayStateId);
                    cmd.Parameters.Add(parmDisplayState);

                    SqlParameter parmNameSpace = new SqlParameter("NameSpace_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parmNameSpace, namespaceId);
                    cmd.Parameters.Add(parmNameSpace);


                    SqlParameter parmSubType = new SqlParameter("SubType_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parmSubType, subTypeId);
                    cmd.Parameters.Add(parmSubType);

                    SqlParameter parmIconId = new SqlParameter("@Icon_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parmIconId, iconId);
                    cmd.Parameters.Add(parmIconId);

                    // Apply passes false with the number shown in the label, while Default passes
                    // true with icon 0.
                    SqlParameter parmDefault = new SqlParameter("@Set_Default", SqlDbType.Bit);
                    parmDefault.Value = setDefault;
                    cmd.Parameters.Add(parmDefault);

                    conn.Open();
                    cmd.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                // Unlike the two lookups above, this path traces the exception before asking the
                // handler whether to rethrow.
                ex.WriteToTrace();
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Check to see if the current icon index is in the user defined list or not.
        /// </summary>
        /// <param name="idx"></param>
        /// <returns></returns>
        private bool InUserDefined(int idx)
        {
            // Linear search of the cached icon rows for a matching Icon_ID.
            bool inUDIndexes = false;
            DataRow dr;
            // The first call runs ID_IconRead with @Icon_ID set to -1 and keeps the result.
            // Exceptions here are not caught, so they reach the Up or Down handler that called
            // this method.
            if (ds_UserIndex == null)
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_IconRead", conn);
                    cmd.CommandType = CommandType.StoredProcedure;
                    SqlParameter parmId = new SqlParameter("@Icon_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parmId, -1);
                    cmd.Parameters.Add(parmId);
                    SqlDataAdapter da = new SqlDataAdapter(cmd);
                    ds_UserIndex = new DataSet("Icon_Idxs");
                    conn.Open();
                    da.Fill(ds_UserIndex);
                }
            }

            // Compares each row's Icon_ID with idx and stops at the first match. An empty table
            // gives false.
            if (ds_UserIndex.Tables[0] != null && ds_UserIndex.Tables[0].Rows.Count > 0)
            {
                for (int i = 0; i < ds_UserIndex.Tables[0].Rows.Count; i++)
                {
                    dr = ds_UserIndex.Tables[0].Rows[i];
                    // Icon_ID is converted to a 16-bit value before the comparison; a value
                    // outside that range throws OverflowException.
                    if (Convert.ToInt16(dr["Icon_ID"]) == idx)
                    {
                        inUDIndexes = true;
                        break;
                    }
                }
            }
            return inUDIndexes;
        }
        #endregion

        #region Event Handlers

        /// <summary>
        /// When the form loads start loading everything.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void IconSettings_Load(object sender, EventArgs e)
        {
            // The header label takes its image from the master list at the fixed index 91, so that
            // list needs at least 92 images.
            _labelImage.ImageList = _imageList;
            _labelImage.ImageIndex = 91;
            // Runs after the image list is attached to the label, because the cascade of loads it
            // starts ends by previewing images.
            LoadControls();
        }

        /// <summary>
        /// Anytime the type cbo is changed update the subtype cbo.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        [System.ComponentModel.Localizable(false)]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303")]
        private void _comboBoxObject_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The selected NameSpace_ID is narrowed to a 16-bit value; a null SelectedValue
            // converts to 0.
            DataSet ds=GetSubType(Convert.ToInt16(_comboBoxObject.SelectedValue));
            _comboBoxSubType.DisplayMember = "SubTypeName";
            _comboBoxSubType.ValueMember = "SubType_ID";
            _comboBoxSubType.DataSource = ds.Tables[0].DefaultView;
            _comboBoxSubType.SelectedIndex = 0;
            // Calls the subtype handler directly, so the states and the preview are reloaded for
            // the new subtype list whether or not the index change raised an event.
            this._comboBoxSubType_SelectedIndexChanged(this, null);

        }

        /// <summary>
        /// When the 'Apply' button is clicked associate the current icon displayed
        /// with the current object type.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        [System.ComponentModel.Localizable(false)]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303")]
        private void _buttonApply_Click(object sender, EventArgs e)
        {
            // Saves the position rather than the value, because rebinding replaces the list.
            // Restoring by position assumes the refreshed list keeps the same order and length.
            int saveStateId = _comboBoxState.SelectedIndex;
            // The icon number is parsed from the label text, so whatever Up, Down or Browse last
            // displayed is what gets stored.
            UpdateIconStateTable(Convert.ToInt16(_comboBoxState.SelectedValue),
                Convert.ToInt16(_comboBoxObject.SelectedValue),
                Convert.ToInt16(_comboBoxSubType.SelectedValue),
                Convert.ToInt16(_labelNumberValue.Text), false);
            // have to refresh the combobox since we may have used it to obtain a setting
            // that we are now overwriting.
            DataSet ds = GetDisplayStates(Convert.ToInt16(_comboBoxObject.SelectedValue),
                Convert.ToInt16(_comboBoxSubType.SelectedValue));
            _comboBoxState.DisplayMember = "Name";
            _comboBoxState.ValueMember = "Display_State_ID";
            _comboBoxState.DataSource = ds.Tables[0].DefaultView;
            // Restoring the saved position. If the refreshed list is shorter than before, this
            // index is out of range and the setter throws.
            _comboBoxState.SelectedIndex = saveStateId;
        }

        /// <summary>
        /// When the 'Default' button is clicked associate the current icon displayed
        /// with the current object type, and make sure it is the one displayed as the
        /// 'Default' or 'Normal' state.  This is necessary for elements that only 
        /// have the Editor field and don't have a various set of display icons.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        [System.ComponentModel.Localizable(false)]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303")]
        private void _buttonDefault_Click(object sender, EventArgs e)
        {
            // Same refresh sequence as Apply. The only differences are the icon id 0 and the
            // default flag sent to the update procedure.
            int saveStateId = _comboBoxState.SelectedIndex;
            UpdateIconStateTable(Convert.ToInt16(_comboBoxState.SelectedValue),
                Convert.ToInt16(_comboBoxObject.SelectedValue),
                Convert.ToInt16(_comboBoxSubType.SelectedValue), 0, true);
            // have to refresh the combobox since we may have used it to obtain a setting
            // that we are now overwriting.
            DataSet ds = GetDisplayStates(Convert.ToInt16(_comboBoxObject.SelectedValue),
                Convert.ToInt16(_comboBoxSubType.SelectedValue));
            _comboBoxState.DisplayMember = "Name";
            _comboBoxState.ValueMember = "Display_State_ID";
            _comboBoxState.DataSource = ds.Tables[0].DefaultView;
            _comboBoxState.SelectedIndex = saveStateId;
        }

        /// <summary>
        /// Anytime the subtype cbo changes update the states cbo.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        [System.ComponentModel.Localizable(false)]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303")]
        private void _comboBoxSubType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Re-reads the states for the current pair of object and subtype.
            DataSet ds = GetDisplayStates(Convert.ToInt16(_comboBoxObject.SelectedValue),
                Convert.ToInt16(_comboBoxSubType.SelectedValue));
            _comboBoxState.DisplayMember = "Name";
            _comboBoxState.ValueMember = "Display_State_ID";
            _comboBoxState.DataSource = ds.Tables[0].DefaultView;
            // When the list is empty, the selection becomes -1 and the preview is not touched, so
            // the previous image and number stay shown.
            _comboBoxState.SelectedIndex = _comboBoxState.Items.Count > 0 ? 0 : -1;
            if (_comboBoxState.Items.Count > 0)
            {
                _comboBoxState.SelectedIndex = 0;
                // Called directly so that the preview matches the first state right after the list
                // is rebound.
                this._comboBoxState_SelectedIndexChanged(null, null);
            }
        }

        /// <summary>
        /// Whenever the state cbo changes, update the icon displayed.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void _comboBoxState_SelectedIndexChanged(object sender, EventArgs e)
        {
            // SelectedItem is a row of the bound DefaultView. Its Icon_ID serves both as the image
            // index and as the label text; sender and e are not used.
            DataRowView drv = (DataRowView)_comboBoxState.SelectedItem;
            // Icon_ID must be less than the image count. For example, Icon_ID 12 shows image 12
            // and sets the label to "12".
            _pictureBoxIcon.Image = _imageList.Images[(int)Convert.ToInt16(drv["Icon_ID"])];
            _labelNumberValue.Text = Convert.ToInt16(drv["Icon_ID"]).ToString();
        }

        /// <summary>
        /// Move through the magic inner circle of icons.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void _buttonUp_Click(object sender, EventArgs e)
        {
            // Steps forward from the shown number, wrapping from the last image to 0, and stops at
            // the first index below 196 or present in the cached user rows. With 300 images, no
            // user rows and a current value of 195, the indexes 196 to 299 are rejected, the
            // search wraps to 0, and 0 is shown.
            int index = Convert.ToInt16(_labelNumberValue.Text);
            bool found = false;
            while (found == false)
            {
                // The wrap is checked before incrementing, so the index never goes past the last
                // image.
                if (index == (_imageList.Images.Count - 1))
                {
                    index = 0;
                }
                else
                {
                    index++;
                }

                // Every rejected index calls InUserDefined, which hits the database only on its
                // first call.
                if ((index < 196 && index > -1) || InUserDefined(index) == true)
                {
                    found = true;
                    break;
                }

            }
            _pictureBoxIcon.Image = _imageList.Images[index];
            _labelNumberValue.Text = index.ToString();
        }

        /// <summary>
        /// Move through the magic inner circle of icons.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void _buttonDown_Click(object sender, EventArgs e)
        {
            // Steps backward from the shown number, wrapping from 0 to the last image, and accepts
            // an index below 499 or one present in the cached user rows. With 600 images, no user
            // rows and a current value of 0, the search moves to 599, rejects indexes down to 499,
            // and shows 498.
            int index = Convert.ToInt16(_labelNumberValue.Text);
            bool found = false;
            while (found == false)
            {
                if (index == 0)
                {
                    index = (_imageList.Images.Count - 1);
                }
                else
                {
                    index--;
                }
                if ((index < 499 && index > -1) || InUserDefined(index) == true)
                {
                    found = true;
                    break;
                }
            }
            // Up and Down change only the preview and the label. Nothing is saved until Apply or
            // Default is pressed.
            _pictureBoxIcon.Image = _imageList.Images[index];
            _labelNumberValue.Text = index.ToString();
        }

        /// <summary>
        /// Browse through ALL icons.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303")]
        private void _buttonBrowse_Click(object sender, EventArgs e)
        {
            // Opens the thumbnail browser over the same image list, starting at the shown number.
            // The using block disposes the browser when it closes.
            using (TelmeVan.Access.Common.ThumbnailBrowser tb = new TelmeVan.Access.Common.ThumbnailBrowser(_imageList,
                Convert.ToInt32(_labelNumberValue.Text)))
            {
                if (tb.ShowDialog() == DialogResult.OK)
                {
                    // On OK, the preview and the label are updated and Apply runs immediately, so
                    // a browsed choice is saved without a separate Apply click.
                    _pictureBoxIcon.Image = _imageList.Images[tb.SelectedIndex];
                    _labelNumberValue.Text = tb.SelectedIndex.ToString();
                    this._buttonApply_Click(this, null);
                }
            }
        }
        #endregion
    }
}

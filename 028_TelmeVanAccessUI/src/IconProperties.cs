/*
 * Edits an Icon business object in a properties dialog derived from PropertiesBase. Each
 * constructor stores the same icon in both _AccessObject and _Icon, so LoadControls copies its
 * fields into the form and GetControls writes them straight back into that object. The Browse
 * button fills the full path, the file name and the preview from a chosen image file. A custom
 * validator on the icon file box passes at once when the icon is stored in the database. Otherwise
 * it requires a local absolute fileshare whose directory exists or can be created.
 */
using TelmeVan.Access.Common;
using TelmeVan.BusinessObject.Fileshare;
using Fileshare = TelmeVan.Premisys.Fileshare;
using TelmeVan.CustomValidation;
using TelmeVan.Data;
using TelmeVan.Extensions;
using System; 
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
 
namespace TelmeVan.AccessUI
{
    public class IconProperties : TelmeVan.Access.Common.PropertiesBase
    {
        #region data members    
        /// <summary>
        /// The icon being edited; it is the same reference as _AccessObject, so GetControls changes
        /// the caller's object directly.
        /// </summary>
        private Icon _Icon;
        #endregion data members
        
        #region constructors
        [Localizable(false)]
        public IconProperties(Icon icon)
        {
            InitializeComponent();
            _AccessObject = icon;
            this._Icon = icon;

            // The help file path is built from the startup folder and the current UI culture name,
            // for example StartupPath\en-US\IDentiHelp.chm for culture en-US.
            helpProvider1.HelpNamespace = Application.StartupPath + @"\" +
                                System.Threading.Thread.CurrentThread.CurrentUICulture.Name +
                                @"\IDentiHelp.chm";
        }


        [Localizable(false)]
        public IconProperties(Icon icon, bool isEditMode)
        {
            InitializeComponent();
            _AccessObject = icon;
            _Icon = icon;

            helpProvider1.HelpNamespace = Application.StartupPath + @"\" +
                                System.Threading.Thread.CurrentThread.CurrentUICulture.Name +
                                @"\IDentiHelp.chm";

            // Apart from this flag, set after the controls and help path are ready, this
            // constructor matches the one above.
            this.IsEditMode = isEditMode;
        }
        #endregion constructors

        #region helper methods
        protected override void HandleOkEvent()
        {
            base.HandleOkEvent();
        }
        protected override void GetControls()
        {
            try
            {
                // Text values are trimmed before saving, so " Logo " is stored as "Logo"; the
                // image and checkbox state are copied unchanged.
                _Icon.Name = _TextBoxName.Text.Trim();
                _Icon.Description = _TextBoxDescription.Text.Trim();
                _Icon.FileName = _TextBoxIconFile.Text.Trim();
                _Icon.FullPath = _TextBoxFullPath.Text.Trim();
                _Icon.IconImage = _PictureBoxIcon.Image;
                _Icon.DBStore = _CheckBoxDatabaseStore.Checked;

            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AccessUIException ex1 = new AccessUIException(TelmeVan.Access.Common.Constant.ExceptionFailAccessBoPropertySave, ex);
                // The wrapped exception is rethrown only when the handler returns true; otherwise
                // it is swallowed, and any fields assigned before the failure keep their new
                // values.
                if (AppContext.One.ExHandler.Handle(ex1))
                {
                    throw ex1;
                }
            }
        }

        protected override void LoadControls()
        {
            try
            {
                // Values are copied without trimming, mirroring GetControls field for field.
                _TextBoxName.Text = _Icon.Name;
                _TextBoxDescription.Text = _Icon.Description;
                _TextBoxIconFile.Text = _Icon.FileName;
                _TextBoxFullPath.Text = _Icon.FullPath;
                _PictureBoxIcon.Image = _Icon.IconImage;
                _CheckBoxDatabaseStore.Checked = _Icon.DBStore;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                AccessUIException ex1 = new AccessUIException(TelmeVan.Access.Common.Constant.ExceptionFailAccessBoPropertyLoad, ex);
                if (AppContext.One.ExHandler.Handle(ex1))
                {
                    throw ex1;
                }
            }
        }

        #endregion helper methods

        #region dispose method

        protected override void Dispose(bool disposing)
        {
            // The designer container is disposed only on an explicit dispose and only if it was
            // created.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion dispose method

        #region event methods
      
        private void _ButtonBrowse_Click(object sender, System.EventArgs e)
        {
            try
            {
                using (OpenFileDialog fileDialogAssignFile = new OpenFileDialog())
                {
                    fileDialogAssignFile.Multiselect = false; // only one file at a time
                    // The dialog opens in the user's Pictures folder, and RestoreDirectory puts
                    // the working directory back afterwards.
                    fileDialogAssignFile.InitialDirectory =
                        System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyPictures);
                    fileDialogAssignFile.Filter = TelmeVan.Access.Common.ResUI.bmp_files____bmp____bmp_emf_files____emf____emf_gif_files____gif____gif_jpeg_files____jpg____jpg_png_files____png____png_tiff_files____tif____tif_wmf_files____wmf____wmf;
                    fileDialogAssignFile.FilterIndex = 1;
                    fileDialogAssignFile.RestoreDirectory = true;
                    DialogResult openFileResult = fileDialogAssignFile.ShowDialog(this);
                    if (openFileResult == DialogResult.OK)
                    {
                        _TextBoxFullPath.Text = fileDialogAssignFile.FileName;
                        // The file name is the text after the last backslash, so C:\Pics\logo.png
                        // gives logo.png; with no backslash LastIndexOf returns -1 and the whole
                        // string is kept.
                        _TextBoxIconFile.Text = fileDialogAssignFile.FileName.Substring(fileDialogAssignFile.FileName.LastIndexOf("\\") + 1);
                        // Image.FromFile keeps the file open for as long as the image lives.
                        _PictureBoxIcon.Image = System.Drawing.Image.FromFile(fileDialogAssignFile.FileName);
                    }
                }
            }
            catch (Exception ex)
            {
                // The path and name boxes are filled before the image is loaded, so if the load
                // throws, they stay updated while the preview keeps its old image.
                AppContext.One.ExHandler.Handle(ex);
                base.HandlePropertiesDialogError();
            }
        }
        #endregion event methods

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(IconProperties));
            this._TextBoxFullPath = new System.Windows.Forms.TextBox();
            this._CheckBoxDatabaseStore = new System.Windows.Forms.CheckBox();
            this._PictureBoxIcon = new System.Windows.Forms.PictureBox();
            this._ButtonBrowse = new System.Windows.Forms.Button();
            this._TextBoxIconFile = new System.Windows.Forms.TextBox();
            this._LabelIconFile = new System.Windows.Forms.Label();
            this.RFValidatorFile = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this._customValidatorFileshareExists = new TelmeVan.CustomValidation.CustomValidator();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._PictureBoxIcon)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFValidatorFile)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorFileshareExists)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            this.helpProvider1.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            resources.ApplyResources(this._TabControlProperties, "_TabControlProperties");
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._TextBoxFullPath);
            this._TabPageMain.Controls.Add(this._CheckBoxDatabaseStore);
            this._TabPageMain.Controls.Add(this._PictureBoxIcon);
            this._TabPageMain.Controls.Add(this._ButtonBrowse);
            this._TabPageMain.Controls.Add(this._TextBoxIconFile);
            this._TabPageMain.Controls.Add(this._LabelIconFile);
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelIconFile, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxIconFile, 0);
            this._TabPageMain.Controls.SetChildIndex(this._ButtonBrowse, 0);
            this._TabPageMain.Controls.SetChildIndex(this._PictureBoxIcon, 0);
            this._TabPageMain.Controls.SetChildIndex(this._CheckBoxDatabaseStore, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxFullPath, 0);
            // 
            // _TextBoxDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
            resources.ApplyResources(this._TextBoxDescription, "_TextBoxDescription");
            this.helpProvider1.SetShowHelp(this._TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
            // 
            // _TextBoxName
            // 
            this.helpProvider1.SetHelpKeyword(this._TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
            resources.ApplyResources(this._TextBoxName, "_TextBoxName");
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
            resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
            this.helpProvider1.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            // 
            // _ButtonOK
            // 
            this.helpProvider1.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
            resources.ApplyResources(this._ButtonOK, "_ButtonOK");
            this.helpProvider1.SetShowHelp(this._ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
            // 
            // _LabelDescription
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelDescription, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
            resources.ApplyResources(this._LabelDescription, "_LabelDescription");
            this.helpProvider1.SetShowHelp(this._LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
            // 
            // _LabelName
            // 
            this.helpProvider1.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
            // 
            // _TextBoxFullPath
            // 
            resources.ApplyResources(this._TextBoxFullPath, "_TextBoxFullPath");
            this.helpProvider1.SetHelpKeyword(this._TextBoxFullPath, resources.GetString("_TextBoxFullPath.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxFullPath, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxFullPath.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TextBoxFullPath, ((bool)(resources.GetObject("_TextBoxFullPath.ShowHelp"))));
            this._TextBoxFullPath.Name = "_TextBoxFullPath";
            // 
            // _CheckBoxDatabaseStore
            // 
            resources.ApplyResources(this._CheckBoxDatabaseStore, "_CheckBoxDatabaseStore");
            this.helpProvider1.SetHelpKeyword(this._CheckBoxDatabaseStore, resources.GetString("_CheckBoxDatabaseStore.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._CheckBoxDatabaseStore, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBoxDatabaseStore.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._CheckBoxDatabaseStore, ((bool)(resources.GetObject("_CheckBoxDatabaseStore.ShowHelp"))));
            this._CheckBoxDatabaseStore.Name = "_CheckBoxDatabaseStore";
            // 
            // _PictureBoxIcon
            // 
            resources.ApplyResources(this._PictureBoxIcon, "_PictureBoxIcon");
            this.helpProvider1.SetHelpKeyword(this._PictureBoxIcon, resources.GetString("_PictureBoxIcon.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._PictureBoxIcon, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_PictureBoxIcon.HelpNavigator"))));
            this._PictureBoxIcon.Name = "_PictureBoxIcon";
            this.helpProvider1.SetShowHelp(this._PictureBoxIcon, ((bool)(resources.GetObject("_PictureBoxIcon.ShowHelp"))));
            this._PictureBoxIcon.TabStop = false;
            // 
            // _ButtonBrowse
            // 
            this._ButtonBrowse.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this._ButtonBrowse, "_ButtonBrowse");
            this.helpProvider1.SetHelpKeyword(this._ButtonBrowse, resources.GetString("_ButtonBrowse.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonBrowse, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonBrowse.HelpNavigator"))));
            this._ButtonBrowse.Name = "_ButtonBrowse";
            this.helpProvider1.SetShowHelp(this._ButtonBrowse, ((bool)(resources.GetObject("_ButtonBrowse.ShowHelp"))));
            this._ButtonBrowse.UseVisualStyleBackColor = true;
            this._ButtonBrowse.Click += new System.EventHandler(this._ButtonBrowse_Click);
            // 
            // _TextBoxIconFile
            // 
            resources.ApplyResources(this._TextBoxIconFile, "_TextBoxIconFile");
            this.helpProvider1.SetHelpKeyword(this._TextBoxIconFile, resources.GetString("_TextBoxIconFile.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxIconFile, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxIconFile.HelpNavigator"))));
            this.helpProvider1.SetShowHelp(this._TextBoxIconFile, ((bool)(resources.GetObject("_TextBoxIconFile.ShowHelp"))));
            this._TextBoxIconFile.Name = "_TextBoxIconFile";
            // 
            // _LabelIconFile
            // 
            resources.ApplyResources(this._LabelIconFile, "_LabelIconFile");
            this.helpProvider1.SetHelpKeyword(this._LabelIconFile, resources.GetString("_LabelIconFile.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelIconFile, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelIconFile.HelpNavigator"))));
            this._LabelIconFile.Name = "_LabelIconFile";
            this.helpProvider1.SetShowHelp(this._LabelIconFile, ((bool)(resources.GetObject("_LabelIconFile.ShowHelp"))));
            // 
            // RFValidatorFile
            // 
            this.RFValidatorFile.ControlToValidate = this._TextBoxIconFile;
            resources.ApplyResources(this.RFValidatorFile, "RFValidatorFile");
            // 
            // _customValidatorFileshareExists
            // 
            this._customValidatorFileshareExists.ControlToValidate = this._TextBoxIconFile;
            resources.ApplyResources(this._customValidatorFileshareExists, "_customValidatorFileshareExists");
            this._customValidatorFileshareExists.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorFileshareExists_Validating);
            // 
            // IconProperties
            // 
            resources.ApplyResources(this, "$this");
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "IconProperties";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._PictureBoxIcon)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFValidatorFile)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorFileshareExists)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion Windows Form Designer generated code

        /// <summary>
        /// Holds designer components and is released in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components; //for the dispose method


        private TextBox _TextBoxFullPath;  
        private CheckBox _CheckBoxDatabaseStore;  
        private PictureBox _PictureBoxIcon;  
        private Button _ButtonBrowse;  
        private TextBox _TextBoxIconFile;  
        private RequiredFieldValidator RFValidatorFile;
        private HelpProvider helpProvider1;
        private CustomValidator _customValidatorFileshareExists;
        private Label _LabelIconFile;

        private void _customValidatorFileshareExists_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                // It starts as valid, so a database-stored icon skips every fileshare check and
                // always passes.
                bool fileshareExists = true;
                if (!this._CheckBoxDatabaseStore.Checked)
                {
                    Fileshare[] fileshareCollection = FileshareBO.GetFileshares();
                    // Only the first fileshare of type LocalAbsolute is considered; any other
                    // types are ignored.
                    Fileshare fileshareLocalAbsolute = fileshareCollection.FirstOrDefault(fileshareCheck => fileshareCheck.Type == TelmeVan.Types.FileshareTypeEnum.LocalAbsolute);
                    if (fileshareLocalAbsolute != null)
                    {
                        if (!Directory.Exists(fileshareLocalAbsolute.Directory))
                        {
                            //attempt to create directory
                            try
                            {
                                // A missing directory is created on the spot; any failure while
                                // creating it marks the field invalid, not the whole dialog.
                                Directory.CreateDirectory(fileshareLocalAbsolute.Directory);
                            }
                            catch (Exception)
                            {
                                fileshareExists = false;
                            }
                        }
                    }
                    else
                    {
                        fileshareExists = false;
                    }
                    
                    if (!fileshareExists)
                    {
                        // The error message is formatted with the fileshare directory, or with an
                        // empty string when no such fileshare exists.
                        this._customValidatorFileshareExists.ErrorMessage = string.Format(ResUI.ValidateIconFileshareExists,
                            fileshareLocalAbsolute != null ? fileshareLocalAbsolute.Directory : string.Empty);
                    }
                }
                e.Valid = fileshareExists;
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                // On an unexpected exception e.Valid is not assigned here, so the result is
                // whatever the event args already held.
                base.HandleValidationDialogError();
            }
        }
    }
}

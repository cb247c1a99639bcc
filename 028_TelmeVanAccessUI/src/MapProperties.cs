/*
 * Runs a Windows Forms properties dialog for a map record: it shows the map's name, description,
 * file name, image and database-storage flag, lets the user pick a new image file, and writes the
 * values back. LoadControls fills the controls from the Map, loading its image on demand. The
 * browse handler copies the chosen file into a new Bitmap and records the file size in megabytes.
 * GetControls copies the control values back to the same Map. Both load and browse go through the
 * private Image setter, which updates the preview and the info-tab labels together. A custom
 * validator requires an image and, unless the map is stored in the database, an existing or
 * creatable images fileshare directory.
 */
namespace TelmeVan.AccessUI
{
    using System;
    using AppContext = TelmeVan.AppContext;
    using System.ComponentModel;
    using System.Drawing;
    using System.IO;
    using System.Linq;
    using System.Runtime;
    using System.Security.Principal;
    using System.Text;
    using System.Windows.Forms;
    using TelmeVan.Access.Common;
    using TelmeVan.BusinessObject.Fileshare;
    using Fileshare = TelmeVan.Premisys.Fileshare;
    using TelmeVan.CustomValidation;
    using TelmeVan.Data;
    using TelmeVan.Security;
    using TelmeVan.Types;

    public class MapProperties: PropertiesBase
    {
        /// <summary>
        /// Same object as _AccessObject; every read and write of map fields in this class goes
        /// through this reference.
        /// </summary>
        private Map _map;
        
        private System.ComponentModel.IContainer components;
        // control declarations
        private System.Windows.Forms.Label _labelPixelFormatValue;
        private System.Windows.Forms.Label _labelImageRawFormatValue;
        private System.Windows.Forms.Label _labelHorizontalResolutionValue;
        private System.Windows.Forms.Label _labelHorzResolution;
        private System.Windows.Forms.Label _labelVerticalResolutionValue;
        private System.Windows.Forms.Label _labelImageHeightValue;
        private System.Windows.Forms.Label _labelImageWidthValue;
        private System.Windows.Forms.Label _labelVertivcalResolution;
        private System.Windows.Forms.Label _labelImageHeight;
        private System.Windows.Forms.Label _labelImageWidth;
        private System.Windows.Forms.Label _labelPixelFormat;
        private System.Windows.Forms.Label _labelImageRawFormat;
        private System.Windows.Forms.Button _buttonBrowse;
        private System.Windows.Forms.TextBox _textBoxMapFile;
        private System.Windows.Forms.Label _labelMapFile;
        private System.Windows.Forms.CheckBox _checkBoxDatabaseStore;
        private System.Windows.Forms.TabPage _tabPageInfo;
        private System.Windows.Forms.PictureBox _pictureBoxMap;
        private System.Windows.Forms.HelpProvider helpProvider1;
        private CustomValidator _customValidatorFileshareExists;
        private RequiredFieldValidator _requiredFieldValidatorMapFile;
        
        /// <summary>
        /// Null until LoadControls finds a map image or the user browses one; GetControls and the
        /// validator both test it for null.
        /// </summary>
        private System.Drawing.Image _image;

        /// <summary>
        /// Does not track the actual size of the map, only the size of the original map file that was imported.
        /// This will be equal to the size of the map file
        /// </summary>
        private double _imageSize = double.MinValue;

        /// <summary>
        /// Gets or sets image.
        /// </summary>
        private Image Image
        {
            // Dereferences the value before assigning the preview, so a null image throws at the
            // first label; both callers pass a non-null image.
            set
            {
                this._image = value;

                // image properties
                this._labelImageRawFormatValue.Text = this._image.ToString();
                this._labelPixelFormatValue.Text = this._image.PixelFormat.ToString();
                this._labelImageWidthValue.Text = this._image.Width.ToString();
                this._labelImageHeightValue.Text = this._image.Height.ToString();
                this._labelHorizontalResolutionValue.Text = this._image.HorizontalResolution.ToString();
                this._labelVerticalResolutionValue.Text = this._image.VerticalResolution.ToString();
                // picture
                this._pictureBoxMap.Image = this._image;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MapProperties" /> class.
        /// </summary>
        /// <param name="map">Map</param>
        [Localizable(false)]
        public MapProperties(Map map)
        {
            InitializeComponent();
            _AccessObject = map;
            _map = map;
            // The help file path is the startup directory plus the current UI culture name, such
            // as en-US, so each culture reads its own help file.
            helpProvider1.HelpNamespace = System.Windows.Forms.Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MapProperties"/> class.
        /// </summary>
        /// <param name="map">Map</param>
        /// <param name="isEditMode">Edit mode</param>
        [Localizable(false)]
        public MapProperties(Map map, bool isEditMode)
        {
            InitializeComponent();
            _AccessObject = map;
            _map = map;
            helpProvider1.HelpNamespace = System.Windows.Forms.Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";
            // Set last, after the designer controls and the map references exist.
            this.IsEditMode = isEditMode;
        }
       
        /// <summary>
        /// Trims the text fields before storing them. When neither load nor browse set a size,
        /// MapSize receives the initial double.MinValue.
        /// </summary>
        protected override void GetControls()
        {
            try
            {
                // common controls
                _map.Name = _TextBoxName.Text.Trim();
                _map.Description = _TextBoxDescription.Text.Trim();
                _map.FileName = _textBoxMapFile.Text.Trim();
                // With no image picked or loaded, the map keeps whatever image it already had.
                if (_image != null)
                {
                    _map.MapImage = _image;
                }

                _map.MapSize = _imageSize;

                _map.IsStoredInDatabase = _checkBoxDatabaseStore.Checked;
            }
            catch (Exception ex)
            {
                // The wrapped exception is rethrown only when the handler returns true; otherwise
                // the failure ends here and the save continues silently.
                AccessUIException exceptionAccessUI = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, ex);
                if (AppContext.One.ExHandler.Handle(exceptionAccessUI))
                {
                    throw exceptionAccessUI;
                }
            }
        }

        /// <summary>
        /// Fills the controls from the map; errors are wrapped and rethrown under the same rule as
        /// GetControls.
        /// </summary>
        protected override void LoadControls()
        {
            try
            {
                _TextBoxName.Text = _map.Name;
                _TextBoxDescription.Text = _map.Description;
                _textBoxMapFile.Text = _map.FileName;
                // Loads the image only on demand, so a map that already holds an image is not
                // reloaded.
                if (_map.MapImage == null)
                {
                    this._map.LoadMapImage();
                }

                // Checked again because LoadMapImage can leave the image null; the size is copied
                // only when there is an image to go with it.
                if (_map.MapImage != null)
                {
                    this.Image = _map.MapImage;
                    this._imageSize = _map.MapSize;
                }

                _checkBoxDatabaseStore.Checked = _map.IsStoredInDatabase;
            }
            catch (Exception ex)
            {
                AccessUIException exceptionAccessUi = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);
                if (AppContext.One.ExHandler.Handle(exceptionAccessUi))
                {
                    throw exceptionAccessUi;
                }
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">Whether or not to dispose of managed resources</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // components may be null when no designer component was added to it.
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        private void _buttonCancel_Click(object sender, EventArgs e)
        {
            // Both checks are needed because cancelling before any image was loaded leaves nothing
            // to release.
            if (this._map != null && this._map.MapImage != null)
            {
                // release any file locks on the image file on the fileshare as a result of our preview image
                this._map.ReleaseMapImage();
            }
        }

        private void _buttonBrowse_Click(object sender, EventArgs e)
        {
            try
            {
                using (OpenFileDialog ofd = new OpenFileDialog())
                {
                    ofd.Multiselect = false;
                    ofd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures);
                    ofd.Filter = TelmeVan.Access.Common.ResUI.bmp_files____bmp____bmp_emf_files____emf____emf_gif_files____gif____gif_jpeg_files____jpg____jpg_png_files____png____png_tiff_files____tif____tif_wmf_files____wmf____wmf;
                    ofd.FilterIndex = 1;
                    ofd.RestoreDirectory = true;

                    if (ofd.ShowDialog(this) == DialogResult.OK)
                    {
                        // Keeps only the text after the last backslash, for example
                        // D:\maps\floor1.png becomes floor1.png; with no backslash the index is -1
                        // + 1 = 0 and the whole name is kept.
                        _textBoxMapFile.Text = ofd.FileName.Substring(ofd.FileName.LastIndexOf("\\") + 1);

                        FileInfo fileInfo = new FileInfo(ofd.FileName);
                        // File length in megabytes, for example 2,621,440 bytes / 1,048,576 = 2.5.
                        double neededMemory = Convert.ToDouble(fileInfo.Length) / Convert.ToDouble(1048576); //Convert byte into MB
                        // Rounds up and multiplies by ten, so 2.5 MB reserves 30 MB. An empty file
                        // gives 0, which MemoryFailPoint rejects as out of range, so that case
                        // ends in the general catch.
                        int allocateMemory = Convert.ToInt32(Math.Ceiling(neededMemory)) * 10; // If image is greater than 1MB, allocate extra memory
                        // MemoryFailPoint throws InsufficientMemoryException when the reservation
                        // cannot be made, so nothing is decoded in that case.
                        using (System.Runtime.MemoryFailPoint memFailPoint = new System.Runtime.MemoryFailPoint(allocateMemory))
                        {
                            // get image
                            Image uploadedImage = Image.FromFile(ofd.FileName);
                            // Copies the picture into a fresh Bitmap so the source, which
                            // Image.FromFile keeps locked, can be disposed. The labels therefore
                            // describe the new Bitmap, not the file's own pixel format.
                            this.Image = new Bitmap(uploadedImage.Width, uploadedImage.Height);
                            // Stores the unrounded size, 2.5 in the example above, not the
                            // reserved amount.
                            this._imageSize = neededMemory;
                            Graphics g = Graphics.FromImage(_image);
                            g.DrawImage(uploadedImage, 0, 0);
                            uploadedImage.Dispose();
                        }
                    }
                }

                // Revalidates after every browse, including a cancelled one, so the error state
                // matches the current image.
                _customValidatorFileshareExists.Validate();
            }
            catch (InsufficientMemoryException)
            {
                // This exception will throw in case when system does not have much memory required to allocate while running map image. 
                // In that case we will show user a message and return from here. 
                System.Windows.Forms.MessageBox.Show(ResUI.MemoryMapPropertiesImageTooLarge, TelmeVan.Common.CommonRes.MemoryInsufficientHeader, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            catch (Exception ex)
            {
                // Any other failure is logged through the handler before the dialog's own error
                // handling runs.
                AppContext.One.ExHandler.Handle(ex);
                this.HandlePropertiesDialogError();
            }
        }

        /// <summary>
        /// Computes the result in isValid and reports it through e.Valid. If an exception occurs,
        /// e.Valid is left as the validator set it.
        /// </summary>
        private void _customValidatorFileshareExists_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
        {
            try
            {
                bool isValid = false;

                // the fileshare check only matters if we are writing out to the fileshare.  if writing to the database, just check that there is an image present
                if (!_checkBoxDatabaseStore.Checked)
                {
                    // get the fileshares
                    Fileshare[] fileshares = FileshareBO.GetFileshares();
                    // First throws when no fileshare has the Images type, so that case reaches the
                    // outer catch rather than the null branch below.
                    Fileshare fileshare = fileshares.First(fileshareCheck => fileshareCheck.Type == FileshareTypeEnum.Images);
                    if (fileshare != null)
                    {
                        // If the fileshare does not already exist, attempt to create it
                        if (!Directory.Exists(fileshare.Directory))
                        {
                            try
                            {
                                // A missing directory counts as valid only when it can be created
                                // here.
                                Directory.CreateDirectory(fileshare.Directory);
                                isValid = true;
                            }
                            catch (Exception)
                            {
                            // we do not want to handle creation errors here.  this should be an
                            // exception or exceptional case.  It will be handled elsewhere if it occurs.
                            // To be safe, we fall out of the if and return false since the share does not exist
                            isValid = false;
                            }
                        }
                    else
                        {
                            isValid = true;
                        }
                    }
                    else
                    {
                        isValid = false;
                    }

                    if (!isValid)
                    {
                        // Puts the fileshare directory into the message so the user sees which
                        // path failed.
                        _customValidatorFileshareExists.ErrorMessage = string.Format(ResUI.ValidateMapFileshareExists, fileshare.Directory);
                    }
                }
                else
                {
                    // Database storage needs no fileshare, so only the image check below applies.
                    isValid = true;
                }

                // Runs only after the storage check passed, so a fileshare message is not
                // overwritten by the image message.
                if (isValid && _image == null)
                {
                    isValid = false;
                    _customValidatorFileshareExists.ErrorMessage = ResUI.ValidateMapImage;
                }

                e.Valid = isValid;
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                // Shows the dialog's validation error handling after the exception has been
                // logged.
                base.HandleValidationDialogError();
            }
        }

        /// <summary>
        /// Lays out the designer controls and wires the Cancel and Browse clicks and the
        /// validator's Validating event. Both new validators target the map file text box.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MapProperties));
            this._requiredFieldValidatorMapFile = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._textBoxMapFile = new System.Windows.Forms.TextBox();
            this._tabPageInfo = new System.Windows.Forms.TabPage();
            this._labelPixelFormatValue = new System.Windows.Forms.Label();
            this._labelImageRawFormatValue = new System.Windows.Forms.Label();
            this._labelHorizontalResolutionValue = new System.Windows.Forms.Label();
            this._labelHorzResolution = new System.Windows.Forms.Label();
            this._labelVerticalResolutionValue = new System.Windows.Forms.Label();
            this._labelImageHeightValue = new System.Windows.Forms.Label();
            this._labelImageWidthValue = new System.Windows.Forms.Label();
            this._labelVertivcalResolution = new System.Windows.Forms.Label();
            this._labelImageHeight = new System.Windows.Forms.Label();
            this._labelImageWidth = new System.Windows.Forms.Label();
            this._labelPixelFormat = new System.Windows.Forms.Label();
            this._labelImageRawFormat = new System.Windows.Forms.Label();
            this._checkBoxDatabaseStore = new System.Windows.Forms.CheckBox();
            this._buttonBrowse = new System.Windows.Forms.Button();
            this._labelMapFile = new System.Windows.Forms.Label();
            this._pictureBoxMap = new System.Windows.Forms.PictureBox();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this._customValidatorFileshareExists = new TelmeVan.CustomValidation.CustomValidator();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorMapFile)).BeginInit();
            this._tabPageInfo.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._pictureBoxMap)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorFileshareExists)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            this._TabControlProperties.Controls.Add(this._tabPageInfo);
            this.helpProvider1.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
            resources.ApplyResources(this._TabControlProperties, "_TabControlProperties");
            this.helpProvider1.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
            this._TabControlProperties.Controls.SetChildIndex(this._tabPagePermissions, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._tabPageInfo, 0);
            this._TabControlProperties.Controls.SetChildIndex(this._TabPageMain, 0);
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this._pictureBoxMap);
            this._TabPageMain.Controls.Add(this._checkBoxDatabaseStore);
            this._TabPageMain.Controls.Add(this._textBoxMapFile);
            this._TabPageMain.Controls.Add(this._labelMapFile);
            this._TabPageMain.Controls.Add(this._buttonBrowse);
            resources.ApplyResources(this._TabPageMain, "_TabPageMain");
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._buttonBrowse, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._labelMapFile, 0);
            this._TabPageMain.Controls.SetChildIndex(this._textBoxMapFile, 0);
            this._TabPageMain.Controls.SetChildIndex(this._checkBoxDatabaseStore, 0);
            this._TabPageMain.Controls.SetChildIndex(this._pictureBoxMap, 0);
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
            resources.ApplyResources(this._TextBoxName, "_TextBoxName");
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
            resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
            this.helpProvider1.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
            this._ButtonCancel.Click += new System.EventHandler(this._buttonCancel_Click);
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
            resources.ApplyResources(this._tabPagePermissions, "_tabPagePermissions");
            // 
            // _requiredFieldValidatorMapFile
            // 
            this._requiredFieldValidatorMapFile.ControlToValidate = this._textBoxMapFile;
            resources.ApplyResources(this._requiredFieldValidatorMapFile, "_requiredFieldValidatorMapFile");
            // 
            // _textBoxMapFile
            // 
            this.helpProvider1.SetHelpKeyword(this._textBoxMapFile, resources.GetString("_textBoxMapFile.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._textBoxMapFile, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_textBoxMapFile.HelpNavigator"))));
            resources.ApplyResources(this._textBoxMapFile, "_textBoxMapFile");
            this._textBoxMapFile.Name = "_textBoxMapFile";
            this.helpProvider1.SetShowHelp(this._textBoxMapFile, ((bool)(resources.GetObject("_textBoxMapFile.ShowHelp"))));
            // 
            // _tabPageInfo
            // 
            this._tabPageInfo.BackColor = System.Drawing.Color.White;
            this._tabPageInfo.Controls.Add(this._labelPixelFormatValue);
            this._tabPageInfo.Controls.Add(this._labelImageRawFormatValue);
            this._tabPageInfo.Controls.Add(this._labelHorizontalResolutionValue);
            this._tabPageInfo.Controls.Add(this._labelHorzResolution);
            this._tabPageInfo.Controls.Add(this._labelVerticalResolutionValue);
            this._tabPageInfo.Controls.Add(this._labelImageHeightValue);
            this._tabPageInfo.Controls.Add(this._labelImageWidthValue);
            this._tabPageInfo.Controls.Add(this._labelVertivcalResolution);
            this._tabPageInfo.Controls.Add(this._labelImageHeight);
            this._tabPageInfo.Controls.Add(this._labelImageWidth);
            this._tabPageInfo.Controls.Add(this._labelPixelFormat);
            this._tabPageInfo.Controls.Add(this._labelImageRawFormat);
            this.helpProvider1.SetHelpKeyword(this._tabPageInfo, resources.GetString("_tabPageInfo.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._tabPageInfo, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_tabPageInfo.HelpNavigator"))));
            resources.ApplyResources(this._tabPageInfo, "_tabPageInfo");
            this._tabPageInfo.Name = "_tabPageInfo";
            this.helpProvider1.SetShowHelp(this._tabPageInfo, ((bool)(resources.GetObject("_tabPageInfo.ShowHelp"))));
            // 
            // _labelPixelFormatValue
            // 
            this.helpProvider1.SetHelpKeyword(this._labelPixelFormatValue, resources.GetString("_labelPixelFormatValue.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelPixelFormatValue, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelPixelFormatValue.HelpNavigator"))));
            resources.ApplyResources(this._labelPixelFormatValue, "_labelPixelFormatValue");
            this._labelPixelFormatValue.Name = "_labelPixelFormatValue";
            this.helpProvider1.SetShowHelp(this._labelPixelFormatValue, ((bool)(resources.GetObject("_labelPixelFormatValue.ShowHelp"))));
            // 
            // _labelImageRawFormatValue
            // 
            this.helpProvider1.SetHelpKeyword(this._labelImageRawFormatValue, resources.GetString("_labelImageRawFormatValue.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelImageRawFormatValue, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelImageRawFormatValue.HelpNavigator"))));
            resources.ApplyResources(this._labelImageRawFormatValue, "_labelImageRawFormatValue");
            this._labelImageRawFormatValue.Name = "_labelImageRawFormatValue";
            this.helpProvider1.SetShowHelp(this._labelImageRawFormatValue, ((bool)(resources.GetObject("_labelImageRawFormatValue.ShowHelp"))));
            // 
            // _labelHorizontalResolutionValue
            // 
            this.helpProvider1.SetHelpKeyword(this._labelHorizontalResolutionValue, resources.GetString("_labelHorizontalResolutionValue.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelHorizontalResolutionValue, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelHorizontalResolutionValue.HelpNavigator"))));
            resources.ApplyResources(this._labelHorizontalResolutionValue, "_labelHorizontalResolutionValue");
            this._labelHorizontalResolutionValue.Name = "_labelHorizontalResolutionValue";
            this.helpProvider1.SetShowHelp(this._labelHorizontalResolutionValue, ((bool)(resources.GetObject("_labelHorizontalResolutionValue.ShowHelp"))));
            // 
            // _labelHorzResolution
            // 
            this.helpProvider1.SetHelpKeyword(this._labelHorzResolution, resources.GetString("_labelHorzResolution.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelHorzResolution, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelHorzResolution.HelpNavigator"))));
            resources.ApplyResources(this._labelHorzResolution, "_labelHorzResolution");
            this._labelHorzResolution.Name = "_labelHorzResolution";
            this.helpProvider1.SetShowHelp(this._labelHorzResolution, ((bool)(resources.GetObject("_labelHorzResolution.ShowHelp"))));
            // 
            // _labelVerticalResolutionValue
            // 
            this.helpProvider1.SetHelpKeyword(this._labelVerticalResolutionValue, resources.GetString("_labelVerticalResolutionValue.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelVerticalResolutionValue, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelVerticalResolutionValue.HelpNavigator"))));
            resources.ApplyResources(this._labelVerticalResolutionValue, "_labelVerticalResolutionValue");
            this._labelVerticalResolutionValue.Name = "_labelVerticalResolutionValue";
            this.helpProvider1.SetShowHelp(this._labelVerticalResolutionValue, ((bool)(resources.GetObject("_labelVerticalResolutionValue.ShowHelp"))));
            // 
            // _labelImageHeightValue
            // 
            this.helpProvider1.SetHelpKeyword(this._labelImageHeightValue, resources.GetString("_labelImageHeightValue.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelImageHeightValue, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelImageHeightValue.HelpNavigator"))));
            resources.ApplyResources(this._labelImageHeightValue, "_labelImageHeightValue");
            this._labelImageHeightValue.Name = "_labelImageHeightValue";
            this.helpProvider1.SetShowHelp(this._labelImageHeightValue, ((bool)(resources.GetObject("_labelImageHeightValue.ShowHelp"))));
            // 
            // _labelImageWidthValue
            // 
            this.helpProvider1.SetHelpKeyword(this._labelImageWidthValue, resources.GetString("_labelImageWidthValue.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelImageWidthValue, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelImageWidthValue.HelpNavigator"))));
            resources.ApplyResources(this._labelImageWidthValue, "_labelImageWidthValue");
            this._labelImageWidthValue.Name = "_labelImageWidthValue";
            this.helpProvider1.SetShowHelp(this._labelImageWidthValue, ((bool)(resources.GetObject("_labelImageWidthValue.ShowHelp"))));
            // 
            // _labelVertivcalResolution
            // 
            this.helpProvider1.SetHelpKeyword(this._labelVertivcalResolution, resources.GetString("_labelVertivcalResolution.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelVertivcalResolution, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelVertivcalResolution.HelpNavigator"))));
            resources.ApplyResources(this._labelVertivcalResolution, "_labelVertivcalResolution");
            this._labelVertivcalResolution.Name = "_labelVertivcalResolution";
            this.helpProvider1.SetShowHelp(this._labelVertivcalResolution, ((bool)(resources.GetObject("_labelVertivcalResolution.ShowHelp"))));
            // 
            // _labelImageHeight
            // 
            this.helpProvider1.SetHelpKeyword(this._labelImageHeight, resources.GetString("_labelImageHeight.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelImageHeight, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelImageHeight.HelpNavigator"))));
            resources.ApplyResources(this._labelImageHeight, "_labelImageHeight");
            this._labelImageHeight.Name = "_labelImageHeight";
            this.helpProvider1.SetShowHelp(this._labelImageHeight, ((bool)(resources.GetObject("_labelImageHeight.ShowHelp"))));
            // 
            // _labelImageWidth
            // 
            this.helpProvider1.SetHelpKeyword(this._labelImageWidth, resources.GetString("_labelImageWidth.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelImageWidth, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelImageWidth.HelpNavigator"))));
            resources.ApplyResources(this._labelImageWidth, "_labelImageWidth");
            this._labelImageWidth.Name = "_labelImageWidth";
            this.helpProvider1.SetShowHelp(this._labelImageWidth, ((bool)(resources.GetObject("_labelImageWidth.ShowHelp"))));
            // 
            // _labelPixelFormat
            // 
            this.helpProvider1.SetHelpKeyword(this._labelPixelFormat, resources.GetString("_labelPixelFormat.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelPixelFormat, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelPixelFormat.HelpNavigator"))));
            resources.ApplyResources(this._labelPixelFormat, "_labelPixelFormat");
            this._labelPixelFormat.Name = "_labelPixelFormat";
            this.helpProvider1.SetShowHelp(this._labelPixelFormat, ((bool)(resources.GetObject("_labelPixelFormat.ShowHelp"))));
            // 
            // _labelImageRawFormat
            // 
            this.helpProvider1.SetHelpKeyword(this._labelImageRawFormat, resources.GetString("_labelImageRawFormat.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelImageRawFormat, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelImageRawFormat.HelpNavigator"))));
            resources.ApplyResources(this._labelImageRawFormat, "_labelImageRawFormat");
            this._labelImageRawFormat.Name = "_labelImageRawFormat";
            this.helpProvider1.SetShowHelp(this._labelImageRawFormat, ((bool)(resources.GetObject("_labelImageRawFormat.ShowHelp"))));
            // 
            // _checkBoxDatabaseStore
            // 
            this.helpProvider1.SetHelpKeyword(this._checkBoxDatabaseStore, resources.GetString("_checkBoxDatabaseStore.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._checkBoxDatabaseStore, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_checkBoxDatabaseStore.HelpNavigator"))));
            resources.ApplyResources(this._checkBoxDatabaseStore, "_checkBoxDatabaseStore");
            this._checkBoxDatabaseStore.Name = "_checkBoxDatabaseStore";
            this.helpProvider1.SetShowHelp(this._checkBoxDatabaseStore, ((bool)(resources.GetObject("_checkBoxDatabaseStore.ShowHelp"))));
            // 
            // _buttonBrowse
            // 
            this._buttonBrowse.BackColor = System.Drawing.SystemColors.Control;
            this.helpProvider1.SetHelpKeyword(this._buttonBrowse, resources.GetString("_buttonBrowse.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._buttonBrowse, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_buttonBrowse.HelpNavigator"))));
            resources.ApplyResources(this._buttonBrowse, "_buttonBrowse");
            this._buttonBrowse.Name = "_buttonBrowse";
            this.helpProvider1.SetShowHelp(this._buttonBrowse, ((bool)(resources.GetObject("_buttonBrowse.ShowHelp"))));
            this._buttonBrowse.UseVisualStyleBackColor = true;
            this._buttonBrowse.Click += new System.EventHandler(this._buttonBrowse_Click);
            // 
            // _labelMapFile
            // 
            this.helpProvider1.SetHelpKeyword(this._labelMapFile, resources.GetString("_labelMapFile.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._labelMapFile, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelMapFile.HelpNavigator"))));
            resources.ApplyResources(this._labelMapFile, "_labelMapFile");
            this._labelMapFile.Name = "_labelMapFile";
            this.helpProvider1.SetShowHelp(this._labelMapFile, ((bool)(resources.GetObject("_labelMapFile.ShowHelp"))));
            // 
            // _pictureBoxMap
            // 
            this.helpProvider1.SetHelpKeyword(this._pictureBoxMap, resources.GetString("_pictureBoxMap.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._pictureBoxMap, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_pictureBoxMap.HelpNavigator"))));
            resources.ApplyResources(this._pictureBoxMap, "_pictureBoxMap");
            this._pictureBoxMap.Name = "_pictureBoxMap";
            this.helpProvider1.SetShowHelp(this._pictureBoxMap, ((bool)(resources.GetObject("_pictureBoxMap.ShowHelp"))));
            this._pictureBoxMap.TabStop = false;
            this._ToolTip.SetToolTip(this._pictureBoxMap, resources.GetString("_pictureBoxMap.ToolTip"));
            // 
            // _customValidatorFileshareExists
            // 
            this._customValidatorFileshareExists.ControlToValidate = this._textBoxMapFile;
            resources.ApplyResources(this._customValidatorFileshareExists, "_customValidatorFileshareExists");
            this._customValidatorFileshareExists.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorFileshareExists_Validating);
            // 
            // MapProperties
            // 
            resources.ApplyResources(this, "$this");
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.Name = "MapProperties";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorMapFile)).EndInit();
            this._tabPageInfo.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._pictureBoxMap)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorFileshareExists)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}

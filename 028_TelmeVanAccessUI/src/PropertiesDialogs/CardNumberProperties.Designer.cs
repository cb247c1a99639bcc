namespace TelmeVan.AccessUI.PropertiesDialogs
{
    partial class CardNumberProperties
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CardNumberProperties));
            this._buttonOk = new System.Windows.Forms.Button();
            this._buttonCancel = new System.Windows.Forms.Button();
            this._textBoxCardNumber = new System.Windows.Forms.TextBox();
            this._labelCardNumber = new System.Windows.Forms.Label();
            this._requiredFieldValidatorCardNumber = new TelmeVan.CustomValidation.RequiredFieldValidator();
            this._customValidatorCardNumber = new TelmeVan.CustomValidation.CustomValidator();
            this._formValidator = new TelmeVan.CustomValidation.FormValidator();
            this._textBoxCardData = new System.Windows.Forms.TextBox();
            this._labelCardData = new System.Windows.Forms.Label();
            this._customValidatorCardData = new TelmeVan.CustomValidation.CustomValidator();
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorCardNumber)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorCardNumber)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._formValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorCardData)).BeginInit();
            this.SuspendLayout();
            // 
            // _buttonOk
            // 
            resources.ApplyResources(this._buttonOk, "_buttonOk");
            this._buttonOk.Name = "_buttonOk";
            this._buttonOk.UseVisualStyleBackColor = true;
            this._buttonOk.Click += new System.EventHandler(this._buttonOk_Click);
            // 
            // _buttonCancel
            // 
            resources.ApplyResources(this._buttonCancel, "_buttonCancel");
            this._buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this._buttonCancel.Name = "_buttonCancel";
            this._buttonCancel.UseVisualStyleBackColor = true;
            // 
            // _textBoxCardNumber
            // 
            resources.ApplyResources(this._textBoxCardNumber, "_textBoxCardNumber");
            this._textBoxCardNumber.Name = "_textBoxCardNumber";
            // 
            // _labelCardNumber
            // 
            resources.ApplyResources(this._labelCardNumber, "_labelCardNumber");
            this._labelCardNumber.Name = "_labelCardNumber";
            // 
            // _requiredFieldValidatorCardNumber
            // 
            this._requiredFieldValidatorCardNumber.ControlToValidate = this._textBoxCardNumber;
            resources.ApplyResources(this._requiredFieldValidatorCardNumber, "_requiredFieldValidatorCardNumber");
            // 
            // _customValidatorCardNumber
            // 
            this._customValidatorCardNumber.ControlToValidate = this._textBoxCardNumber;
            resources.ApplyResources(this._customValidatorCardNumber, "_customValidatorCardNumber");
            this._customValidatorCardNumber.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorCardNumber_Validating);
            // 
            // _formValidator
            // 
            this._formValidator.HostingForm = this;
            this._formValidator.ValidateOnAccept = false;
            // 
            // _textBoxCardData
            // 
            resources.ApplyResources(this._textBoxCardData, "_textBoxCardData");
            this._textBoxCardData.Name = "_textBoxCardData";
            // 
            // _labelCardData
            // 
            resources.ApplyResources(this._labelCardData, "_labelCardData");
            this._labelCardData.Name = "_labelCardData";
            // 
            // _customValidatorCardData
            // 
            this._customValidatorCardData.ControlToValidate = this._textBoxCardData;
            resources.ApplyResources(this._customValidatorCardData, "_customValidatorCardData");
            this._customValidatorCardData.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._customValidatorCardData_Validating);
            // 
            // CardNumberProperties
            // 
            this.AcceptButton = this._buttonOk;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this._buttonCancel;
            this.Controls.Add(this._labelCardData);
            this.Controls.Add(this._textBoxCardData);
            this.Controls.Add(this._labelCardNumber);
            this.Controls.Add(this._textBoxCardNumber);
            this.Controls.Add(this._buttonCancel);
            this.Controls.Add(this._buttonOk);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CardNumberProperties";
            this.Shown += new System.EventHandler(this.CardNumberProperties_Shown);
            ((System.ComponentModel.ISupportInitialize)(this._requiredFieldValidatorCardNumber)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorCardNumber)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._formValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._customValidatorCardData)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Button _buttonOk;
        private System.Windows.Forms.Button _buttonCancel;
        private System.Windows.Forms.TextBox _textBoxCardNumber;
        private System.Windows.Forms.Label _labelCardNumber;
        private TelmeVan.CustomValidation.RequiredFieldValidator _requiredFieldValidatorCardNumber;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorCardNumber;
        private TelmeVan.CustomValidation.FormValidator _formValidator;
        private System.Windows.Forms.Label _labelCardData;
        private System.Windows.Forms.TextBox _textBoxCardData;
        private TelmeVan.CustomValidation.CustomValidator _customValidatorCardData;
    }
}

/*
 * Edits a user level's name and description in a properties dialog, with context help read from a
 * help file in the application's startup folder. Each constructor keeps the object both in the
 * base class and in a typed field. LoadControls copies the object into the text boxes and
 * GetControls copies the text back unchanged. Failures are traced, wrapped in an AccessUIException
 * and rethrown only when the application's handler asks for it.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
	public class UserLevelProperties : PropertiesBase
	{
		/// <summary>
		/// Same object as _AccessObject, kept typed so no cast is needed.
		/// </summary>
		private UserLevel _usrLevel;
		private System.Windows.Forms.HelpProvider helpProvider1;
		private System.ComponentModel.IContainer components = null;

		[Localizable(false)]
		public UserLevelProperties(UserLevel usrLevel)
		{
			InitializeComponent();
#pragma warning disable 618
			_AccessObject = usrLevel;
#pragma warning restore 618
			_usrLevel = usrLevel;
			//help file lives at root application path
			helpProvider1.HelpNamespace = System.Windows.Forms.Application.StartupPath + "\\IDentiHelp.chm";
		}

		[Localizable(false)]
		public UserLevelProperties(UserLevel usrLevel, bool isEditMode)
		{
			InitializeComponent();

#pragma warning disable 618
			_AccessObject = usrLevel;
#pragma warning restore 618

			_usrLevel = usrLevel;
			//help file lives at root application path
			helpProvider1.HelpNamespace = System.Windows.Forms.Application.StartupPath + "\\IDentiHelp.chm";

			base.IsEditMode = isEditMode;
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserLevelProperties));
			this.helpProvider1 = new System.Windows.Forms.HelpProvider();
			this._TabControlProperties.SuspendLayout();
			this._TabPageMain.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
			this.SuspendLayout();
			// 
			// _TabControlProperties
			// 
			this.helpProvider1.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this._TabControlProperties, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
			this.helpProvider1.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
			// 
			// _TabPageMain
			// 
			this.helpProvider1.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this._TabPageMain, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
			this.helpProvider1.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
			resources.ApplyResources(this._TabPageMain, "_TabPageMain");
			this._TabPageMain.UseVisualStyleBackColor = true;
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
			resources.ApplyResources(this._LabelDescription, "_LabelDescription");
			this.helpProvider1.SetShowHelp(this._LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
			// 
			// _LabelName
			// 
			this.helpProvider1.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this._LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
			this.helpProvider1.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
			// 
			// $this
			// 
			resources.ApplyResources(this, "$this");
			this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
			this.Name = "UserLevelProperties";
			this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
			this._TabControlProperties.ResumeLayout(false);
			this._TabPageMain.ResumeLayout(false);
			this._TabPageMain.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		protected override void GetControls()
		{
			try
			{
				// Text is stored as typed, without trimming.
				_usrLevel.Name = _TextBoxName.Text;
				_usrLevel.Description = _TextBoxDescription.Text;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				AccessUIException exAccess = new AccessUIException(Constant.ExceptionFailAccessBoPropertySave, ex);
				// When Handle returns false the failure is swallowed and the dialog carries on
				// with whatever was already assigned.
				if (AppContext.One.ExHandler.Handle(exAccess))
				{
					throw exAccess;
				}
			}
		}

		protected override void LoadControls()
		{
			try
			{
				_TextBoxName.Text = _usrLevel.Name;
				_TextBoxDescription.Text = _usrLevel.Description;
			}
			catch (Exception ex)
			{
				ex.WriteToTrace();
				AccessUIException exAccess = new AccessUIException(Constant.ExceptionFailAccessBoPropertyLoad, ex);
				if (AppContext.One.ExHandler.Handle(exAccess))
				{
					throw exAccess;
				}
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
	}
}

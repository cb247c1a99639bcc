/*
 * Shows the properties dialog for a door global group, built on GlobalGroupProperties. The
 * constructor builds the controls, points the help provider at a help file for the current UI
 * culture, and then stores the edit mode. A double-click on an item row goes to the base generic
 * OpenGlobalItemPropertiesDialog with DoorCollection and Door types and a Read-permission check.
 */
using System;
using System.ComponentModel;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Security;
using TelmeVan.Common.Security;
using TelmeVan.Premisys;
using TelmeVan.Premisys.Entity;
using TelmeVan.Properties;
using System.Threading;
using System.Windows.Forms;
using TelmeVan.Scheduling.Sharing.Objects.DataTransfer;

namespace TelmeVan.AccessUI.PropertiesDialogs.Global
{
	/// *****************************************************************************
	/// Project  : MultiServer
	/// Class    : DoorGroupProperties					
	/// <summary>
	/// This dialog displays properties of the door global group.
	/// </summary>
	/// *****************************************************************************
	public class DoorGroupProperties : GlobalGroupProperties
	{
		private IContainer components;
		private HelpProvider _helpProvider;

		#region Class Implementation

		#region >> Constructor/Destructor

		[System.Diagnostics.CodeAnalysis.SuppressMessage("Reliability", "CA2000:Dispose objects before losing scope", Justification = "Help Provider on Form will be part of the Controls and will be disposed when the form disposed")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA1806:DoNotIgnoreMethodResults", Justification = "Too many code changes for the task. Will be fixed late")]
        [Localizable(false)]
		public DoorGroupProperties(DoorGroup doorGroup, bool isEditMode) : base(doorGroup)
		{
			// This must run first because it creates _helpProvider. Setting HelpNamespace before
			// it would throw a NullReferenceException.
			InitializeComponent();

			// The path joins the startup folder, the UI culture name and the help file name. For
			// example, C:\App with fr-FR gives C:\App\fr-FR\IDentiHelp.chm.
			_helpProvider.HelpNamespace = string.Format("{0}\\{1}\\{2}", Application.StartupPath, Thread.CurrentThread.CurrentUICulture.Name, "IDentiHelp.chm");

            IsEditMode = isEditMode;
        }

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#endregion //-- Constructor/Destructor

        /*Handles double clickings on grid brings up item properties dialog*/
        protected override void OpenGlobalItemPropertiesDialog(LinkNode sitesLinkNode, short siteId, short channelId, short controllerId, short pointId, int rowIndex)
		{
		    // The check uses only the item id and ignores the context argument. It asks for Read
		    // permission on the door and passes false as the helper's third argument.
		    Func<PremisysDataContext, int, bool> userHasPermission = (context, id) => SecurityPermissionHelper.UserHasComponentPermissionForDoor(id, AccessPermissionType.Read, false);
            OpenGlobalItemPropertiesDialog<DoorCollection, Door>(sitesLinkNode, siteId, channelId, controllerId, pointId, rowIndex, userHasPermission);
		}

        #endregion //-- Class Implementation

		#region Windows Form Designer generated code

		/// <summary>
		/// Unlike the other group dialogs, this one also wraps _customValidatorSelection in
		/// BeginInit and EndInit. Help settings for each control come from resources.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(DoorGroupProperties));
			this._helpProvider = new HelpProvider();
			((ISupportInitialize)(this._customValidatorSelection)).BeginInit();
			this._TabControlProperties.SuspendLayout();
			this._TabPageMain.SuspendLayout();
			((ISupportInitialize)(this._FormValidator)).BeginInit();
			((ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
			this.SuspendLayout();
			// 
			// _TabControlProperties
			// 
			this._helpProvider.SetHelpKeyword(this._TabControlProperties, resources.GetString("_TabControlProperties.HelpKeyword"));
			this._helpProvider.SetHelpNavigator(this._TabControlProperties, ((HelpNavigator)(resources.GetObject("_TabControlProperties.HelpNavigator"))));
			this._helpProvider.SetShowHelp(this._TabControlProperties, ((bool)(resources.GetObject("_TabControlProperties.ShowHelp"))));
			// 
			// _TabPageMain
			// 
			this._helpProvider.SetHelpKeyword(this._TabPageMain, resources.GetString("_TabPageMain.HelpKeyword"));
			this._helpProvider.SetHelpNavigator(this._TabPageMain, ((HelpNavigator)(resources.GetObject("_TabPageMain.HelpNavigator"))));
			this._helpProvider.SetShowHelp(this._TabPageMain, ((bool)(resources.GetObject("_TabPageMain.ShowHelp"))));
			// 
			// _TextBoxDescription
			// 
			this._helpProvider.SetHelpKeyword(this._TextBoxDescription, resources.GetString("_TextBoxDescription.HelpKeyword"));
			this._helpProvider.SetHelpNavigator(this._TextBoxDescription, ((HelpNavigator)(resources.GetObject("_TextBoxDescription.HelpNavigator"))));
			this._helpProvider.SetShowHelp(this._TextBoxDescription, ((bool)(resources.GetObject("_TextBoxDescription.ShowHelp"))));
			// 
			// _TextBoxName
			// 
			this._helpProvider.SetHelpKeyword(this._TextBoxName, resources.GetString("_TextBoxName.HelpKeyword"));
			this._helpProvider.SetHelpNavigator(this._TextBoxName, ((HelpNavigator)(resources.GetObject("_TextBoxName.HelpNavigator"))));
			this._helpProvider.SetShowHelp(this._TextBoxName, ((bool)(resources.GetObject("_TextBoxName.ShowHelp"))));
			// 
			// _LabelImage
			// 
			this._helpProvider.SetHelpKeyword(this._LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
			this._helpProvider.SetHelpNavigator(this._LabelImage, ((HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
			this._helpProvider.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
			// 
			// _LabelInstructions
			// 
			this._helpProvider.SetHelpKeyword(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
			this._helpProvider.SetHelpNavigator(this._LabelInstructions, ((HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
			this._helpProvider.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
			resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
			// 
			// _ButtonCancel
			// 
			this._helpProvider.SetHelpKeyword(this._ButtonCancel, resources.GetString("_ButtonCancel.HelpKeyword"));
			this._helpProvider.SetHelpNavigator(this._ButtonCancel, ((HelpNavigator)(resources.GetObject("_ButtonCancel.HelpNavigator"))));
			this._helpProvider.SetShowHelp(this._ButtonCancel, ((bool)(resources.GetObject("_ButtonCancel.ShowHelp"))));
			// 
			// _ButtonOK
			// 
			this._helpProvider.SetHelpKeyword(this._ButtonOK, resources.GetString("_ButtonOK.HelpKeyword"));
			this._helpProvider.SetHelpNavigator(this._ButtonOK, ((HelpNavigator)(resources.GetObject("_ButtonOK.HelpNavigator"))));
			this._helpProvider.SetShowHelp(this._ButtonOK, ((bool)(resources.GetObject("_ButtonOK.ShowHelp"))));
			// 
			// _LabelDescription
			// 
			this._helpProvider.SetHelpKeyword(this._LabelDescription, resources.GetString("_LabelDescription.HelpKeyword"));
			this._helpProvider.SetHelpNavigator(this._LabelDescription, ((HelpNavigator)(resources.GetObject("_LabelDescription.HelpNavigator"))));
			this._helpProvider.SetShowHelp(this._LabelDescription, ((bool)(resources.GetObject("_LabelDescription.ShowHelp"))));
			// 
			// _LabelName
			// 
			this._helpProvider.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
			this._helpProvider.SetHelpNavigator(this._LabelName, ((HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
			this._helpProvider.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
			// 
			// DoorGroupProperties
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = AutoScaleMode.Font;
			this._helpProvider.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
			this._helpProvider.SetHelpNavigator(this, ((HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
			this.Name = "DoorGroupProperties";
			this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
			((ISupportInitialize)(this._customValidatorSelection)).EndInit();
			this._TabControlProperties.ResumeLayout(false);
			this._TabPageMain.ResumeLayout(false);
			this._TabPageMain.PerformLayout();
			((ISupportInitialize)(this._FormValidator)).EndInit();
			((ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
			this.ResumeLayout(false);
		}

		#endregion
	}
}

/*
 * Shows and edits a group of elevator floors, building on the generic global-group dialog and
 * linking its help to a help file for the current UI culture. When the user opens one of the
 * group's floors, it takes the open ConfigHW form's global tree and finds the node whose UiId
 * names the elevator floor collection. It then finds the child whose Id matches the point id,
 * creating the collection and object links the first time they are needed. If that floor is found
 * and the user may view it, the floor's own dialog opens, and an OK result refreshes this dialog's
 * controls. Otherwise a permission error is shown.
 */
using System;
using System.Linq;
using System.Threading;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using TelmeVan.Report.GenericReportBuilder;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.UserInterface;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Common.Security;

namespace TelmeVan.AccessUI.PropertiesDialogs.Global
{
    /// <summary>
    /// Properties dialog for a group of elevator floors.
    /// </summary>
    public class ElevatorFloorGroupProperties : GlobalGroupProperties
    {
        #region Windows Form Designer generated variables

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components;
        private HelpProvider _helpProvider;
        private dsImageReport dsImageReport1;
        #endregion

        #region Contructors

        [Localizable( false )]
        public ElevatorFloorGroupProperties(
        ElevatorFloorGroup elevatorGroup,
        bool isEditMode )
            : base( elevatorGroup )
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            // Builds StartupPath\<culture name>\IDentiHelp.chm; for example, with the UI culture
            // "en-US" the help file is read from an en-US folder under the program directory.
            _helpProvider.HelpNamespace = String.Format("{0}\\{1}\\{2}", Application.StartupPath, Thread.CurrentThread.CurrentUICulture.Name, "IDentiHelp.chm");
            this.IsEditMode = isEditMode;
        }

        #endregion

        #region Public Method
        #endregion

        #region Protected Methods

        protected override void OpenGlobalItemPropertiesDialog(
        LinkNode sitesLinkNode,
        short siteId,
        short channelId,
        short controllerId,
        short pointId,
        int rowIndex )
        {
            ElevatorFloor theFloor = null;
            LinkNode FloorsLink = null;

            ConfigHW myConfigHW = Application.OpenForms.OfType<ConfigHW>().FirstOrDefault();
            // Loads the global tree on demand, so GlobalLinkNodes can be enumerated below.
            if (myConfigHW.GlobalLinkNodes == null)
            {
                myConfigHW.LoadGlobalsTreeView(false);
            }
            foreach (LinkNode mylinkNode in myConfigHW.GlobalLinkNodes)
            {
                // If no root node holds the floor collection, FloorsLink ends null and no floor
                // lookup is done.
                FloorsLink = mylinkNode.Children.FirstOrDefault(coll => coll.UiId == "TelmeVan.AccessUI.ElevatorFloorCollection");

                if (FloorsLink != null)
                {
                    if (FloorsLink.AccessCollectionLink == null)
                    {
                        FloorsLink.AccessCollectionLink = LinkNodeManager.CreateAccessCollection(FloorsLink);
                    }

                    break;
                }
            }

            if (FloorsLink != null)
            {

                foreach (LinkNode Link in FloorsLink.Children)
                {
                    // The match uses pointId alone, and the first child that matches wins.
                    if (Link.Id == pointId)
                    {
                        if (Link.AccessObjectLink == null)
                        {
                            Link.AccessObjectLink = LinkNodeManager.CreateAccessObject(Link);
                        }

                        // Treats the object link built for a child of the floor collection as an
                        // ElevatorFloor.
                        theFloor = (ElevatorFloor)Link.AccessObjectLink;
                        break;
                    }
                }
            }



            // A floor that is not found and a missing View permission lead to the same message.
            if (theFloor != null && theFloor.UserHasComponentPermission(AccessPermissionType.View))
            {
                DialogResult dlgResult = theFloor.PropertiesDialog(_MasterImageList, false);
                if (dlgResult == DialogResult.OK)
                {
                    // Re-reads and repopulates the group controls, so changes made in the floor
                    // dialog show up here.
                    GetControls();
                    PopulateGroupControls();
                }
            }
            else
            {
                MessageBox.Show(ResUI.This_object_is_built_using_objects_you_do_not_have_permission_to_view___Please_notify_your_Security_Administrator_, ResUI.Permission_Error, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        #endregion

        #region Private Methods
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Designer components are released only on explicit disposal, while the base class is
            // disposed in both cases.
            if ( disposing )
            {
                if ( components != null )
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Designer generated Code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( ElevatorFloorGroupProperties ) );
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this.dsImageReport1 = new TelmeVan.Report.GenericReportBuilder.dsImageReport();
            ( (System.ComponentModel.ISupportInitialize)( this._customValidatorSelection ) ).BeginInit();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ( (System.ComponentModel.ISupportInitialize)( this._FormValidator ) ).BeginInit();
            ( (System.ComponentModel.ISupportInitialize)( this._RequiredFieldValidatorName ) ).BeginInit();
            ( (System.ComponentModel.ISupportInitialize)( this.dsImageReport1 ) ).BeginInit();
            this.SuspendLayout();
            // 
            // _TabControlProperties
            // 
            this._helpProvider.SetHelpKeyword( this._TabControlProperties, resources.GetString( "_TabControlProperties.HelpKeyword" ) );
            this._helpProvider.SetHelpNavigator( this._TabControlProperties, ( (System.Windows.Forms.HelpNavigator)( resources.GetObject( "_TabControlProperties.HelpNavigator" ) ) ) );
            this._helpProvider.SetShowHelp( this._TabControlProperties, ( (bool)( resources.GetObject( "_TabControlProperties.ShowHelp" ) ) ) );
            // 
            // _TabPageMain
            // 
            this._helpProvider.SetHelpKeyword( this._TabPageMain, resources.GetString( "_TabPageMain.HelpKeyword" ) );
            this._helpProvider.SetHelpNavigator( this._TabPageMain, ( (System.Windows.Forms.HelpNavigator)( resources.GetObject( "_TabPageMain.HelpNavigator" ) ) ) );
            this._helpProvider.SetShowHelp( this._TabPageMain, ( (bool)( resources.GetObject( "_TabPageMain.ShowHelp" ) ) ) );
            // 
            // _TextBoxDescription
            // 
            this._helpProvider.SetHelpKeyword( this._TextBoxDescription, resources.GetString( "_TextBoxDescription.HelpKeyword" ) );
            this._helpProvider.SetHelpNavigator( this._TextBoxDescription, ( (System.Windows.Forms.HelpNavigator)( resources.GetObject( "_TextBoxDescription.HelpNavigator" ) ) ) );
            this._helpProvider.SetShowHelp( this._TextBoxDescription, ( (bool)( resources.GetObject( "_TextBoxDescription.ShowHelp" ) ) ) );
            // 
            // _TextBoxName
            // 
            this._helpProvider.SetHelpKeyword( this._TextBoxName, resources.GetString( "_TextBoxName.HelpKeyword" ) );
            this._helpProvider.SetHelpNavigator( this._TextBoxName, ( (System.Windows.Forms.HelpNavigator)( resources.GetObject( "_TextBoxName.HelpNavigator" ) ) ) );
            this._helpProvider.SetShowHelp( this._TextBoxName, ( (bool)( resources.GetObject( "_TextBoxName.ShowHelp" ) ) ) );
            // 
            // _LabelImage
            // 
            this._helpProvider.SetHelpKeyword( this._LabelImage, resources.GetString( "_LabelImage.HelpKeyword" ) );
            this._helpProvider.SetHelpNavigator( this._LabelImage, ( (System.Windows.Forms.HelpNavigator)( resources.GetObject( "_LabelImage.HelpNavigator" ) ) ) );
            this._helpProvider.SetShowHelp( this._LabelImage, ( (bool)( resources.GetObject( "_LabelImage.ShowHelp" ) ) ) );
            // 
            // _LabelInstructions
            // 
            resources.ApplyResources( this._LabelInstructions, "_LabelInstructions" );
            this._helpProvider.SetHelpKeyword( this._LabelInstructions, resources.GetString( "_LabelInstructions.HelpKeyword" ) );
            this._helpProvider.SetHelpNavigator( this._LabelInstructions, ( (System.Windows.Forms.HelpNavigator)( resources.GetObject( "_LabelInstructions.HelpNavigator" ) ) ) );
            this._helpProvider.SetShowHelp( this._LabelInstructions, ( (bool)( resources.GetObject( "_LabelInstructions.ShowHelp" ) ) ) );
            // 
            // _ButtonCancel
            // 
            this._helpProvider.SetHelpKeyword( this._ButtonCancel, resources.GetString( "_ButtonCancel.HelpKeyword" ) );
            this._helpProvider.SetHelpNavigator( this._ButtonCancel, ( (System.Windows.Forms.HelpNavigator)( resources.GetObject( "_ButtonCancel.HelpNavigator" ) ) ) );
            this._helpProvider.SetShowHelp( this._ButtonCancel, ( (bool)( resources.GetObject( "_ButtonCancel.ShowHelp" ) ) ) );
            // 
            // _ButtonOK
            // 
            this._helpProvider.SetHelpKeyword( this._ButtonOK, resources.GetString( "_ButtonOK.HelpKeyword" ) );
            this._helpProvider.SetHelpNavigator( this._ButtonOK, ( (System.Windows.Forms.HelpNavigator)( resources.GetObject( "_ButtonOK.HelpNavigator" ) ) ) );
            this._helpProvider.SetShowHelp( this._ButtonOK, ( (bool)( resources.GetObject( "_ButtonOK.ShowHelp" ) ) ) );
            // 
            // _LabelDescription
            // 
            this._helpProvider.SetHelpKeyword( this._LabelDescription, resources.GetString( "_LabelDescription.HelpKeyword" ) );
            this._helpProvider.SetHelpNavigator( this._LabelDescription, ( (System.Windows.Forms.HelpNavigator)( resources.GetObject( "_LabelDescription.HelpNavigator" ) ) ) );
            this._helpProvider.SetShowHelp( this._LabelDescription, ( (bool)( resources.GetObject( "_LabelDescription.ShowHelp" ) ) ) );
            // 
            // _LabelName
            // 
            this._helpProvider.SetHelpKeyword( this._LabelName, resources.GetString( "_LabelName.HelpKeyword" ) );
            this._helpProvider.SetHelpNavigator( this._LabelName, ( (System.Windows.Forms.HelpNavigator)( resources.GetObject( "_LabelName.HelpNavigator" ) ) ) );
            this._helpProvider.SetShowHelp( this._LabelName, ( (bool)( resources.GetObject( "_LabelName.ShowHelp" ) ) ) );
            // 
            // dsImageReport1
            // 
            this.dsImageReport1.DataSetName = "dsImageReport";
            this.dsImageReport1.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema;
            // 
            // ElevatorFloorGroupProperties
            // 
            resources.ApplyResources( this, "$this" );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this._helpProvider.SetHelpKeyword( this, resources.GetString( "$this.HelpKeyword" ) );
            this._helpProvider.SetHelpNavigator( this, ( (System.Windows.Forms.HelpNavigator)( resources.GetObject( "$this.HelpNavigator" ) ) ) );
            this.Name = "ElevatorFloorGroupProperties";
            this._helpProvider.SetShowHelp( this, ( (bool)( resources.GetObject( "$this.ShowHelp" ) ) ) );
            ( (System.ComponentModel.ISupportInitialize)( this._customValidatorSelection ) ).EndInit();
            this._TabControlProperties.ResumeLayout( false );
            this._TabPageMain.ResumeLayout( false );
            this._TabPageMain.PerformLayout();
            ( (System.ComponentModel.ISupportInitialize)( this._FormValidator ) ).EndInit();
            ( (System.ComponentModel.ISupportInitialize)( this._RequiredFieldValidatorName ) ).EndInit();
            ( (System.ComponentModel.ISupportInitialize)( this.dsImageReport1 ) ).EndInit();
            this.ResumeLayout( false );

        }
        #endregion

        #endregion
    }
}

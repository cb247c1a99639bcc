/*
 * Embeds a photo recall configuration web page in a properties dialog and drives that page through
 * its DOM element IDs. LoadControls shows a wait message, navigates to the page with query flags
 * and the configuration ID, then selects the first tab and runs the tab handler. The tab handler
 * moves and resizes the browser and expands one panel of the page while collapsing the others, so
 * each tab shows one section. GetControls copies the dialog's name and description into the page,
 * clicks the page's save button, then stores them on the configuration object. Both the tab
 * handler and GetControls touch the page only once the browser has a Document.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using TelmeVan.Access.Common;
using System.Drawing;

namespace TelmeVan.AccessUI
{
	[Serializable]
	public class PhotoRecallConfigDialog : PropertiesBase
	{
		/// <summary>
		/// Query-string pieces that LoadControls joins after PhotoRecallUrl.
		/// </summary>
		private const string PHOTORECALL_ID = "PhotoRecallConfigID=";
		private const string HIDE_HEADER = "ShowHeader=false";
		private const string HIDE_FOOTER = "ShowFooter=false";
		private const string SHOW_IN_WINFORM = "ShowInWinform=true";
		private const string EVENT_CLICK = "Click";
		private const string URL_QUERY_OPERATOR = "?";
		private const string URL_JOIN_OPERATOR = "&";
		/// <summary>
		/// Browser placement: the tall layout (top 73, height 442) is used on the additional
		/// columns tab and the short one (top 152, height 363) elsewhere, so both end at 515 (73 +
		/// 442 = 152 + 363).
		/// </summary>
		private const int WEB_LEFT = 12;
		private const int WEB_TOP_SHORT = 152;
		private const int WEB_TOP_TALL = 73;
		private const int WEB_HEIGHT_SHORT = 363;
		private const int WEB_HEIGHT_TALL = 442;
		/// <summary>
		/// Element IDs in the hosted page are this prefix plus the control name, e.g. PANEL_LAYOUT
		/// is "ctl00__bodyContentPlaceHolder__cpnlLayout_ClientState", with a double underscore
		/// because both parts supply one.
		/// </summary>
		private const string ID_HEADER = "ctl00__bodyContentPlaceHolder_";
		private const string CLIENT_STATE_SUFFIX = "_ClientState";
		private const string PANEL_COLLAPSED_ATTRIB = "Value";
		private const string PANEL_LAYOUT = ID_HEADER + "_cpnlLayout" + CLIENT_STATE_SUFFIX;
		private const string PANEL_ADDINFO = ID_HEADER + "_cpnlAddInfo" + CLIENT_STATE_SUFFIX;
		private const string PANEL_TRANSTYPE = ID_HEADER + "_cpnlTransType" + CLIENT_STATE_SUFFIX;
		private const string BUTTON_LAYOUT = ID_HEADER + "_imgCmdLayout";
		private const string BUTTON_ADDINFO = ID_HEADER + "_imgCmdAddInfo";
		private const string BUTTON_TRANSTYPE = ID_HEADER + "_imgCmdTransType";
		private const string BUTTON_SAVE = ID_HEADER + "_imgCmdSave";
		private const string TEXTBOX_NAME = ID_HEADER + "_txtPhotoRecallConfigName";
		private const string TEXTBOX_DESCRIPTION = ID_HEADER + "_txtPhotoRecallConfigDesc";
		private const string BUTTON_SAVE_CONFIG = ID_HEADER + "_cmdSave";

		private System.ComponentModel.IContainer components = null;		

		private TabPage _tabPageAdditionalColumns;
		private TabPage _tabPageTransTypes;
		private WebBrowser _webPhotoRecall;

		/// <summary>
		/// Typed view of the base object; the cast throws if _AccessObject holds another type.
		/// </summary>
		public PhotoRecallConfiguration PhotoRecallObject
		{
			get { return (PhotoRecallConfiguration)_AccessObject; }
			set { _AccessObject = value; }
		}

		[Localizable(false)]
		public string PhotoRecallUrl
		{
			get; set;
		}

		/// <summary>
		/// Both constructors build the page address from the configured base URL; this one leaves
		/// IsEditMode at the base default.
		/// </summary>
		public PhotoRecallConfigDialog(PhotoRecallConfiguration photoRecallObj)
		{
			InitializeComponent();

#pragma warning disable 618
			_AccessObject = photoRecallObj;
#pragma warning restore 618

			PhotoRecallUrl = AppContext.One.Settings.PhotoRecallURL + "/photorecallconfig.aspx";
		}

		public PhotoRecallConfigDialog(PhotoRecallConfiguration photoRecallObj, bool isEditMode)
		{
			InitializeComponent();

#pragma warning disable 618
			_AccessObject = photoRecallObj;
#pragma warning restore 618

			PhotoRecallUrl = AppContext.One.Settings.PhotoRecallURL + "/photorecallconfig.aspx";

			base.IsEditMode = isEditMode;
		}

		#region Tab and Collapse support

		/// <summary>
		/// Reads the panel's Value attribute as a bool (True means collapsed) and clicks the
		/// matching button only when the state differs, e.g. bCollapse true with Value "False"
		/// gives False == !true, so it clicks; a missing panel or button does nothing, and a
		/// non-boolean Value throws to the caller.
		/// </summary>
		private void CollapsePanel(string sPanelObject, string sButtonObject, bool bCollapse)
		{
			HtmlElement htmlPanelObj = null;
			HtmlElement htmlButtonObj = null;

			htmlPanelObj = _webPhotoRecall.Document.GetElementById(sPanelObject);
			if (htmlPanelObj != null)
			{
				// panels 'Value' is True when collapsed
				if (bool.Parse(htmlPanelObj.GetAttribute(PANEL_COLLAPSED_ATTRIB)) == !(bCollapse))
				{
					// need to change the collapse state of the panel
					// so find the parent button and clik it!
					htmlButtonObj = _webPhotoRecall.Document.GetElementById(sButtonObject);
					if (htmlButtonObj != null)
					{
						htmlButtonObj.InvokeMember(EVENT_CLICK);
					}
				}
			}
		}

		/// <summary>
		/// Helper function that navigates to a about:blank page and writes HTML into the web 
		/// control to display a message
		/// </summary>
		/// <param name="webCtrl">Web control to write to</param>
		/// <param name="sMessage">Message to write in HTML</param>
		[Localizable(false)]
		private static void DisplayMessageInWebBrowser(WebBrowser webCtrl, string sMessage)
		{
			// Assigning DocumentText afterwards replaces the document with the outer HTML read
			// back from the written page.
			HtmlElement htmlElement = null;

			//Navigate to a page that we know works so that we can write HTML to the document
			webCtrl.Url = new Uri("about:blank");

			//write the HTML
			webCtrl.Document.Write("<html>" +
				"<font size='2' face='Tahoma' color='#0000FF'><b><i>" + 
				sMessage + 
				"</i></b></font></html>");

			HtmlElementCollection elem = webCtrl.Document.GetElementsByTagName("html");

			if (elem != null && elem.Count > 0)
			{
				htmlElement = elem[0];
			}

			string sHTML = htmlElement.OuterHtml;

			webCtrl.DocumentText = sHTML;
		}

		/// <summary>
		/// This method kicks in whenever the dialog's tab selected index is changed.
		/// </summary>
		private void _TabControlProperties_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				// Additional columns: tall browser with only the additional info panel open;
				// permissions: all panels collapsed and browser hidden; any other tab: short
				// browser with only the layout panel open.
				if (_TabControlProperties.SelectedTab == _tabPageAdditionalColumns)
				{
					_webPhotoRecall.Visible = true;
					_webPhotoRecall.Location = new System.Drawing.Point(WEB_LEFT, WEB_TOP_TALL);
					_webPhotoRecall.Height = WEB_HEIGHT_TALL;

					if (_webPhotoRecall.Document != null)
					{
						CollapsePanel(PANEL_LAYOUT, BUTTON_LAYOUT, true);			// collapse
						CollapsePanel(PANEL_ADDINFO, BUTTON_ADDINFO, false);		// expand
						CollapsePanel(PANEL_TRANSTYPE, BUTTON_TRANSTYPE, true);		// collapse
					}
				}
				else if (_TabControlProperties.SelectedTab == _tabPagePermissions)
				{
					// Panels are collapsed before the browser is hidden so the page is left in a
					// known state.
					if (_webPhotoRecall.Document != null)
					{
						CollapsePanel(PANEL_LAYOUT, BUTTON_LAYOUT, true);
						CollapsePanel(PANEL_ADDINFO, BUTTON_ADDINFO, true);
						CollapsePanel(PANEL_TRANSTYPE, BUTTON_TRANSTYPE, true);
					}

					_webPhotoRecall.Visible = false;
				}
			    else  // Other tab pages
			    {
			        _webPhotoRecall.Visible = true;
					_webPhotoRecall.Location = new System.Drawing.Point(WEB_LEFT, WEB_TOP_SHORT);
					_webPhotoRecall.Height = WEB_HEIGHT_SHORT;

					if (_webPhotoRecall.Document != null)
					{
						CollapsePanel(PANEL_LAYOUT, BUTTON_LAYOUT, false);
						CollapsePanel(PANEL_ADDINFO, BUTTON_ADDINFO, true);
						CollapsePanel(PANEL_TRANSTYPE, BUTTON_TRANSTYPE, true);
					}
				}
			}
			catch (Exception ex)
			{
				// Errors here, such as a panel Value that won't parse, are only traced so the tab
				// switch still completes.
				System.Diagnostics.Trace.WriteLine(ex.Message);
			}
		}

		#endregion // Tab and Collapse support

		#region Methods

		protected override void LoadControls()
		{
			// If we're not in design mode, run the web browser code.
			if (!DesignMode)
			{
				// Let the base items set their stuff.
				SuspendLayout();

				// The wait message stays in the browser until the real page replaces it.
				DisplayMessageInWebBrowser(_webPhotoRecall, ResUI.PleaseWaitWhilePageLoads);

				// Load the web page after we've loaded all the other props.
				Guid guid = Guid.NewGuid();
				// Builds e.g.
				// PhotoRecallUrl?ShowHeader=false&ShowFooter=false&ShowInWinform=true&g=<new
				// guid>&PhotoRecallConfigID=<ID>; the new GUID gives each load a distinct URL.
				_webPhotoRecall.Url = new Uri(PhotoRecallUrl + 
					URL_QUERY_OPERATOR + HIDE_HEADER +
					URL_JOIN_OPERATOR + HIDE_FOOTER +
					URL_JOIN_OPERATOR + SHOW_IN_WINFORM + 
					URL_JOIN_OPERATOR + "g=" + guid +
					URL_JOIN_OPERATOR + PHOTORECALL_ID + PhotoRecallObject.ID);

				// The handler is also called directly because setting an index that is already 0
				// does not raise SelectedIndexChanged, and the browser layout must still be
				// applied.
				_TabControlProperties.SelectedIndex = 0;
				_TabControlProperties_SelectedIndexChanged(this, new EventArgs());

				base.LoadControls();

				ResumeLayout();
			}
			// Hide the transaction type tab
			if (_TabControlProperties.TabPages.Contains(_tabPageTransTypes))
			{
				_TabControlProperties.TabPages.Remove(_tabPageTransTypes);
			}
		}

		/*-----------------------------------------------------------------------*/

		protected override void GetControls()
		{
			// With no document, nothing is written to the page or to PhotoRecallObject.
			if (_webPhotoRecall.Document != null)
			{
				// Page fields are filled before the save click so the page saves the dialog's
				// trimmed values.
				HtmlElement htmlTextBoxName = _webPhotoRecall.Document.GetElementById(TEXTBOX_NAME);
				if (htmlTextBoxName != null)
				{
					htmlTextBoxName.InnerText = _TextBoxName.Text.Trim();
				}

				HtmlElement htmlTextBoxDesc = _webPhotoRecall.Document.GetElementById(TEXTBOX_DESCRIPTION);
				if (htmlTextBoxDesc != null)
				{
					htmlTextBoxDesc.InnerText = _TextBoxDescription.Text.Trim();
				}

				HtmlElement htmlButtonSaveConfig = _webPhotoRecall.Document.GetElementById(BUTTON_SAVE_CONFIG);
				if (htmlButtonSaveConfig != null)
				{
					htmlButtonSaveConfig.InvokeMember(EVENT_CLICK);
				}

				// The object gets the same trimmed text that was sent to the page.
				PhotoRecallObject.Name = _TextBoxName.Text.Trim();
				PhotoRecallObject.Description = _TextBoxDescription.Text.Trim();
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#endregion // Methods

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PhotoRecallConfigDialog));
			this._tabPageAdditionalColumns = new System.Windows.Forms.TabPage();
			this._tabPageTransTypes = new System.Windows.Forms.TabPage();
			this._webPhotoRecall = new System.Windows.Forms.WebBrowser();
			this._TabControlProperties.SuspendLayout();
			this._TabPageMain.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
			this.SuspendLayout();
			// 
			// _TabControlProperties
			// 
			this._TabControlProperties.Controls.Add(this._tabPageAdditionalColumns);
			this._TabControlProperties.Controls.Add(this._tabPageTransTypes);
			resources.ApplyResources(this._TabControlProperties, "_TabControlProperties");
			this._TabControlProperties.SelectedIndexChanged += new System.EventHandler(this._TabControlProperties_SelectedIndexChanged);
			// 
			// _tabPagePermissions
			// 
			this._TabControlProperties.Controls.SetChildIndex(this._tabPagePermissions, 0);
			this._TabControlProperties.Controls.SetChildIndex(this._tabPageTransTypes, 0);
			this._TabControlProperties.Controls.SetChildIndex(this._tabPageAdditionalColumns, 0);
			this._TabControlProperties.Controls.SetChildIndex(this._TabPageMain, 0);
			// 
			// _TabPageMain
			// 
			resources.ApplyResources(this._TabPageMain, "_TabPageMain");
			this._TabPageMain.UseVisualStyleBackColor = true;
			// 
			// _LabelInstructions
			// 
			resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
			// 
			// _ButtonCancel
			// 
			resources.ApplyResources(this._ButtonCancel, "_ButtonCancel");
			// 
			// _ButtonOK
			// 
			resources.ApplyResources(this._ButtonOK, "_ButtonOK");
			// 
			// _tabPagePermissions
			// 
			resources.ApplyResources(this._tabPagePermissions, "_tabPagePermissions");
			// 
			// _tabPageAdditionalColumns
			// 
			resources.ApplyResources(this._tabPageAdditionalColumns, "_tabPageAdditionalColumns");
			this._tabPageAdditionalColumns.Name = "_tabPageAdditionalColumns";
			this._tabPageAdditionalColumns.UseVisualStyleBackColor = true;
			// 
			// _tabPageTransTypes
			// 
			resources.ApplyResources(this._tabPageTransTypes, "_tabPageTransTypes");
			this._tabPageTransTypes.Name = "_tabPageTransTypes";
			this._tabPageTransTypes.UseVisualStyleBackColor = true;
			// 
			// _webPhotoRecall
			// 
			this._webPhotoRecall.AllowWebBrowserDrop = false;
			resources.ApplyResources(this._webPhotoRecall, "_webPhotoRecall");
			this._webPhotoRecall.IsWebBrowserContextMenuEnabled = false;
			this._webPhotoRecall.MinimumSize = new System.Drawing.Size(20, 20);
			this._webPhotoRecall.Name = "_webPhotoRecall";
			// 
			// $this
			// 
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this._webPhotoRecall);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
			this.Name = "PhotoRecallConfigDialog";
			this.Controls.SetChildIndex(this._checkSetDefault, 0);
			this.Controls.SetChildIndex(this._ButtonOK, 0);
			this.Controls.SetChildIndex(this._ButtonCancel, 0);
			this.Controls.SetChildIndex(this._LabelImage, 0);
			this.Controls.SetChildIndex(this._LabelInstructions, 0);
			this.Controls.SetChildIndex(this._TabControlProperties, 0);
			this.Controls.SetChildIndex(this._webPhotoRecall, 0);
			this._TabControlProperties.ResumeLayout(false);
			this._TabPageMain.ResumeLayout(false);
			this._TabPageMain.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion	// Windows Form Designer generated code
	}
}

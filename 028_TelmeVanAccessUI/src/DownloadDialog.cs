/*
 * Runs a panel download dialog: the user ticks up to three download steps (initialize, hardware,
 * download cards) and clicks OK, which runs `SCP.DownloadPanel` for each target and shows the
 * outcome on the second tab. Targets come either from a list of SCP controllers given to one
 * constructor or from a `LinkNode` given to the other. For a node, its collection type or UI id
 * decides which site, channel and panel ids are passed, with -1 for the ids the node does not
 * supply. The `DownloadLog` created on OK is bound to the WebBrowser tab, and the radio buttons
 * later switch its level. Save copies the browser's body text into a hidden rich text box and
 * writes it to disk; the Write* helpers build styled output into that same box and keep running
 * command totals.
 */
using System;
using System.Data;
using System.Reflection;
using System.Drawing;
using System.Windows.Forms;
using System.Data.SqlClient;
using Khendys.Controls;
using TelmeVan;
using TelmeVan.Access.Common;
using System.Collections.Generic;

namespace TelmeVan.AccessUI
{
	public class DownloadDialog : System.Windows.Forms.Form
	{
        #region Constants

        private const int MAX_TIMEOUT = 30000;   // 30 seconds

        #endregion Constants
        #region Fields

        private bool _isDemo;
        /// <summary>
        /// Running count of successful commands. `btnOK_Click` resets it to zero, `WriteLog` adds
        /// to it, and `WriteTotalsSummary` prints it.
        /// </summary>
        private int _successfulCommandTotal;
        private int _failedCommandTotal;
        #endregion
        #region Property

        public int SuccessfulCommandTotal
        {
          get { return _successfulCommandTotal; }
          set { _successfulCommandTotal = value; }
        }

        public int FailedCommandTotal
        {
          get { return _failedCommandTotal; }
          set { _failedCommandTotal = value; }
        }

        /// <summary>
        /// Maps to list item 0. Indexes 0, 1 and 2 follow the order in which `InitializeComponent`
        /// loads the items from resources, and `btnOK_Click` reads the same indexes, so reordering
        /// the items changes which flag each step gets.
        /// </summary>
        public bool IsInitializeSelected
        {
            get {return this.lvDownload.Items[0].Checked;}
            set{this.lvDownload.Items[0].Checked = value;}

        }
        public bool IsHardwareSelected
        {
            get { return this.lvDownload.Items[1].Checked; }
            set { this.lvDownload.Items[1].Checked = value; }

        }
        public bool IsDownloadCardsSelected
        {
            get { return this.lvDownload.Items[2].Checked; }
            set { this.lvDownload.Items[2].Checked = value; }

        }

        /// <summary>
        /// Write-only. `DownloadDialog_Load` reads it into `lblImage`, so it must be set before the
        /// form is shown.
        /// </summary>
        public System.Windows.Forms.ImageList MasterImageList { set { _MasterImageList = value; } }

        #endregion Property
        #region Private Variables
          /// <summary>
          /// Set only by the `LinkNode` constructor. It stays null when the controller-list
          /// constructor is used, and then `btnOK_Click` never reads it because `_controllers` is
          /// non-null.
          /// </summary>
          private TelmeVan.Access.Common.LinkNode ParentNode =null;
          ImageList _MasterImageList = null;
          private System.Windows.Forms.TabControl tabControl1;
          private System.Windows.Forms.TabPage tabPage1;
          private System.Windows.Forms.ListView lvDownload;
          private System.Windows.Forms.ColumnHeader colCheckbox;
          private System.Windows.Forms.ColumnHeader colCommand;
          private System.Windows.Forms.ColumnHeader colDescription;
          private System.Windows.Forms.Button btnOK;
          private System.Windows.Forms.Button btnCancel;
          private System.Windows.Forms.Label lblInstructions;
          private System.Windows.Forms.HelpProvider helpProvider1;
		  private System.Windows.Forms.Label lblImage;
		  /// <summary>
		  /// Required designer variable.
		  /// </summary>
		  private System.ComponentModel.IContainer components = null;
      /// <summary>
      /// Not added to any control collection in `InitializeComponent`. It works only as an
      /// off-screen buffer that the Write* helpers format into and that `buttonSave_Click` saves to
      /// a file.
      /// </summary>
      ExRichTextBox _rtxtDownloadLog = new ExRichTextBox();
          /// <summary>
          /// When non-null, this list takes precedence over `ParentNode` in `btnOK_Click`.
          /// </summary>
          List<TelmeVan.AccessUI.SCP> _controllers = null;
      /// <summary>
      /// Stays null until OK is clicked, which is why `_summaryLog_CheckedChanged` checks it before
      /// changing the level.
      /// </summary>
      TelmeVan.Access.Common.DownloadLog _log;
      private System.Windows.Forms.TabPage tabPage2;
      private System.Windows.Forms.WebBrowser downloadLogResults;
      private System.Windows.Forms.RadioButton _detailedLog;
      private System.Windows.Forms.RadioButton _summaryLog;
      private System.Windows.Forms.Label label1;
      private System.Windows.Forms.Button buttonSave;
      #endregion


      #region Initialization routines

      /// <summary>
      /// Download target comes from a tree node. The help file path uses the current UI culture
      /// name as a subfolder of the startup directory.
      /// </summary>
      public DownloadDialog(LinkNode linkNode, bool IsInDemo)
      {
        InitializeComponent();
        _isDemo = IsInDemo;

        ParentNode = linkNode;
        // The help file path is based on the User's Culture.
        helpProvider1.HelpNamespace = Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";
      }

      /// <summary>
      /// `_controllers` is assigned before `InitializeComponent`; `ParentNode` remains null on this
      /// path.
      /// </summary>
      public DownloadDialog(List<SCP> controllersToDownload, bool IsInDemo)
      {
        _controllers = controllersToDownload;
        InitializeComponent();
        _isDemo = IsInDemo;

        // The help file path is based on the User's Culture.
        helpProvider1.HelpNamespace = Application.StartupPath + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";
      }

      #endregion

		#region DelegateToSearchCriteria

		/// <summary>
		/// `MemberFilter` used by `WriteLog`'s `FindMembers` calls. It accepts fields only and
		/// ignores `objSearch`, so `WriteLog` can safely call `GetField` on every name it gets
		/// back.
		/// </summary>
		public static bool DelegateToSearchCriteria(MemberInfo objMemberInfo, Object objSearch) 
		{ 
			// Do minimal checking here for the comparison so that we don't have 
			// to do it in the middle of do the FindMembers lookup. 
			// For the audit log, only care about fields so ignore everything else. 
			if (objMemberInfo.MemberType == System.Reflection.MemberTypes.Field) 
				return true; 
			else 
				return false; 
		} // DelegateToSearchCriteria
		#endregion DelegateToSearchCriteria





    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      if( disposing )
      {
        if (components != null) 
        {
          components.Dispose();
        }
      }
      base.Dispose( disposing );
    }


    #region Build Summary Log

    /// <summary>
    /// Inserts the logo, then the current time in bold dark blue. Setting `SelectionColor` and
    /// `SelectionFont` before `SelectedText` styles only the text inserted at the caret.
    /// </summary>
    void WritePremiSysHeader(ExRichTextBox rtxtBox)
    {
      // show the logo
      rtxtBox.InsertImage(TelmeVan.AccessUI.ResUI.PremiSys_logo_with_transparent_background);
      rtxtBox.AppendText(Environment.NewLine);

      rtxtBox.SelectionColor = Color.DarkBlue;
      rtxtBox.SelectionFont = new Font("Tahoma", 8, FontStyle.Bold);
      rtxtBox.SelectedText = "Download Started " + DateTime.Now + Environment.NewLine + Environment.NewLine;
      Application.DoEvents();

    }

    /// <summary>
    /// Writes in bold 12pt dark blue, then restores black 10pt regular so text written afterwards
    /// is not header-styled.
    /// </summary>
    void WriteHeader(string hdrline)
    {
      _rtxtDownloadLog.SelectionColor = Color.DarkBlue;
      _rtxtDownloadLog.SelectionFont = new Font("Tahoma", 12, FontStyle.Bold);
      _rtxtDownloadLog.SelectedText = hdrline;
      _rtxtDownloadLog.SelectionColor = Color.Black;
      _rtxtDownloadLog.SelectionFont = new Font("Tahoma", 10, FontStyle.Regular);
      Application.DoEvents();
    }

    void WriteSubHeader(string hdrline)
    {
      _rtxtDownloadLog.SelectionColor = Color.Blue;
      _rtxtDownloadLog.SelectionFont = new Font("Tahoma", 10, FontStyle.Bold);
      _rtxtDownloadLog.SelectedText = hdrline;
      
      _rtxtDownloadLog.SelectionColor = Color.Black;
      _rtxtDownloadLog.SelectionFont = new Font("Tahoma", 10, FontStyle.Regular);
      Application.DoEvents();
    }

    /// <summary>
    /// Ends a section with two blank lines.
    /// </summary>
    void WriteFooter()
    {
      _rtxtDownloadLog.AppendText(Environment.NewLine + Environment.NewLine);
      Application.DoEvents();
    }

    /// <summary>
    /// Prints the accumulated totals, so it belongs after every `WriteLog` call for the run.
    /// Example: totals 7 and 1 give a blue "7 Total Commands Successful" line and a red "1 Total
    /// Commands Failed" line.
    /// </summary>
    void WriteTotalsSummary(RichTextBox rtxtBox)
    {
      rtxtBox.SelectionColor = Color.Blue;
      rtxtBox.SelectionFont = new Font("Tahoma", 10, FontStyle.Bold);
      rtxtBox.SelectedText = string.Format("{0} Total Commands Successful{1}", this.SuccessfulCommandTotal, Environment.NewLine);

      rtxtBox.SelectionColor = Color.Red;
      rtxtBox.SelectionFont = new Font("Tahoma", 10, FontStyle.Bold);
      rtxtBox.SelectedText = string.Format("{0} Total Commands Failed{1}", this.FailedCommandTotal, Environment.NewLine);
      Application.DoEvents();
    }

    /// <summary>
    /// Writes one entry per command: its type name, then each public field as name and value found
    /// by reflection, then "Successful", or the post result plus a red "Failed" for failures. It
    /// then adds the array lengths to the totals and writes a summary line. Example: 5 successes
    /// and 2 failures raise the totals by 5 and 2 and print "5 Commands Successful, " followed by a
    /// red bold "2 Commands Failed."
    /// </summary>
    void WriteLog(MercuryCmdManager mgr)
    {

      _rtxtDownloadLog.AppendText(Environment.NewLine);
      for(int i= 0;i< mgr.CmdSuccesses.Length;i++)
      {
      
        MercuryCmd cmdDid = (MercuryCmd) mgr.CmdSuccesses.GetValue(i);
        object tmpobj = cmdDid.Command;
        Type tmpobjType = tmpobj.GetType();
        _rtxtDownloadLog.AppendText(tmpobjType.Name + Environment.NewLine);
        // `MemberTypes.All` is narrowed to fields by `DelegateToSearchCriteria`. The string
        // argument is handed to that filter, which ignores it.
        MemberInfo[] members = tmpobjType.FindMembers(MemberTypes.All, BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public, new MemberFilter(DelegateToSearchCriteria), "Who Cares"); 

        for (int j = 0; j < members.Length; j++) 
        {
          // `GetField` looks each field up again by name to read its value from the command
          // object; for a static field the instance argument is not used.
          _rtxtDownloadLog.AppendText(
            "\t" + members[j].Name + 
            " - " + 
            tmpobjType.GetField(members[j].Name).GetValue(tmpobj) + 
            Environment.NewLine);
                    
        }    
        _rtxtDownloadLog.AppendText("Successful" + Environment.NewLine + Environment.NewLine);
      }

      for(int i= 0;i< mgr.CmdFailures.Length;i++)
      {
      
        MercuryCmd cmdDid = (MercuryCmd) mgr.CmdFailures.GetValue(i);
        object tmpobj = cmdDid.Command;
        Type tmpobjType = tmpobj.GetType();
        _rtxtDownloadLog.AppendText(tmpobjType.Name + Environment.NewLine);
        MemberInfo[] members = tmpobjType.FindMembers(MemberTypes.All, BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public, new MemberFilter(DelegateToSearchCriteria), "Who Cares"); 

        for (int j = 0; j < members.Length; j++) 
        {
          _rtxtDownloadLog.AppendText(
            "\t" + members[j].Name + 
            " - " + 
            tmpobjType.GetField(members[j].Name).GetValue(tmpobj) + 
            Environment.NewLine);
                    
       }

        // Appended with no line break, so the failure reason and the "Failed" marker continue on
        // the same line.
        _rtxtDownloadLog.AppendText("\t Post Result:"+  cmdDid.PostResult.Success);
        if(!cmdDid.PostResult.Success)
          _rtxtDownloadLog.AppendText("\t Reason for Post Failure:" + cmdDid.PostResult.ReasonForFailedPost);
        _rtxtDownloadLog.SelectionColor = Color.Red;
        _rtxtDownloadLog.SelectionFont = new Font("Tahoma", 12, FontStyle.Bold);
        _rtxtDownloadLog.SelectedText = "\t\t\tFailed" + Environment.NewLine + Environment.NewLine;
        _rtxtDownloadLog.SelectionColor = Color.Black;
        _rtxtDownloadLog.SelectionFont = new Font("Tahoma", 10, FontStyle.Regular);
      
      }
      // Totals keep accumulating across calls; the caller resets them before a run.
      this.SuccessfulCommandTotal = this.SuccessfulCommandTotal + mgr.CmdSuccesses.Length;
      this.FailedCommandTotal = this.FailedCommandTotal + mgr.CmdFailures.Length;
      _rtxtDownloadLog.AppendText(" - Command Summary -" + Environment.NewLine);
      // `GetLength(0)` equals `Length` here because the arrays are one-dimensional.
      _rtxtDownloadLog.AppendText(mgr.CmdSuccesses.GetLength(0).ToString() + " Commands Successful, ");
      if (mgr.CmdFailures.GetLength(0) > 0)
      {
        _rtxtDownloadLog.SelectionColor = Color.Red;
        _rtxtDownloadLog.SelectionFont = new Font("Tahoma", 12, FontStyle.Bold);
        _rtxtDownloadLog.SelectedText = mgr.CmdFailures.GetLength(0).ToString() + " Commands Failed." + Environment.NewLine;

        _rtxtDownloadLog.SelectionColor = Color.Black;
        _rtxtDownloadLog.SelectionFont = new Font("Tahoma", 10, FontStyle.Regular);
      }
      else
      {
        _rtxtDownloadLog.AppendText(mgr.CmdFailures.GetLength(0).ToString() + " Commands Failed." + Environment.NewLine);
      }
      _rtxtDownloadLog.AppendText(Environment.NewLine);
      Application.DoEvents();
    }

    #endregion
 
        #region Build Detailed Log

        /// <summary>
        /// Runs stored procedure `ID_NodeRead` on the system database with the SCP UI id, the panel
        /// number as node id and subtype 0, and reads the "Name" column. If no row comes back it
        /// returns an empty string; if several do, the last row's name wins. The using block
        /// disposes the connection.
        /// </summary>
        private string GetPanelName(short Panel)
        {

            SqlCommand cmd = null;
            SqlParameter param = null;

            string sPanelName = string.Empty;

            // Use the MERCURY database for the Panels
            using (SqlConnection cn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
                cmd = new SqlCommand("ID_NodeRead", cn);
                cmd.CommandType = System.Data.CommandType.StoredProcedure;
                param = new SqlParameter("@UI_ID", System.Data.SqlDbType.NVarChar, 255);
                AppContext.One.Util.Param.SetString(param, "TelmeVan.AccessUI.SCP");
                cmd.Parameters.Add(param);
                param = new SqlParameter("@Node_ID", System.Data.SqlDbType.SmallInt);
                AppContext.One.Util.Param.SetShort(param, Panel);
                cmd.Parameters.Add(param);
                param = new SqlParameter("@SubType_ID", System.Data.SqlDbType.SmallInt);
                AppContext.One.Util.Param.SetShort(param, 0);
                cmd.Parameters.Add(param);

                cn.Open();
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        sPanelName = AppContext.One.Util.Param.GetString(reader["Name"]);
                    }
                }
            }

            return sPanelName;
        }

        #endregion

        #region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DownloadDialog));
			this.tabControl1 = new System.Windows.Forms.TabControl();
			this.tabPage1 = new System.Windows.Forms.TabPage();
			this.lvDownload = new System.Windows.Forms.ListView();
			this.colCheckbox = new System.Windows.Forms.ColumnHeader();
			this.colCommand = new System.Windows.Forms.ColumnHeader();
			this.colDescription = new System.Windows.Forms.ColumnHeader();
			this.tabPage2 = new System.Windows.Forms.TabPage();
			this.downloadLogResults = new System.Windows.Forms.WebBrowser();
			this._detailedLog = new System.Windows.Forms.RadioButton();
			this._summaryLog = new System.Windows.Forms.RadioButton();
			this.label1 = new System.Windows.Forms.Label();
			this.buttonSave = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.lblInstructions = new System.Windows.Forms.Label();
			this.lblImage = new System.Windows.Forms.Label();
			this.helpProvider1 = new System.Windows.Forms.HelpProvider();
			this.tabControl1.SuspendLayout();
			this.tabPage1.SuspendLayout();
			this.tabPage2.SuspendLayout();
			this.SuspendLayout();
			// 
			// tabControl1
			// 
			resources.ApplyResources(this.tabControl1, "tabControl1");
			this.tabControl1.Controls.Add(this.tabPage1);
			this.tabControl1.Controls.Add(this.tabPage2);
			this.helpProvider1.SetHelpKeyword(this.tabControl1, resources.GetString("tabControl1.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this.tabControl1, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("tabControl1.HelpNavigator"))));
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.SelectedIndex = 0;
			this.helpProvider1.SetShowHelp(this.tabControl1, ((bool)(resources.GetObject("tabControl1.ShowHelp"))));
			// 
			// tabPage1
			// 
			this.tabPage1.Controls.Add(this.lvDownload);
			resources.ApplyResources(this.tabPage1, "tabPage1");
			this.tabPage1.Name = "tabPage1";
			this.tabPage1.UseVisualStyleBackColor = true;
			// 
			// lvDownload
			// 
			resources.ApplyResources(this.lvDownload, "lvDownload");
			this.lvDownload.CheckBoxes = true;
			this.lvDownload.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																						 this.colCheckbox,
																						 this.colCommand,
																						 this.colDescription});
			this.helpProvider1.SetHelpKeyword(this.lvDownload, resources.GetString("lvDownload.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this.lvDownload, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("lvDownload.HelpNavigator"))));
			this.lvDownload.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
																					   ((System.Windows.Forms.ListViewItem)(resources.GetObject("lvDownload.Items"))),
																					   ((System.Windows.Forms.ListViewItem)(resources.GetObject("lvDownload.Items1"))),
																					   ((System.Windows.Forms.ListViewItem)(resources.GetObject("lvDownload.Items2")))});
			this.lvDownload.Name = "lvDownload";
			this.helpProvider1.SetShowHelp(this.lvDownload, ((bool)(resources.GetObject("lvDownload.ShowHelp"))));
			this.lvDownload.UseCompatibleStateImageBehavior = false;
			this.lvDownload.View = System.Windows.Forms.View.Details;
			// 
			// colCheckbox
			// 
			resources.ApplyResources(this.colCheckbox, "colCheckbox");
			// 
			// colCommand
			// 
			resources.ApplyResources(this.colCommand, "colCommand");
			// 
			// colDescription
			// 
			resources.ApplyResources(this.colDescription, "colDescription");
			// 
			// tabPage2
			// 
			this.tabPage2.Controls.Add(this.downloadLogResults);
			this.tabPage2.Controls.Add(this._detailedLog);
			this.tabPage2.Controls.Add(this._summaryLog);
			this.tabPage2.Controls.Add(this.label1);
			this.tabPage2.Controls.Add(this.buttonSave);
			this.helpProvider1.SetHelpKeyword(this.tabPage2, resources.GetString("tabPage2.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this.tabPage2, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("tabPage2.HelpNavigator"))));
			resources.ApplyResources(this.tabPage2, "tabPage2");
			this.tabPage2.Name = "tabPage2";
			this.helpProvider1.SetShowHelp(this.tabPage2, ((bool)(resources.GetObject("tabPage2.ShowHelp"))));
			this.tabPage2.UseVisualStyleBackColor = true;
			// 
			// downloadLogResults
			// 
			resources.ApplyResources(this.downloadLogResults, "downloadLogResults");
			this.downloadLogResults.MinimumSize = new System.Drawing.Size(20, 20);
			this.downloadLogResults.Name = "downloadLogResults";
			this.helpProvider1.SetShowHelp(this.downloadLogResults, ((bool)(resources.GetObject("downloadLogResults.ShowHelp"))));
			// 
			// _detailedLog
			// 
			resources.ApplyResources(this._detailedLog, "_detailedLog");
			this._detailedLog.Name = "_detailedLog";
			this.helpProvider1.SetShowHelp(this._detailedLog, ((bool)(resources.GetObject("_detailedLog.ShowHelp"))));
			this._detailedLog.UseVisualStyleBackColor = true;
			// 
			// _summaryLog
			// 
			resources.ApplyResources(this._summaryLog, "_summaryLog");
			this._summaryLog.Checked = true;
			this._summaryLog.Name = "_summaryLog";
			this.helpProvider1.SetShowHelp(this._summaryLog, ((bool)(resources.GetObject("_summaryLog.ShowHelp"))));
			this._summaryLog.TabStop = true;
			this._summaryLog.UseVisualStyleBackColor = true;
			this._summaryLog.CheckedChanged += new System.EventHandler(this._summaryLog_CheckedChanged);
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			this.helpProvider1.SetShowHelp(this.label1, ((bool)(resources.GetObject("label1.ShowHelp"))));
			// 
			// buttonSave
			// 
			resources.ApplyResources(this.buttonSave, "buttonSave");
			this.helpProvider1.SetHelpKeyword(this.buttonSave, resources.GetString("buttonSave.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this.buttonSave, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("buttonSave.HelpNavigator"))));
			this.buttonSave.Name = "buttonSave";
			this.helpProvider1.SetShowHelp(this.buttonSave, ((bool)(resources.GetObject("buttonSave.ShowHelp"))));
			this.buttonSave.UseVisualStyleBackColor = true;
			this.buttonSave.Click += new System.EventHandler(this.buttonSave_Click);
			// 
			// btnOK
			// 
			resources.ApplyResources(this.btnOK, "btnOK");
			this.helpProvider1.SetHelpKeyword(this.btnOK, resources.GetString("btnOK.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this.btnOK, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("btnOK.HelpNavigator"))));
			this.btnOK.Name = "btnOK";
			this.helpProvider1.SetShowHelp(this.btnOK, ((bool)(resources.GetObject("btnOK.ShowHelp"))));
			this.btnOK.UseVisualStyleBackColor = true;
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.helpProvider1.SetHelpKeyword(this.btnCancel, resources.GetString("btnCancel.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this.btnCancel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("btnCancel.HelpNavigator"))));
			this.btnCancel.Name = "btnCancel";
			this.helpProvider1.SetShowHelp(this.btnCancel, ((bool)(resources.GetObject("btnCancel.ShowHelp"))));
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// lblInstructions
			// 
			this.helpProvider1.SetHelpKeyword(this.lblInstructions, resources.GetString("lblInstructions.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this.lblInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("lblInstructions.HelpNavigator"))));
			resources.ApplyResources(this.lblInstructions, "lblInstructions");
			this.lblInstructions.Name = "lblInstructions";
			this.helpProvider1.SetShowHelp(this.lblInstructions, ((bool)(resources.GetObject("lblInstructions.ShowHelp"))));
			// 
			// lblImage
			// 
			this.helpProvider1.SetHelpKeyword(this.lblImage, resources.GetString("lblImage.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this.lblImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("lblImage.HelpNavigator"))));
			resources.ApplyResources(this.lblImage, "lblImage");
			this.lblImage.Name = "lblImage";
			this.helpProvider1.SetShowHelp(this.lblImage, ((bool)(resources.GetObject("lblImage.ShowHelp"))));
			// 
			// DownloadDialog
			// 
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.lblInstructions);
			this.Controls.Add(this.lblImage);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.tabControl1);
			this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
			this.MinimizeBox = false;
			this.Name = "DownloadDialog";
			this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show;
			this.Load += new System.EventHandler(this.DownloadDialog_Load);
			this.tabControl1.ResumeLayout(false);
			this.tabPage1.ResumeLayout(false);
			this.tabPage2.ResumeLayout(false);
			this.tabPage2.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Downloads once per dialog: clearing totals, switching to the log tab, reading the step
		/// flags and log level, running the downloads, and then leaving only Close available.
		/// </summary>
		private void btnOK_Click(object sender, System.EventArgs e)
        {
            // The demo decision comes from `AppContext.One.IsDemoMode`.
            if(!AppContext.One.IsDemoMode)
            {
                // Both buttons are hidden so neither can be clicked again while the downloads run.
                // `DoEvents` then lets the tab switch paint first.
                btnOK.Enabled = false;
                btnOK.Visible = false;

                btnCancel.Enabled = false;
                btnCancel.Visible = false;

                this.SuccessfulCommandTotal = 0;
                this.FailedCommandTotal = 0;

                // show the log tab
                tabControl1.SelectedTab = tabPage2;
                Application.DoEvents();

                // get the command flags
                bool bIsInit = lvDownload.Items[0].Checked;
                bool bIsHardware = lvDownload.Items[1].Checked;
                bool bIsDownCards = lvDownload.Items[2].Checked;
                DownloadLogLevel logLevel = DownloadLogLevel.Summary;
                if(_detailedLog.Checked)
                  logLevel = DownloadLogLevel.Detailed;

                // A new log is created for each run and bound to the browser control that displays
                // it.
                _log = new DownloadLog(logLevel, downloadLogResults);

                if (_controllers != null)
                {
                    foreach (SCP scp in _controllers)
                    {
                        TelmeVan.AccessUI.SCP.DownloadPanel(scp.SiteId, scp.ChannelId, scp.SCP_ID, bIsInit, bIsHardware, bIsDownCards, _log);
                    }
                }
                else
                {
                    // Collections are matched by the full name of their runtime type; an unmatched
                    // type downloads nothing. A site collection passes -1 for all three ids.
                    if (ParentNode.IsCollection)
                    {
                        // Verify ParentNode.AccessCollectionLink property.
                        if (ParentNode.AccessCollectionLink == null) ParentNode.AccessCollectionLink = LinkNodeManager.CreateAccessCollection(ParentNode);

                        TelmeVan.Access.Common.AccessBOCollection collection = ParentNode.AccessCollectionLink;
                        switch (collection.GetType().ToString())
                        {
                            case "TelmeVan.AccessUI.SiteCollection":
                                TelmeVan.AccessUI.SCP.DownloadPanel(-1, -1, -1, bIsInit, bIsHardware, bIsDownCards, _log);
                                break;
                            case "TelmeVan.AccessUI.ChannelCollection":
                                TelmeVan.AccessUI.SCP.DownloadPanel(((TelmeVan.AccessUI.ChannelCollection)collection).SiteId, -1, -1, bIsInit, bIsHardware, bIsDownCards, _log);
                                break;
                            case "TelmeVan.AccessUI.SCPCollection":
                                TelmeVan.AccessUI.SCP.DownloadPanel(((TelmeVan.AccessUI.SCPCollection)collection).SITE_ID, ((TelmeVan.AccessUI.SCPCollection)collection).Channel_ID, -1, bIsInit, bIsHardware, bIsDownCards, _log);
                                break;
                        }
                    }
                    else
                    {
                        // Verify ParentNode.AccessObjectLink property.
                        if (ParentNode.AccessObjectLink == null) ParentNode.AccessObjectLink = LinkNodeManager.CreateAccessObject(ParentNode);

                        TelmeVan.Access.Common.AccessBO obj = ParentNode.AccessObjectLink;
                        // Single objects are matched by the node's `UiId` string rather than by
                        // the object's type, and the object is then cast to the matching class.
                        // Any other id downloads nothing.
                        switch (ParentNode.UiId)
                        {
                            case "TelmeVan.AccessUI.Site":
                                TelmeVan.AccessUI.SCP.DownloadPanel(((TelmeVan.AccessUI.Site)obj).SiteId, -1, -1, bIsInit, bIsHardware, bIsDownCards, _log);

                                break;
                            case "TelmeVan.AccessUI.Channel":
                                TelmeVan.AccessUI.SCP.DownloadPanel(((TelmeVan.AccessUI.Channel)obj).SiteId,
                                  ((TelmeVan.AccessUI.Channel)obj).ChannelId,
                                  -1, bIsInit, bIsHardware, bIsDownCards, _log);

                                break;
                            case "TelmeVan.AccessUI.SCP":
                                TelmeVan.AccessUI.SCP.DownloadPanel(((TelmeVan.AccessUI.SCP)obj).SiteId,
                                  ((TelmeVan.AccessUI.SCP)obj).ChannelId,
                                  ((TelmeVan.AccessUI.SCP)obj).SCP_ID,
                                  bIsInit, bIsHardware, bIsDownCards, _log);

                                break;
                        }
                    }
                }

                // OK stays disabled, so a second run needs the dialog reopened. Cancel comes back
                // relabelled "Close".
                btnOK.Enabled = false;
                btnCancel.Text = "Close";
                btnCancel.Enabled = true;
                btnCancel.Visible = true;

                // `UpdateLog` is called once, after all downloads have finished.
                _log.UpdateLog();
                tabControl1.Invalidate(true);
            }
            else
            {
                // message of being demo
                MessageBox.Show("You are currently in demo mode, downloading of panels is not allowed");
            }
		}
		private void btnCancel_Click(object sender, System.EventArgs e)
		{
            // Cancel? OK so close the dialog...
            Close();
		}

    /// <summary>
    /// `FilterIndex` is 1-based, so 2 preselects "RTF Files". The format comes from the last three
    /// characters of the name, case-insensitive: "log.Rtf" saves rich text and "log.txt" saves
    /// plain text.
    /// </summary>
    private void buttonSave_Click(object sender, EventArgs e)
    {
      FileDialog openFileDialog1 = new SaveFileDialog();

      openFileDialog1.FileName = "Download.rtf";
      openFileDialog1.Filter = "Text Files|*.txt|RTF Files|*.rtf|All Files|*.*";
      openFileDialog1.DefaultExt = "*.rtf";
      openFileDialog1.FilterIndex = 2;
      openFileDialog1.Title = "Save Download Log";

      // Open the file dialog to retrieve the filename to save to
      if (openFileDialog1.ShowDialog() == DialogResult.OK && openFileDialog1.FileName.Length > 0)
      {
        // When the browser has a loaded body, its plain inner text replaces the buffer's contents,
        // so any formatting written earlier by the Write* helpers is lost before saving.
        if (downloadLogResults.Document != null && downloadLogResults.Document.Body != null)
          _rtxtDownloadLog.Text = downloadLogResults.Document.Body.InnerText;
        if (openFileDialog1.FileName.Substring(openFileDialog1.FileName.Length - 3, 3).ToUpper() == "RTF")
        {
          _rtxtDownloadLog.SaveFile(openFileDialog1.FileName, RichTextBoxStreamType.RichText);
        }
        else
        {
          _rtxtDownloadLog.SaveFile(openFileDialog1.FileName, RichTextBoxStreamType.PlainText);
        }
      }
    }

		/// <summary>
		/// Skipped in design mode, where `_MasterImageList` is never set; at run time `lblImage`
		/// shows the `RIBBON` image from the supplied list.
		/// </summary>
		private void DownloadDialog_Load(object sender, System.EventArgs e)
		{
			if(!this.DesignMode)
			{
				lblImage.ImageList = _MasterImageList;
				lblImage.ImageIndex = (int)OFFLINE_IMAGES.RIBBON;

			}
		}

    /// <summary>
    /// Attached only to `_summaryLog`, but both radio buttons share `tabPage2`, so checking either
    /// one unchecks `_summaryLog` or rechecks it, and this fires. The level is read from
    /// `_detailedLog` and pushed to the log only when a log exists and the level differs.
    /// </summary>
    private void _summaryLog_CheckedChanged(object sender, EventArgs e)
    {
      DownloadLogLevel currentLog = DownloadLogLevel.Summary;
      if (_detailedLog.Checked)
        currentLog = DownloadLogLevel.Detailed;

      if (_log != null && currentLog != _log.LogLevel)
        _log.LogLevel = currentLog;
    }

	}
}

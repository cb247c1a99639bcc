/*
 * Shows the archive files the WCF service lists in a WinForms dialog and returns the name of the
 * one chosen. On OK or double-click it makes sure the file is in the Archive folder under the
 * common data path, downloading it if absent. It then reports DialogResult.OK, with the name in
 * TxMaintFile. Import validates one XML file, refuses a name already in the list, imports it and
 * reloads the list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.BusinessObject.File;
using TelmeVan.BusinessObject.TxMain;
using TelmeVan.Common;
using TelmeVan.Common.DataContracts;
using TelmeVan.Common.FileDownload;
using TelmeVan.WcfClient;
using Application = System.Windows.Forms.Application;
using File = System.IO.File;


namespace TelmeVan.AccessUI.OtherDialogs
{
  public class TxMaintFileSelection : Form
  {
    private IContainer components;
    /// <summary>
    /// Holds the file name only; the local copy lives in the Archive folder under CommonDataPath.
    /// </summary>
    public string TxMaintFile;
    private Label _labelTxMaintMessage;
    private Button _buttonCancel;
    private Button _buttonOK;
    private ListBox _listBoxTxMaint;
    private Button _btnImport;

    public TxMaintFileSelection()
    {
      InitializeComponent();
    }

    private void TxMaintFileSelection_Load(object sender, EventArgs e)
    {
      EnumerateArchives();
    }

    private void EnumerateArchives()
    {
      _listBoxTxMaint.Items.Clear();
      // Each listing opens its own service client, closed in finally even when the call throws.
      WcfCache svc = new WcfCache();
      try
      {
        List<IDFileInfo> fileinfos = svc.Files(IDFileType.Archive);
        foreach (var info in fileinfos)
        {
          _listBoxTxMaint.Items.Add(info.Filename);
        }
      }
      finally
      {
        svc.Close();
      }

    }

    private void _buttonOK_Click(object sender, EventArgs e)
    {
      // With nothing selected the click is ignored and the dialog stays open.
      if (_listBoxTxMaint.SelectedItem == null)
        return;
      RetreiveSelectedTxMaintFile();
      DialogResult = DialogResult.OK;
      Close();
    }

    private void _buttonCancel_Click(object sender, EventArgs e)
    {
      Close();
    }

    [Localizable(false)]
    private void RetreiveSelectedTxMaintFile()
    {
      var archivedir = AppContext.CommonDataPath + "\\Archive\\";
      var svc = new WcfCache();
      //the file may already exist locally if it was previously uploaded or downloaded
      bool needToDownload = false;
      TxMaintFile = _listBoxTxMaint.SelectedItem.ToString();
      // A new folder always needs the download; an existing local file of the same name is reused
      // without comparing contents.
      if (!Directory.Exists(archivedir))
      {
        Directory.CreateDirectory(archivedir);
        needToDownload = true;
      }
      else
      {
        if (!File.Exists(Path.Combine(archivedir, TxMaintFile)))
          needToDownload = true;
      }

      try
      {
        if (needToDownload)
        {
          var fileDlInfo = new DownloadFileInfo(TxMaintFile, Path.Combine(archivedir, TxMaintFile));
          // If this throws, the client is still closed and the caller never sets DialogResult, so
          // the dialog stays open.
          FileDownloader.Download(fileDlInfo, IDFileType.Archive, svc);
        }
      }
      finally
      {
        svc.Close();
      }
    }

    private void _listBoxTxMaint_MouseDoubleClick(object sender, MouseEventArgs e)
    {
      if (_listBoxTxMaint.SelectedItem == null)
        return;
      RetreiveSelectedTxMaintFile();
      DialogResult = DialogResult.OK;
      Close();
    }

    /// <summary>
    /// Compares case-insensitively by upper-casing both names, so "Log.XML" matches "log.xml".
    /// </summary>
    bool FileExists(string fileToCheck)
    {
      //we currently store the filename in the listbox, not the full path
      return _listBoxTxMaint.Items.Cast<object>().Any(item => item.ToString().ToUpper() == fileToCheck.ToUpper());
    }

    private void _btnImport_Click(object sender, EventArgs e)
    {
      try
      {
        using (var ofDlg = new OpenFileDialog
        {
          Title = ResUI.Select_Archive_File_To_Import,
          Filter = ResUI.PremiSys_1_x_Transaction_Log____xml____xml_All_Files__________,
          FilterIndex = 0,
          Multiselect = false,
          InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal),
          AutoUpgradeEnabled = true,
          CheckFileExists = true,
          CheckPathExists = true
        })
        {
          if (ofDlg.ShowDialog(this) == DialogResult.OK)
          {
            // Multiselect is off, so only the first name is used below.
            string[] fileNames = ofDlg.FileNames;
            TxMaint maint = new TxMaint();
            maint.ArchiveAndPurgePath = AppContext.CommonDataPath + @"\Archive\";

            Cursor = Cursors.WaitCursor;

            if (TxMaint.ValidateXmlFiles(fileNames, out var result))
            {
              System.Windows.Forms.Application.DoEvents();
              var fileName = new FileInfo(fileNames[0]).Name;

              // A name already listed is reported and skipped, not overwritten.
              if (FileExists(fileName))
              {
                MessageBox.Show(String.Format(ResUI.A_file_by_the_name_of__0__already_exists__this_item_will_be_ignored,fileName), ResUI.Duplicate_Filename, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
              }
              else

              if (TxMaint.ImportDeprecatedArchiveFile(fileNames[0]))
              {
                // Shown only when the import returns true; a false result gives no message.
                var message = ResUI.The_archive_file_have_been_converted_and_uploaded___Your_original_files_have_not_been_deleted__Please_verify_the_converted_archives_work_properly_by_opening_them_in_PremiSys___After_verification__you_may_safely_delete_your_original_file_;
                MessageBox.Show(message, ResUI.Complete, MessageBoxButtons.OK, MessageBoxIcon.Information);
                EnumerateArchives();
              }
            }
            else
              MessageBox.Show(result, ResUI.Validation_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
          }
        }
      }
      catch (Exception ex)
      {
        // Any failure in the import path lands here; finally then restores the cursor set to wait
        // above.
        MessageBox.Show(ex.Message, ResUI.Fatal_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
      finally
      {
        Cursor = Cursors.Default;
      }

    }

    protected override void Dispose(bool disposing)
    {
      if (disposing && components != null)
        components.Dispose();
      base.Dispose(disposing);
    }
    
    /// <summary>
    /// Lays out the controls and wires the Click, MouseDoubleClick and Load handlers.
    /// </summary>
    private void InitializeComponent()
    {
      _labelTxMaintMessage = new Label();
      _buttonCancel = new Button();
      _buttonOK = new Button();
      _listBoxTxMaint = new ListBox();
      _btnImport = new Button();
      SuspendLayout();
      _labelTxMaintMessage.AutoSize = true;
      _labelTxMaintMessage.Location = new Point(3, 11);
      _labelTxMaintMessage.Name = "_labelTxMaintMessage";
      _labelTxMaintMessage.Size = new Size(169, 13);
      _labelTxMaintMessage.TabIndex = 1;
      _labelTxMaintMessage.Text = "Select archived file to run a report:";
      _buttonCancel.Location = new Point(268, 281);
      _buttonCancel.Name = "_buttonCancel";
      _buttonCancel.Size = new Size(75, 23);
      _buttonCancel.TabIndex = 2;
      _buttonCancel.Text = "Cancel";
      _buttonCancel.UseVisualStyleBackColor = true;
      _buttonCancel.Click += new EventHandler(_buttonCancel_Click);
      _buttonOK.Location = new Point(180, 281);
      _buttonOK.Name = "_buttonOK";
      _buttonOK.Size = new Size(75, 23);
      _buttonOK.TabIndex = 3;
      _buttonOK.Text = "OK";
      _buttonOK.UseVisualStyleBackColor = true;
      _buttonOK.Click += new EventHandler(_buttonOK_Click);
      _listBoxTxMaint.Anchor = AnchorStyles.Left | AnchorStyles.Right;
      _listBoxTxMaint.FormattingEnabled = true;
      _listBoxTxMaint.Location = new Point(12, 36);
      _listBoxTxMaint.Name = "_listBoxTxMaint";
      _listBoxTxMaint.Size = new Size(327, 225);
      _listBoxTxMaint.TabIndex = 4;
      _listBoxTxMaint.MouseDoubleClick += new MouseEventHandler(_listBoxTxMaint_MouseDoubleClick);
      _btnImport.Location = new Point(12, 281);
      _btnImport.Name = "_btnImport";
      _btnImport.Size = new Size(75, 23);
      _btnImport.TabIndex = 5;
      _btnImport.Text = "Import";
      _btnImport.UseVisualStyleBackColor = true;
      _btnImport.Click += new EventHandler(_btnImport_Click);
      AutoScaleDimensions = new SizeF(6f, 13f);
      AutoScaleMode = AutoScaleMode.Font;
      ClientSize = new Size(351, 316);
      Controls.Add(_btnImport);
      Controls.Add(_listBoxTxMaint);
      Controls.Add(_buttonOK);
      Controls.Add(_buttonCancel);
      Controls.Add(_labelTxMaintMessage);
      FormBorderStyle = FormBorderStyle.FixedToolWindow;
      MaximizeBox = false;
      MinimizeBox = false;
      Name = "TxMaintFileSelection";
      ShowIcon = false;
      StartPosition = FormStartPosition.CenterParent;
      Text = "Transaction Archived File Selection";
      Load += new EventHandler(TxMaintFileSelection_Load);
      ResumeLayout(false);
      PerformLayout();
    }
  }
}

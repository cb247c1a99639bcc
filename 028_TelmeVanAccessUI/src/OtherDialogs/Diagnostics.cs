/*
 * A dialog that shows diagnostics for the lock behind a LinkNode, using one EngageDiagnostics
 * object as its data source. The constructor binds three grids and six text fields to that
 * object's properties. The data is loaded when the form is first shown and again on each Refresh,
 * and then the grid columns are resized. Export writes the object to a chosen file. All three
 * grids share one context menu and one key handler, which provide copy and select-all.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using TelmeVan;
using TelmeVan.Access.Common;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI.OtherDialogs
{
    [Localizable(false)]
    public class Diagnostics : Form
    {
        /// <summary>
        /// Every binding set in the constructor reads from this instance, so calling Load on it is
        /// what changes the displayed data.
        /// </summary>
        private readonly EngageDiagnostics _engageDiagnostics;
        private IContainer components;
        private TabControl _tabControlDiagnostics;
        private TabPage tabPageSummary;
        private TabPage tabPageTransactions;
        private TabPage tabPageAudits;
        private TabPage tabPageJSON;
        private Button buttonCancel;
        private Button buttonSave;
        private Label lPropertiesHeader;
        private Label lDbHeader;
        private TextBox textBoxPropertiesJsonDate;
        private RichTextBox richTextBoxPropertiesJson;
        private TextBox textBoxDbJsonDate;
        private RichTextBox richTextBoxDbJson;
        private TextBox textBoxConfigJsonDate;
        private RichTextBox richTextBoxConfigJson;
        private DataGridView dgvSummary;
        private DataGridView dgvTransations;
        private ContextMenuStrip contextMenuStrip1;
        private ToolStripMenuItem copyToolStripMenuItem;
        private ToolStripMenuItem copyWithHeadersToolStripMenuItem;
        private DataGridView dgvAudits;
        private Panel pnlJsonDb;
        private Panel pnlJsonProperties;
        private Panel pnlJsonConfig;
        private Label lConfigHeader;
        private Panel pnlButtons;
        private ToolStripMenuItem selectAllToolStripMenuItem;
        private TableLayoutPanel _tableLayoutJson;
        private Button buttonRefresh;

        public Diagnostics(LinkNode linkNode)
        {
            InitializeComponent();

            // The cast throws if AccessObjectLink is not an EngageLock, before any binding is
            // made.
            this._engageDiagnostics = new EngageDiagnostics((EngageLock)linkNode.AccessObjectLink, false);

            this.Text = ((EngageLock)linkNode.AccessObjectLink).Name + " Diagnostics";

            // Property names are given as strings, so a misspelled or renamed property fails only
            // at run time.
            this.dgvSummary.DataBindings.Add("DataSource", this._engageDiagnostics, "SummaryDataTable");
            this.dgvTransations.DataBindings.Add("DataSource", this._engageDiagnostics, "TransactionsDataTable");
            this.dgvAudits.DataBindings.Add("DataSource", this._engageDiagnostics, "AuditsDataTable");


            this.richTextBoxConfigJson.DataBindings.Add("Text", this._engageDiagnostics, "ConfigJson");
            this.textBoxConfigJsonDate.DataBindings.Add("Text", this._engageDiagnostics, "ConfigJsonDate");
            this.richTextBoxDbJson.DataBindings.Add("Text", this._engageDiagnostics, "DbJson");
            this.textBoxDbJsonDate.DataBindings.Add("Text", this._engageDiagnostics, "DbJsonDate");
            this.richTextBoxPropertiesJson.DataBindings.Add("Text", this._engageDiagnostics, "PropertiesJson");
            this.textBoxPropertiesJsonDate.DataBindings.Add("Text", this._engageDiagnostics, "PropertiesJsonDate");
        }


        protected override void OnShown(EventArgs eventArgs)
        {
            base.OnShown(eventArgs);
            // Pumps pending messages so the form can paint before the synchronous load below
            // blocks the UI thread.
            Application.DoEvents();
            this.RefreshEngageDiagnostics();
        }

        /// <summary>
        /// Runs the load on the UI thread, then resizes the columns so their widths fit the newly
        /// loaded rows.
        /// </summary>
        private void RefreshEngageDiagnostics()
        {
            this.Cursor = Cursors.WaitCursor;
            this._engageDiagnostics.Load();
            this.AutoResizeColumns();
            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// DisplayedCells sizes each column to the rows on screen only, so rows scrolled into view
        /// later can be wider.
        /// </summary>
        private void AutoResizeColumns(DataGridViewAutoSizeColumnsMode mode = DataGridViewAutoSizeColumnsMode.DisplayedCells)
        {
            this.dgvSummary.AutoResizeColumns(mode);
            this.dgvTransations.AutoResizeColumns(mode);
            this.dgvAudits.AutoResizeColumns(mode);
        }

        /// <summary>
        /// Resizes again on each tab switch, so a grid sized while hidden is measured once it is
        /// displayed.
        /// </summary>
        private void _tabControlDiagnostics_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.AutoResizeColumns();
        }

        private void buttonRefresh_Click(object sender, EventArgs e)
        {
            this.RefreshEngageDiagnostics();
        }

        private void buttonSave_Click(object sender, EventArgs e)
        {
            // The using block disposes the dialog. AddExtension appends .IDENG when the typed name
            // has no extension.
            using (SaveFileDialog saveFileDialog =
                new SaveFileDialog
                {
                    FileName = _engageDiagnostics.DefaultFileName,
                    DefaultExt = "IDENG",
                    Title = "Save ENGAGE Diagnostics",
                    AddExtension = true,
                    AutoUpgradeEnabled = true,
                    Filter = "TelmeVan ENGAGE Diagnostics (*.IDENG)|*.IDENG",
                    FilterIndex = 0,
                    InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal),
                })
            {
                // Cancelling the dialog skips the save, and nothing is written.
                if (saveFileDialog.ShowDialog() == DialogResult.OK)
                {
                    this._engageDiagnostics.Save(saveFileDialog.FileName);
                }
            }
        }

        private void buttonCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void copyToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // SourceControl is the grid whose right-click opened the shared menu. Any other source
            // returns without action.
            var grid = this.contextMenuStrip1.SourceControl as DataGridView;
            if (grid == null)
            {
                return;
            }

            // The flag is true only for the "Copy With Headers" item below.
            grid.CopyToClipboard(false);
        }

        private void copyWithHeadersToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var grid = this.contextMenuStrip1.SourceControl as DataGridView;
            if (grid == null)
            {
                return;
            }

            grid.CopyToClipboard(true);
        }

        /// <summary>
        /// Attached to KeyUp on all three grids. Ctrl+C copies without headers and Ctrl+A selects
        /// all rows. Other keys are ignored.
        /// </summary>
        private void DataGridKeyUpHandler(object sender, KeyEventArgs e)
        {
            var grid = sender as DataGridView;
            if (grid == null)
            {
                return;
            }

            if (e.Control)
            {
                if (e.KeyCode == Keys.C)
                {
                    grid.CopyToClipboard(false);
                }
                else if (e.KeyCode == Keys.A)
                {
                    grid.SelectAll();
                }
            }
        }

        /// <summary>
        /// Uses the same source-grid lookup as the copy items, so it selects rows in whichever grid
        /// opened the menu.
        /// </summary>
        private void SelectAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var grid = this.contextMenuStrip1.SourceControl as DataGridView;
            if (grid == null)
            {
                return;
            }

            grid.SelectAll();
        }

        /// <summary>
        /// components owns the context menu, so disposing it here releases the menu along with the
        /// form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. On the JSON tab, columns are set by the cell indexes, not the order of
        /// adding: Config is in column 0, Db in 1 and Properties in 2. CancelButton maps Escape to
        /// the Close button.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            this._tabControlDiagnostics = new TabControl();
            this.tabPageSummary = new TabPage();
            this.dgvSummary = new DataGridView();
            this.contextMenuStrip1 = new ContextMenuStrip(this.components);
            this.copyToolStripMenuItem = new ToolStripMenuItem();
            this.copyWithHeadersToolStripMenuItem = new ToolStripMenuItem();
            this.selectAllToolStripMenuItem = new ToolStripMenuItem();
            this.tabPageTransactions = new TabPage();
            this.dgvTransations = new DataGridView();
            this.tabPageAudits = new TabPage();
            this.dgvAudits = new DataGridView();
            this.tabPageJSON = new TabPage();
            this._tableLayoutJson = new TableLayoutPanel();
            this.pnlJsonDb = new Panel();
            this.richTextBoxDbJson = new RichTextBox();
            this.textBoxDbJsonDate = new TextBox();
            this.lDbHeader = new Label();
            this.pnlJsonConfig = new Panel();
            this.richTextBoxConfigJson = new RichTextBox();
            this.textBoxConfigJsonDate = new TextBox();
            this.lConfigHeader = new Label();
            this.pnlJsonProperties = new Panel();
            this.richTextBoxPropertiesJson = new RichTextBox();
            this.textBoxPropertiesJsonDate = new TextBox();
            this.lPropertiesHeader = new Label();
            this.buttonCancel = new Button();
            this.buttonSave = new Button();
            this.pnlButtons = new Panel();
            this.buttonRefresh = new Button();
            this._tabControlDiagnostics.SuspendLayout();
            this.tabPageSummary.SuspendLayout();
            ((ISupportInitialize)this.dgvSummary).BeginInit();
            this.contextMenuStrip1.SuspendLayout();
            this.tabPageTransactions.SuspendLayout();
            ((ISupportInitialize)this.dgvTransations).BeginInit();
            this.tabPageAudits.SuspendLayout();
            ((ISupportInitialize)this.dgvAudits).BeginInit();
            this.tabPageJSON.SuspendLayout();
            this._tableLayoutJson.SuspendLayout();
            this.pnlJsonDb.SuspendLayout();
            this.pnlJsonConfig.SuspendLayout();
            this.pnlJsonProperties.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // _tabControlDiagnostics
            // 
            this._tabControlDiagnostics.Controls.Add(this.tabPageSummary);
            this._tabControlDiagnostics.Controls.Add(this.tabPageTransactions);
            this._tabControlDiagnostics.Controls.Add(this.tabPageAudits);
            this._tabControlDiagnostics.Controls.Add(this.tabPageJSON);
            this._tabControlDiagnostics.Dock = DockStyle.Fill;
            this._tabControlDiagnostics.Location = new Point(8, 8);
            this._tabControlDiagnostics.Name = "_tabControlDiagnostics";
            this._tabControlDiagnostics.SelectedIndex = 0;
            this._tabControlDiagnostics.Size = new Size(868, 564);
            this._tabControlDiagnostics.TabIndex = 0;
            this._tabControlDiagnostics.SelectedIndexChanged += new EventHandler(this._tabControlDiagnostics_SelectedIndexChanged);
            // 
            // tabPageSummary
            // 
            this.tabPageSummary.Controls.Add(this.dgvSummary);
            this.tabPageSummary.Location = new Point(4, 22);
            this.tabPageSummary.Name = "tabPageSummary";
            this.tabPageSummary.Padding = new Padding(8);
            this.tabPageSummary.Size = new Size(860, 538);
            this.tabPageSummary.TabIndex = 0;
            this.tabPageSummary.Text = "Summary";
            this.tabPageSummary.UseVisualStyleBackColor = true;
            // 
            // dgvSummary
            // 
            this.dgvSummary.AllowUserToAddRows = false;
            this.dgvSummary.AllowUserToDeleteRows = false;
            this.dgvSummary.AllowUserToResizeRows = false;
            this.dgvSummary.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvSummary.ContextMenuStrip = this.contextMenuStrip1;
            this.dgvSummary.Dock = DockStyle.Fill;
            this.dgvSummary.EditMode = DataGridViewEditMode.EditProgrammatically;
            this.dgvSummary.Location = new Point(8, 8);
            this.dgvSummary.Name = "dgvSummary";
            this.dgvSummary.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.dgvSummary.Size = new Size(844, 522);
            this.dgvSummary.TabIndex = 0;
            this.dgvSummary.KeyUp += new KeyEventHandler(this.DataGridKeyUpHandler);
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new ToolStripItem[]
            {
                this.copyToolStripMenuItem,
                this.copyWithHeadersToolStripMenuItem,
                this.selectAllToolStripMenuItem
            });
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new Size(177, 70);
            // 
            // copyToolStripMenuItem
            // 
            this.copyToolStripMenuItem.Name = "copyToolStripMenuItem";
            this.copyToolStripMenuItem.Size = new Size(176, 22);
            this.copyToolStripMenuItem.Text = "Copy";
            this.copyToolStripMenuItem.Click += new EventHandler(this.copyToolStripMenuItem_Click);
            // 
            // copyWithHeadersToolStripMenuItem
            // 
            this.copyWithHeadersToolStripMenuItem.Name = "copyWithHeadersToolStripMenuItem";
            this.copyWithHeadersToolStripMenuItem.Size = new Size(176, 22);
            this.copyWithHeadersToolStripMenuItem.Text = "Copy With Headers";
            this.copyWithHeadersToolStripMenuItem.Click += new EventHandler(this.copyWithHeadersToolStripMenuItem_Click);
            // 
            // selectAllToolStripMenuItem
            // 
            this.selectAllToolStripMenuItem.Name = "selectAllToolStripMenuItem";
            this.selectAllToolStripMenuItem.Size = new Size(176, 22);
            this.selectAllToolStripMenuItem.Text = "Select All";
            this.selectAllToolStripMenuItem.Click += new EventHandler(this.SelectAllToolStripMenuItem_Click);
            // 
            // tabPageTransactions
            // 
            this.tabPageTransactions.Controls.Add(this.dgvTransations);
            this.tabPageTransactions.Location = new Point(4, 22);
            this.tabPageTransactions.Name = "tabPageTransactions";
            this.tabPageTransactions.Padding = new Padding(8);
            this.tabPageTransactions.Size = new Size(860, 538);
            this.tabPageTransactions.TabIndex = 1;
            this.tabPageTransactions.Text = "Transactions";
            this.tabPageTransactions.UseVisualStyleBackColor = true;
            // 
            // dgvTransations
            // 
            this.dgvTransations.AllowUserToAddRows = false;
            this.dgvTransations.AllowUserToDeleteRows = false;
            this.dgvTransations.AllowUserToResizeRows = false;
            this.dgvTransations.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvTransations.ContextMenuStrip = this.contextMenuStrip1;
            this.dgvTransations.Dock = DockStyle.Fill;
            this.dgvTransations.EditMode = DataGridViewEditMode.EditProgrammatically;
            this.dgvTransations.Location = new Point(8, 8);
            this.dgvTransations.Name = "dgvTransations";
            this.dgvTransations.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.dgvTransations.Size = new Size(844, 522);
            this.dgvTransations.TabIndex = 0;
            this.dgvTransations.KeyUp += new KeyEventHandler(this.DataGridKeyUpHandler);
            // 
            // tabPageAudits
            // 
            this.tabPageAudits.Controls.Add(this.dgvAudits);
            this.tabPageAudits.Location = new Point(4, 22);
            this.tabPageAudits.Name = "tabPageAudits";
            this.tabPageAudits.Padding = new Padding(8);
            this.tabPageAudits.Size = new Size(860, 538);
            this.tabPageAudits.TabIndex = 2;
            this.tabPageAudits.Text = "Audits";
            this.tabPageAudits.UseVisualStyleBackColor = true;
            // 
            // dgvAudits
            // 
            this.dgvAudits.AllowUserToAddRows = false;
            this.dgvAudits.AllowUserToDeleteRows = false;
            this.dgvAudits.AllowUserToResizeRows = false;
            this.dgvAudits.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvAudits.ContextMenuStrip = this.contextMenuStrip1;
            this.dgvAudits.Dock = DockStyle.Fill;
            this.dgvAudits.EditMode = DataGridViewEditMode.EditProgrammatically;
            this.dgvAudits.Location = new Point(8, 8);
            this.dgvAudits.Name = "dgvAudits";
            this.dgvAudits.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.dgvAudits.Size = new Size(844, 522);
            this.dgvAudits.TabIndex = 0;
            this.dgvAudits.KeyUp += new KeyEventHandler(this.DataGridKeyUpHandler);
            // 
            // tabPageJSON
            // 
            this.tabPageJSON.Controls.Add(this._tableLayoutJson);
            this.tabPageJSON.Location = new Point(4, 22);
            this.tabPageJSON.Name = "tabPageJSON";
            this.tabPageJSON.Padding = new Padding(8);
            this.tabPageJSON.Size = new Size(860, 538);
            this.tabPageJSON.TabIndex = 3;
            this.tabPageJSON.Text = "JSON";
            this.tabPageJSON.UseVisualStyleBackColor = true;
            // 
            // _tableLayoutJson
            // 
            this._tableLayoutJson.ColumnCount = 3;
            this._tableLayoutJson.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 33.33333F));
            this._tableLayoutJson.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 33.33333F));
            this._tableLayoutJson.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 33.33333F));
            this._tableLayoutJson.Controls.Add(this.pnlJsonDb, 1, 0);
            this._tableLayoutJson.Controls.Add(this.pnlJsonConfig, 0, 0);
            this._tableLayoutJson.Controls.Add(this.pnlJsonProperties, 2, 0);
            this._tableLayoutJson.Dock = DockStyle.Fill;
            this._tableLayoutJson.Location = new Point(8, 8);
            this._tableLayoutJson.Margin = new Padding(0);
            this._tableLayoutJson.Name = "_tableLayoutJson";
            this._tableLayoutJson.RowCount = 1;
            this._tableLayoutJson.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            this._tableLayoutJson.Size = new Size(844, 522);
            this._tableLayoutJson.TabIndex = 10;
            // 
            // pnlJsonDb
            // 
            this.pnlJsonDb.Controls.Add(this.richTextBoxDbJson);
            this.pnlJsonDb.Controls.Add(this.textBoxDbJsonDate);
            this.pnlJsonDb.Controls.Add(this.lDbHeader);
            this.pnlJsonDb.Dock = DockStyle.Fill;
            this.pnlJsonDb.Location = new Point(284, 3);
            this.pnlJsonDb.Name = "pnlJsonDb";
            this.pnlJsonDb.Padding = new Padding(8);
            this.pnlJsonDb.Size = new Size(275, 516);
            this.pnlJsonDb.TabIndex = 14;
            // 
            // richTextBoxDbJson
            // 
            this.richTextBoxDbJson.Dock = DockStyle.Fill;
            this.richTextBoxDbJson.Location = new Point(8, 41);
            this.richTextBoxDbJson.Name = "richTextBoxDbJson";
            this.richTextBoxDbJson.ReadOnly = true;
            this.richTextBoxDbJson.Size = new Size(259, 467);
            this.richTextBoxDbJson.TabIndex = 8;
            this.richTextBoxDbJson.Text = "";
            // 
            // textBoxDbJsonDate
            // 
            this.textBoxDbJsonDate.Dock = DockStyle.Top;
            this.textBoxDbJsonDate.Location = new Point(8, 21);
            this.textBoxDbJsonDate.Multiline = true;
            this.textBoxDbJsonDate.Name = "textBoxDbJsonDate";
            this.textBoxDbJsonDate.ReadOnly = true;
            this.textBoxDbJsonDate.Size = new Size(259, 20);
            this.textBoxDbJsonDate.TabIndex = 9;
            // 
            // lDbHeader
            // 
            this.lDbHeader.Dock = DockStyle.Top;
            this.lDbHeader.Location = new Point(8, 8);
            this.lDbHeader.Name = "lDbHeader";
            this.lDbHeader.Size = new Size(259, 13);
            this.lDbHeader.TabIndex = 2;
            this.lDbHeader.Text = "Db";
            this.lDbHeader.TextAlign = ContentAlignment.TopCenter;
            // 
            // pnlJsonConfig
            // 
            this.pnlJsonConfig.Controls.Add(this.richTextBoxConfigJson);
            this.pnlJsonConfig.Controls.Add(this.textBoxConfigJsonDate);
            this.pnlJsonConfig.Controls.Add(this.lConfigHeader);
            this.pnlJsonConfig.Dock = DockStyle.Fill;
            this.pnlJsonConfig.Location = new Point(3, 3);
            this.pnlJsonConfig.Name = "pnlJsonConfig";
            this.pnlJsonConfig.Padding = new Padding(8);
            this.pnlJsonConfig.Size = new Size(275, 516);
            this.pnlJsonConfig.TabIndex = 13;
            // 
            // richTextBoxConfigJson
            // 
            this.richTextBoxConfigJson.Dock = DockStyle.Fill;
            this.richTextBoxConfigJson.Location = new Point(8, 41);
            this.richTextBoxConfigJson.Name = "richTextBoxConfigJson";
            this.richTextBoxConfigJson.ReadOnly = true;
            this.richTextBoxConfigJson.Size = new Size(259, 467);
            this.richTextBoxConfigJson.TabIndex = 6;
            this.richTextBoxConfigJson.Text = "";
            // 
            // textBoxConfigJsonDate
            // 
            this.textBoxConfigJsonDate.Dock = DockStyle.Top;
            this.textBoxConfigJsonDate.Location = new Point(8, 21);
            this.textBoxConfigJsonDate.Margin = new Padding(8);
            this.textBoxConfigJsonDate.Multiline = true;
            this.textBoxConfigJsonDate.Name = "textBoxConfigJsonDate";
            this.textBoxConfigJsonDate.ReadOnly = true;
            this.textBoxConfigJsonDate.Size = new Size(259, 20);
            this.textBoxConfigJsonDate.TabIndex = 7;
            this.textBoxConfigJsonDate.TextAlign = HorizontalAlignment.Center;
            // 
            // lConfigHeader
            // 
            this.lConfigHeader.Dock = DockStyle.Top;
            this.lConfigHeader.Location = new Point(8, 8);
            this.lConfigHeader.Margin = new Padding(8);
            this.lConfigHeader.Name = "lConfigHeader";
            this.lConfigHeader.Size = new Size(259, 13);
            this.lConfigHeader.TabIndex = 1;
            this.lConfigHeader.Text = "Config";
            this.lConfigHeader.TextAlign = ContentAlignment.TopCenter;
            // 
            // pnlJsonProperties
            // 
            this.pnlJsonProperties.Controls.Add(this.richTextBoxPropertiesJson);
            this.pnlJsonProperties.Controls.Add(this.textBoxPropertiesJsonDate);
            this.pnlJsonProperties.Controls.Add(this.lPropertiesHeader);
            this.pnlJsonProperties.Dock = DockStyle.Fill;
            this.pnlJsonProperties.Location = new Point(565, 3);
            this.pnlJsonProperties.Name = "pnlJsonProperties";
            this.pnlJsonProperties.Padding = new Padding(8);
            this.pnlJsonProperties.Size = new Size(276, 516);
            this.pnlJsonProperties.TabIndex = 15;
            // 
            // richTextBoxPropertiesJson
            // 
            this.richTextBoxPropertiesJson.Dock = DockStyle.Fill;
            this.richTextBoxPropertiesJson.Location = new Point(8, 41);
            this.richTextBoxPropertiesJson.Name = "richTextBoxPropertiesJson";
            this.richTextBoxPropertiesJson.ReadOnly = true;
            this.richTextBoxPropertiesJson.Size = new Size(260, 467);
            this.richTextBoxPropertiesJson.TabIndex = 10;
            this.richTextBoxPropertiesJson.Text = "";
            // 
            // textBoxPropertiesJsonDate
            // 
            this.textBoxPropertiesJsonDate.Dock = DockStyle.Top;
            this.textBoxPropertiesJsonDate.Location = new Point(8, 21);
            this.textBoxPropertiesJsonDate.Multiline = true;
            this.textBoxPropertiesJsonDate.Name = "textBoxPropertiesJsonDate";
            this.textBoxPropertiesJsonDate.ReadOnly = true;
            this.textBoxPropertiesJsonDate.Size = new Size(260, 20);
            this.textBoxPropertiesJsonDate.TabIndex = 11;
            // 
            // lPropertiesHeader
            // 
            this.lPropertiesHeader.Dock = DockStyle.Top;
            this.lPropertiesHeader.Location = new Point(8, 8);
            this.lPropertiesHeader.Name = "lPropertiesHeader";
            this.lPropertiesHeader.Size = new Size(260, 13);
            this.lPropertiesHeader.TabIndex = 4;
            this.lPropertiesHeader.Text = "Properties";
            this.lPropertiesHeader.TextAlign = ContentAlignment.TopCenter;
            // 
            // buttonCancel
            // 
            this.buttonCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.buttonCancel.DialogResult = DialogResult.Cancel;
            this.buttonCancel.Location = new Point(789, 5);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new Size(75, 23);
            this.buttonCancel.TabIndex = 1;
            this.buttonCancel.Text = "Close";
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new EventHandler(this.buttonCancel_Click);
            // 
            // buttonSave
            // 
            this.buttonSave.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.buttonSave.Location = new Point(708, 5);
            this.buttonSave.Name = "buttonSave";
            this.buttonSave.Size = new Size(75, 23);
            this.buttonSave.TabIndex = 2;
            this.buttonSave.Text = "Export";
            this.buttonSave.UseVisualStyleBackColor = true;
            this.buttonSave.Click += new EventHandler(this.buttonSave_Click);
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.buttonRefresh);
            this.pnlButtons.Controls.Add(this.buttonCancel);
            this.pnlButtons.Controls.Add(this.buttonSave);
            this.pnlButtons.Dock = DockStyle.Bottom;
            this.pnlButtons.Location = new Point(8, 572);
            this.pnlButtons.Name = "pnlButtons";
            this.pnlButtons.Padding = new Padding(8);
            this.pnlButtons.Size = new Size(868, 31);
            this.pnlButtons.TabIndex = 3;
            // 
            // buttonRefresh
            // 
            this.buttonRefresh.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.buttonRefresh.Location = new Point(627, 5);
            this.buttonRefresh.Name = "buttonRefresh";
            this.buttonRefresh.Size = new Size(75, 23);
            this.buttonRefresh.TabIndex = 3;
            this.buttonRefresh.Text = "Refresh";
            this.buttonRefresh.UseVisualStyleBackColor = true;
            this.buttonRefresh.Click += new EventHandler(this.buttonRefresh_Click);
            // 
            // Diagnostics
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.ClientSize = new Size(884, 611);
            this.Controls.Add(this._tabControlDiagnostics);
            this.Controls.Add(this.pnlButtons);
            this.Name = "Diagnostics";
            this.Padding = new Padding(8);
            this.Text = "Diagnostics";
            this._tabControlDiagnostics.ResumeLayout(false);
            this.tabPageSummary.ResumeLayout(false);
            ((ISupportInitialize)this.dgvSummary).EndInit();
            this.contextMenuStrip1.ResumeLayout(false);
            this.tabPageTransactions.ResumeLayout(false);
            ((ISupportInitialize)this.dgvTransations).EndInit();
            this.tabPageAudits.ResumeLayout(false);
            ((ISupportInitialize)this.dgvAudits).EndInit();
            this.tabPageJSON.ResumeLayout(false);
            this._tableLayoutJson.ResumeLayout(false);
            this.pnlJsonDb.ResumeLayout(false);
            this.pnlJsonDb.PerformLayout();
            this.pnlJsonConfig.ResumeLayout(false);
            this.pnlJsonConfig.PerformLayout();
            this.pnlJsonProperties.ResumeLayout(false);
            this.pnlJsonProperties.PerformLayout();
            this.pnlButtons.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}

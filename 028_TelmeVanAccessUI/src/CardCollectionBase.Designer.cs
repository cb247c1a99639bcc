namespace TelmeVan.AccessUI
{
	partial class CardCollectionBase
	{
		private System.ComponentModel.IContainer components;
		protected System.Windows.Forms.ColumnHeader _ColumnHeaderCardNumber;
		protected System.Windows.Forms.ColumnHeader _ColumnHeaderActivationDate;
		protected System.Windows.Forms.ColumnHeader _ColumnHeaderDeactivationDate;
		protected System.Windows.Forms.ListView _ListViewCards;
		private System.Windows.Forms.HelpProvider helpProvider1;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CardCollectionBase));
			this._ListViewCards = new System.Windows.Forms.ListView();
			this._ColumnHeaderCardNumber = new System.Windows.Forms.ColumnHeader();
			this._ColumnHeaderActivationDate = new System.Windows.Forms.ColumnHeader();
			this._ColumnHeaderDeactivationDate = new System.Windows.Forms.ColumnHeader();
			this.helpProvider1 = new System.Windows.Forms.HelpProvider();
			this.SuspendLayout();
			// 
			// _ListViewCards
			// 
			this._ListViewCards.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
				this._ColumnHeaderCardNumber,
				this._ColumnHeaderActivationDate,
				this._ColumnHeaderDeactivationDate});
			this._ListViewCards.FullRowSelect = true;
			this.helpProvider1.SetHelpKeyword(this._ListViewCards, resources.GetString("_ListViewCards.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this._ListViewCards, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ListViewCards.HelpNavigator"))));
			this._ListViewCards.HideSelection = false;
			resources.ApplyResources(this._ListViewCards, "_ListViewCards");
			this._ListViewCards.MultiSelect = false;
			this._ListViewCards.Name = "_ListViewCards";
			this.helpProvider1.SetShowHelp(this._ListViewCards, ((bool)(resources.GetObject("_ListViewCards.ShowHelp"))));
			this._ListViewCards.UseCompatibleStateImageBehavior = false;
			this._ListViewCards.View = System.Windows.Forms.View.Details;
			this._ListViewCards.DoubleClick += new System.EventHandler(this._ListViewCards_DoubleClick);
			// 
			// _ColumnHeaderCardNumber
			// 
			resources.ApplyResources(this._ColumnHeaderCardNumber, "_ColumnHeaderCardNumber");
			// 
			// _ColumnHeaderActivationDate
			// 
			resources.ApplyResources(this._ColumnHeaderActivationDate, "_ColumnHeaderActivationDate");
			// 
			// _ColumnHeaderDeactivationDate
			// 
			resources.ApplyResources(this._ColumnHeaderDeactivationDate, "_ColumnHeaderDeactivationDate");
			// 
			// CardCollectionBase
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this._ListViewCards);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
			this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
			this.Name = "CardCollectionBase";
			this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
			this.ResumeLayout(false);
		}

		#endregion
	}
}

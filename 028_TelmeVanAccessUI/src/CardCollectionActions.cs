/*
 * Dialog built on the base card list: the user either picks one card, returned through Card, or
 * chooses the global link, which returns no card. Both paths close the form with DialogResult.OK,
 * and double-clicking the list acts like the select link.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace TelmeVan.AccessUI
{
	public class CardCollectionActions : TelmeVan.AccessUI.CardCollectionBase
	{
		/// <summary>
		/// Null both after a cancel and after the global choice, so callers must check DialogResult
		/// to tell them apart.
		/// </summary>
		private TelmeVan.AccessUI.Objects.Card _card = null;

		public TelmeVan.AccessUI.Objects.Card Card
		{
			get
			{
				return this._card;
			}
		}

		private IContainer components;

		private LinkLabel _LinkLabelSelectCard;

		private LinkLabel _LinkLabelGlobalOverride;

		public CardCollectionActions()
		{
			this.InitializeComponent();
		}

		[Localizable(false)]
		public CardCollectionActions(long cardholderId, ImageList imageList, string dispName) : base(cardholderId, imageList, dispName)
		{
			this.InitializeComponent();
			// Runs after InitializeComponent, so the name follows whatever title the resources
			// set.
			base.Text = base.Text + " - " + dispName;
		}

		protected override void HandleDoubleClickEvent()
		{
			// The handler ignores its arguments, so nulls are acceptable.
			this._LinkLabelSelectCard_LinkClicked(null, null);
		}

		private void _LinkLabelGlobal_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			this._card = null;
			base.DialogResult = DialogResult.OK;
			base.Close();
		}

		private void _LinkLabelSelectCard_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			// With zero or several items selected nothing happens and the dialog stays open.
			if (base._ListViewCards.SelectedItems.Count == 1)
			{
				// Each list item's Tag holds its index into the base card collection.
				int index = Convert.ToInt32(base._ListViewCards.SelectedItems[0].Tag);
				this._card = base._cardCollection[index];
				base.DialogResult = DialogResult.OK;
				base.Close();
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(CardCollectionActions));
			this._LinkLabelSelectCard = new LinkLabel();
			this._LinkLabelGlobalOverride = new LinkLabel();
			base.SuspendLayout();
			resources.ApplyResources(this._LinkLabelSelectCard, "_LinkLabelSelectCard");
			this._LinkLabelSelectCard.Name = "_LinkLabelSelectCard";
			this._LinkLabelSelectCard.TabStop = true;
			this._LinkLabelSelectCard.LinkClicked += this._LinkLabelSelectCard_LinkClicked;
			resources.ApplyResources(this._LinkLabelGlobalOverride, "_LinkLabelGlobalOverride");
			this._LinkLabelGlobalOverride.Name = "_LinkLabelGlobalOverride";
			this._LinkLabelGlobalOverride.TabStop = true;
			this._LinkLabelGlobalOverride.LinkClicked += this._LinkLabelGlobal_LinkClicked;
			resources.ApplyResources(this, "$this");
			base.Controls.Add(this._LinkLabelGlobalOverride);
			base.Controls.Add(this._LinkLabelSelectCard);
			base.Name = "CardCollectionActions";
			base.Controls.SetChildIndex(this._LinkLabelSelectCard, 0);
			base.Controls.SetChildIndex(this._ListViewCards, 0);
			base.Controls.SetChildIndex(this._LinkLabelGlobalOverride, 0);
			base.ResumeLayout(false);
			base.PerformLayout();
		}
	}
}

/*
 * A base window that lists one cardholder's cards in a details list view, with card number,
 * activation date and deactivation date columns. The parameterised constructor stores the
 * cardholder ID, image list and display name, appends the name to the caption, and loads the cards
 * without deleted ones. Derived forms can call SetupFields(true) to include deleted cards and
 * override HandleDoubleClickEvent to act on a double-clicked row. The help file is looked up in a
 * subfolder named after the current UI culture.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using TelmeVan.AccessUI.Objects;

using TelmeVan.BusinessControl;
using TelmeVan.Utilities;
using TelmeVan.Data;
using TelmeVan.Types;
using System.Threading;
using TelmeVan.Resources;


namespace TelmeVan.AccessUI
{
	/// <summary>
	/// Base window that lists the cards of a cardholder.
	/// </summary>
	public partial class CardCollectionBase : System.Windows.Forms.Form
	{
		#region Instance Fields
		
		/// <summary>
		/// Read by SetupFields. The parameterless constructor leaves it at 0 and loads no cards.
		/// </summary>
		protected long _cardholderID;
		protected CardCollection _cardCollection;
		
		protected ImageList _imageList;

		#endregion Instance Fields
		protected string _dispName;

		#region Constructors

		[System.ComponentModel.Localizable(false)]
		public CardCollectionBase()
		{
			InitializeComponent();
			// Builds the help path from the UI culture name; for example, the culture "en-US"
			// gives StartupPath\en-US\IDentiHelp.chm.
			helpProvider1.HelpNamespace = Application.StartupPath + "\\" + Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";
		}

		[System.ComponentModel.Localizable(false)]
		public CardCollectionBase(long cardholderId, ImageList imageList, string dispName)
		{
			InitializeComponent();
            _cardholderID = cardholderId;
            _imageList = imageList;
            _dispName = dispName;

			// Appends the display name to the designer caption.
			this.Text = this.Text + _dispName;

			SetupFields(false);
			helpProvider1.HelpNamespace = Application.StartupPath + "\\" + Thread.CurrentThread.CurrentUICulture.Name + "\\IDentiHelp.chm";

		}

		#endregion Constructors

		#region Methods

		/// <summary>
		/// Each call replaces _cardCollection and rebuilds every row, so row tags always index into
		/// the current collection.
		/// </summary>
		protected void SetupFields(bool showDeleted)
		{
			// Read in the information about the cards for this cardholder.
			_cardCollection = new CardCollection(_cardholderID);
			_cardCollection.Read(showDeleted);

            Card card = null;
            ListViewItem item = null;

			// Display the cards in the listview
            _ListViewCards.BeginUpdate();
            // Clearing first keeps repeated calls from duplicating rows.
            _ListViewCards.Items.Clear();
			for (int i = 0; i < _cardCollection.Count; i++)
			{
                card = _cardCollection[i];
				item = new ListViewItem(card.CardNumber.ToString());
				// DateTime.MinValue means no date, so an empty sub-item is added to keep the three
				// columns aligned.
				if (card.ActivationDate != DateTime.MinValue)
					item.SubItems.Add(card.ActivationDate.ToShortDateString());
				else
					item.SubItems.Add(string.Empty);
				if (card.DeactivationDate != DateTime.MinValue)
					item.SubItems.Add(card.DeactivationDate.ToShortDateString());
				else
					item.SubItems.Add(string.Empty);
				// The row's position in _cardCollection, which derived code can use to map a
				// selected row back to its Card until the next SetupFields call.
				item.Tag = i;
                _ListViewCards.Items.Add(item);
			}
            _ListViewCards.EndUpdate();
		}

		#endregion Methods

		#region Event Handlers

		/// <summary>
		/// Does nothing by default; derived forms override it to handle a double-click on the list.
		/// </summary>
		protected virtual void HandleDoubleClickEvent() { }

		private void _ListViewCards_DoubleClick(object sender, System.EventArgs e)
		{
			HandleDoubleClickEvent();
		}

		#endregion Event Handlers

    }
}

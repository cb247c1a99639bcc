/*
 * Modal picker that shows each image of an ImageList as a thumbnail, skipping images keyed
 * "Empty". It reports the chosen image's position in the ImageList through SelectedIndex.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace TelmeVan.Access.Common
{
	public partial class ThumbnailBrowser : Form
	{
		private ImageList _imgList;

		public int SelectedIndex
		{
			get;
			set;
		}

		public ThumbnailBrowser(ImageList list)
		{
			InitializeComponent();
			_imgList = list;
			SelectedIndex = 0;
			LoadListView();
		}

		public ThumbnailBrowser(ImageList list, int selectedIndex)
		{
			InitializeComponent();
			_imgList = list;

			// Out-of-range values fall back to the first image; for example, 5 with three images
			// gives 0.
			if ((selectedIndex > 0) && selectedIndex < _imgList.Images.Count)
			{
				SelectedIndex = selectedIndex;
			}
			else
			{
				SelectedIndex = 0;
			}

			LoadListView();
		}

		[Localizable(false)]
		private void LoadListView()
		{
			listView1.SmallImageList = _imgList;
			listView1.LargeImageList = _imgList;

			ListViewItem lvItem = null;
			int currentlySelectedIndex = 0;

			// The handler is detached while items are added and preselected, so the programmatic
			// selection cannot overwrite SelectedIndex; it is reattached at the end.
			listView1.SelectedIndexChanged -= new EventHandler(listView1_SelectedIndexChanged);

			for (int nIndex = 0; nIndex < _imgList.Images.Count; ++nIndex)
			{
				if (_imgList.Images.Keys[nIndex] != "Empty")
				{
					// Tag keeps the ImageList index because skipped "Empty" images make list
					// positions differ: keys Empty, A, B give list items 0 and 1 tagged 1 and 2.
					lvItem = new ListViewItem(string.Empty, nIndex);
					lvItem.Tag = nIndex;
					listView1.Items.Add(lvItem);

					if (SelectedIndex == nIndex)
					{
						currentlySelectedIndex = lvItem.Index;
					}
				}
			}

			// When SelectedIndex names a skipped image, item 0 is selected; with no items the
			// check fails and nothing is selected.
			if (currentlySelectedIndex < listView1.Items.Count)
			{
				listView1.Items[currentlySelectedIndex].Selected = true;
			}

			listView1.SelectedIndexChanged += new EventHandler(listView1_SelectedIndexChanged);
		}

		private void listView1_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Clearing the selection leaves SelectedIndex at its last value.
			if (listView1.SelectedIndices.Count > 0)
			{
				SelectedIndex = (int)listView1.Items[listView1.SelectedIndices[0]].Tag;
			}
		}

		private void btnOK_Click(object sender, EventArgs e)
		{
			DialogResult = DialogResult.OK;
		}

		private void btnCancel_Click(object sender, EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
		}
	}
}

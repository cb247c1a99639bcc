/*
 * Edits a clip retrieval time in local time while a second picker mirrors it in UTC, and builds a
 * new DisplayVideoClipAction from the UTC value each time ToXml is read.
 */
using System;
using System.Xml.Linq;
using System.Windows.Controls;

namespace TorviTra.UI.Views
{
    public partial class DisplayVideoClipConfig : UserControl
    {
        public XDocument ToXml => new Actions.DisplayVideoClipAction(DateTimePickerGmt.Value).ToXml();

        public DisplayVideoClipConfig(Actions.DisplayVideoClipAction actionSpec)
        {
            InitializeComponent();
            if (actionSpec != null) DateTimePickerLocal.Value = actionSpec.RetrievalTime.ToLocalTime();

            DateTimePickerLocal.ValueChanged += DateTimePickerLocalValueChanged;
            // Synced once by hand because the handler was attached after the local value was set.
            DateTimePickerGmt.Value = DateTimePickerLocal.Value.ToUniversalTime();
        }

        private void DateTimePickerLocalValueChanged(object sender, System.EventArgs e)
        {
            DateTimePickerGmt.Value = DateTimePickerLocal.Value.ToUniversalTime();
        }
    }
}

using System.Collections;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;

namespace TelmeVan.AccessUI.OtherDialogs
{
    /// <summary>
    /// Lists the objects of a collection by name and gives the one chosen with OK; nothing is
    /// chosen after Cancel. A "(None)" entry, when listed, is chosen as no object.
    /// </summary>
    public class ItemChooser<T> : Form where T : AccessBO
    {
        private const string NoneText = "(None)";
        private readonly ListBox _listBoxItems = new ListBox { Name = "_listBoxItems", Dock = DockStyle.Fill };

        public ItemChooser(IEnumerable items, string title, bool includeNone)
        {
            Name = GetType().Name;
            Text = title;
            StartPosition = FormStartPosition.CenterParent;
            if (includeNone)
            {
                _listBoxItems.Items.Add(NoneText);
            }
            _listBoxItems.DisplayMember = "Name";
            _listBoxItems.Items.AddRange(items.OfType<T>().OrderBy(item => item.Name).Cast<object>().ToArray());
            _listBoxItems.DoubleClick += (sender, e) => DialogResult = DialogResult.OK;

            var buttonOk = new Button { Name = "_buttonOk", Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            var buttonCancel = new Button { Name = "_buttonCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
            Controls.Add(_listBoxItems);
            Controls.Add(buttonOk);
            Controls.Add(buttonCancel);
            AcceptButton = buttonOk;
            CancelButton = buttonCancel;
            FormClosing += (sender, e) => Selected = DialogResult == DialogResult.OK ? _listBoxItems.SelectedItem as T : null;
        }

        /// <summary>The object chosen; null after Cancel, for "(None)" or when nothing is selected.</summary>
        public T Selected { get; private set; }
    }

    /// <summary>Chooses a time zone of a time zone collection.</summary>
    public class TimeZoneChooser : ItemChooser<TimeZone>
    {
        public TimeZoneChooser(TimeZoneCollection timeZones)
            : base(timeZones, "Time Zones", false)
        {
        }

        public TimeZone SelectedTimeZone
        {
            get { return Selected; }
        }
    }

    /// <summary>Chooses a map of a map collection, or "(None)" when <paramref name="includeNone"/> is set.</summary>
    public class MapChooser : ItemChooser<Map>
    {
        public MapChooser(MapCollection maps, bool includeNone)
            : base(maps, "Maps", includeNone)
        {
        }

        public Map SelectedMap
        {
            get { return Selected; }
        }
    }
}

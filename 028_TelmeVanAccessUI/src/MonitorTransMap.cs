/*
 * Shows one Map's image in a ZoomPictureBox and paints each of its MapIcons over the image,
 * highlighting CurrentMapIcon. A mouse press maps the pointer back through the box's last
 * transform to choose CurrentMapIcon. A double-click and every context-menu item each execute a
 * command of the MapCommands object built for this form. Pop-out copies stay in a static list from
 * construction until FormClosed, so FindAlreadyOpenMap can search them as well as a main window's
 * MDI children. AccessMethods finds the main window through SetMainForm or, failing that, through
 * MdiParent.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Commands;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The map window: the map's picture in a zoomable box with its icons drawn on it. In Config
    /// mode an icon is selected by a click and its properties open on a double-click; in Monitor
    /// mode a double-click opens the icon's action dialog. The context menu runs the map commands.
    /// A popped-out map has no MDI parent and is listed by GetOpenPopoutMaps.
    /// </summary>
    public class MonitorTransMap : Form
    {
        public enum DisplayMode
        {
            Config,
            Monitor
        }

        /// <summary>
        /// This list is shared by every map window and holds only pop-outs. Each pop-out adds
        /// itself in the constructor and removes itself on FormClosed.
        /// </summary>
        private static readonly List<MonitorTransMap> _popoutMaps = new List<MonitorTransMap>();
        private readonly MapCommands _commands;
        private readonly bool _isPopout;
        /// <summary>
        /// This field is set only by SetMainForm, which lets a pop-out with no MdiParent still
        /// reach the main window.
        /// </summary>
        private Form _mainForm;

        /// <summary>
        /// The image list is shared by all map windows. Paint indexes it by an icon's state, and an
        /// index outside the list draws the icon with a null image.
        /// </summary>
        public static ImageList LargeImageList { get; set; } = new ImageList { ImageSize = new Size(32, 32) };

        public MonitorTransMap(Map map, DisplayMode displayMode, bool isPopout)
        {
            Map = map;
            DMode = displayMode;
            _isPopout = isPopout;
            _commands = new MapCommands(this);
            PictureBoxMap = new ZoomPictureBox { Dock = DockStyle.Fill };
            PictureBoxMap.Paint += PictureBoxMapPaint;
            PictureBoxMap.MouseDown += PictureBoxMapMouseDown;
            // The double-click does not check DMode here; it always executes CommandEdit with a
            // null parameter.
            PictureBoxMap.MouseDoubleClick += (sender, e) => _commands.CommandEdit.Execute(null);
            // The menu is built once. EnableDisablePhotoRecallForMap later finds its "PhotoRecall"
            // item through the Name key that AddMenuItem sets.
            PictureBoxMap.ContextMenuStrip = BuildContextMenu();
            Controls.Add(PictureBoxMap);
            Load += MonitorTransMapLoad;
            // Remove only returns false for a window that was never added, so non-pop-outs can
            // share this handler.
            FormClosed += (sender, e) => _popoutMaps.Remove(this);
            if (isPopout)
                _popoutMaps.Add(this);
        }

        public Map Map { get; private set; }

        public DisplayMode DMode { get; private set; }

        public MapIcon CurrentMapIcon { get; private set; }

        public ZoomPictureBox PictureBoxMap { get; private set; }

        public IMainFormAccessMethods AccessMethods
        {
            // This returns null when neither form implements IMainFormAccessMethods.
            get { return (_mainForm ?? MdiParent) as IMainFormAccessMethods; }
        }

        public static MonitorTransMap FindAlreadyOpenMap(int mapId, DisplayMode? displayMode, Form mdiParent)
        {
            // With no MDI parent, only pop-outs are searched. MDI children come first, so a docked
            // window is found before a pop-out of the same map.
            var forms = (mdiParent != null ? mdiParent.MdiChildren : new Form[0]).Concat(GetOpenPopoutMaps());
            // A null displayMode matches either mode. For example, mapId 5 with Monitor skips a
            // Config window on map 5, while mapId 5 with null returns it.
            return forms.OfType<MonitorTransMap>().FirstOrDefault(m => m.Map != null && m.Map.MapId == mapId && (displayMode == null || m.DMode == displayMode));
        }

        public static bool FindAlreadyOpenMapAndFocus(int mapId, DisplayMode? displayMode, Form mdiParent)
        {
            var map = FindAlreadyOpenMap(mapId, displayMode, mdiParent);
            if (map == null)
                return false;
            map.Activate();
            return true;
        }

        public static IEnumerable<Form> GetOpenPopoutMaps()
        {
            // The snapshot lets callers enumerate while windows close and remove themselves from
            // the live list.
            return _popoutMaps.ToArray();
        }

        public void InitializeNewForm(bool showTitle)
        {
            // The caption is empty when no title is wanted or no Map is set.
            Text = showTitle && Map != null ? Map.Name : string.Empty;
            Size = new Size(800, 600);
        }

        public void SetMainForm(Form mainForm)
        {
            _mainForm = mainForm;
        }

        /// <summary>
        /// The map's picture is loaded here; a picture that cannot be loaded, for want of memory
        /// or otherwise, is reported through errorMessage.
        /// </summary>
        public bool InitializeMemoryWithAvailabilityCheck(out string errorMessage)
        {
            errorMessage = string.Empty;
            try
            {
                // The image is loaded only once; an already loaded image is kept.
                if (Map.MapImage == null)
                    Map.LoadMapImage();
                return true;
            }
            catch (OutOfMemoryException ex)
            {
                errorMessage = ex.Message;
                return false;
            }
        }

        public void MonitorTransMapLoad(object sender, EventArgs e)
        {
            // If the image was never loaded, Image becomes null and Paint draws nothing.
            PictureBoxMap.Image = Map.MapImage;
            // Clearing the selection keeps an icon of an earlier map from staying highlighted.
            CurrentMapIcon = null;
            EnableDisablePhotoRecallForMap();
            RefreshState();
        }

        public void SwitchMap(int mapId)
        {
            // The old map's image is released before Map is replaced. The window then takes the
            // new map's title, a size of 800x600 and a fresh load.
            Map?.ReleaseMapImage();
            Map = new Map(mapId);
            InitializeNewForm(true);
            MonitorTransMapLoad(this, EventArgs.Empty);
        }

        public void RefreshState()
        {
            // Update right after Invalidate repaints at once, so a selection change shows before
            // the handler returns.
            PictureBoxMap.Invalidate();
            PictureBoxMap.Update();
        }

        /// <summary>Photo recall is offered only while the map holds an icon.</summary>
        public void EnableDisablePhotoRecallForMap()
        {
            var photoRecall = PictureBoxMap.ContextMenuStrip.Items["PhotoRecall"];
            // The item is enabled when MapIconColl holds at least one entry.
            photoRecall.Enabled = Map.MapIconColl.Cast<MapIcon>().Any();
        }

        public void OpenMapIconActionDialog()
        {
            // The dialog acts on the icon picked by the last mouse press.
            CurrentMapIcon.ShowActionDialog(LargeImageList, AccessMethods);
        }

        public void HandleUiException(Exception ex, bool showMessage)
        {
            // Every exception is passed to the handler. A message box, owned by this window and
            // titled with its caption, appears only when showMessage is true.
            AppContext.One.ExHandler.Handle(ex);
            if (showMessage)
                MessageBox.Show(this, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>Opens the same map in a window of its own, outside the main window.</summary>
        public void Popout()
        {
            // The pop-out shares this window's Map object and mode. It inherits the main form so
            // that its AccessMethods still resolves.
            var popout = new MonitorTransMap(Map, DMode, true);
            popout.InitializeNewForm(true);
            popout.SetMainForm(_mainForm ?? MdiParent);
            popout.Show();
        }

        private ContextMenuStrip BuildContextMenu()
        {
            var menu = new ContextMenuStrip();
            // The item names are the keys used to look items up in ContextMenuStrip.Items.
            AddMenuItem(menu, "Edit", ResUI.Properties, _commands.CommandEdit);
            AddMenuItem(menu, "Delete", Access.Common.ResUI.Delete, _commands.CommandDelete);
            AddMenuItem(menu, "ZoomIn", ResUI.Zoom_In, _commands.CommandZoomIn);
            AddMenuItem(menu, "ZoomOut", ResUI.Zoom_Out, _commands.CommandZoomOut);
            AddMenuItem(menu, "ZoomDefault", ResUI.Zoom_Default, _commands.CommandZoomDefault);
            AddMenuItem(menu, "PhotoRecall", ResUI.Photo_Recall, _commands.CommandPhotoRecall);
            AddMenuItem(menu, "RotateLeft", ResUI.Rotate_Left, _commands.CommandRotateLeft);
            AddMenuItem(menu, "RotateRight", ResUI.Rotate_Right, _commands.CommandRotateRight);
            AddMenuItem(menu, "Schedule", ResUI.Schedule, _commands.CommandSchedule);
            AddMenuItem(menu, "LabelAbove", ResUI.Label_Above, _commands.CommandLabelAbove);
            AddMenuItem(menu, "LabelBelow", ResUI.Label_Below, _commands.CommandLabelBelow);
            AddMenuItem(menu, "NoLabel", ResUI.No_Label, _commands.CommandNoLabel);
            AddMenuItem(menu, "Popout", ResUI.Pop_Out, _commands.CommandPopout);
            return menu;
        }

        private static void AddMenuItem(ContextMenuStrip menu, string name, string text, System.Windows.Input.ICommand command)
        {
            var item = new ToolStripMenuItem(text) { Name = name };
            // CanExecute is not consulted; a click always calls Execute with null.
            item.Click += (sender, e) => command.Execute(null);
            menu.Items.Add(item);
        }

        private void PictureBoxMapPaint(object sender, PaintEventArgs e)
        {
            if (Map.MapImage == null)
                return;
            e.Graphics.DrawImage(Map.MapImage, 0, 0, Map.MapImage.Width, Map.MapImage.Height);
            foreach (MapIcon icon in Map.MapIconColl)
            {
                // Highlight is recomputed for every icon on each paint, so only CurrentMapIcon is
                // drawn highlighted.
                icon.Highlight = icon == CurrentMapIcon;
                // An index outside LargeImageList makes Draw get a null image instead of throwing.
                int index = icon.IconByState((short)icon.StateIcon);
                icon.Draw(e.Graphics, index >= 0 && index < LargeImageList.Images.Count ? LargeImageList.Images[index] : null);
            }
        }

        /// <summary>The icon under the pointer, in map coordinates, becomes the current icon.</summary>
        private void PictureBoxMapMouseDown(object sender, MouseEventArgs e)
        {
            var points = new[] { e.Location };
            // The matrix is cloned so that inverting it leaves the box's own matrix alone. The
            // inverse maps the screen point to map coordinates: at a scale of 2 with no offset,
            // (100,60) becomes (50,30).
            var inverse = PictureBoxMap.LastMatrix.Clone();
            inverse.Invert();
            inverse.TransformPoints(points);
            // LastOrDefault takes the icon painted last, which is the one on top. A press on empty
            // map sets null and clears the highlight.
            CurrentMapIcon = Map.MapIconColl.Cast<MapIcon>().LastOrDefault(icon => icon.InBounds(points[0]));
            RefreshState();
        }
    }
}

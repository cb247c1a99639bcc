/*
 * Supplies the commands a map view binds to, each acting on the MonitorTransMap given to the
 * constructor. Each command object is created on first read of its property and then cached. Most
 * commands read the parent's display mode, selected icon (CurrentMapIcon) and loaded Map, change
 * them, then repaint the picture box or call Update on the icon. Editing and deletion branch on
 * Config versus Monitor mode, and deleting a linked rack queries the Premisys database to decide
 * whether a whole row of rack icons goes at once. Photo recall turns the selection or the whole
 * map into a hardware filter, and scheduling caches a server clock offset before opening a wizard
 * that inserts a task.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TelmeVan.Common.Wpf;
using System.Windows.Input;
using System.Drawing;
using System.Linq;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Objects.MapIcons;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Scheduling;
using TelmeVan.Scheduling.UI.SchedulingWizard;
using TelmeVan.Scheduling.UI.SchedulingWizard.StepPanels;
using Cabinet = TelmeVan.AccessUI.Objects.Cabinet;

namespace TelmeVan.AccessUI.Commands
{
    /// <summary>
    /// Class to represent MapCommands
    /// </summary>
    internal class MapCommands
    {
        #region Private Members
        /// <summary>
        /// The map form that every command reads and changes; it is set once in the constructor and
        /// all commands dereference it directly.
        /// </summary>
        private readonly MonitorTransMap _parent;
        /// <summary>
        /// Minutes by which the database server's local clock differs from this client's local
        /// clock; null until PerformSchedule first computes it, then reused for the life of this
        /// instance so the query runs only once.
        /// </summary>
        protected int? _serverOffset;
        /// <summary>
        /// Backing fields for the command properties; each stays null until its getter first runs
        /// and then holds the same RelayCommand for every later read.
        /// </summary>
        private RelayCommand _commandEdit;
        private RelayCommand _commandDelete;
        private RelayCommand _commandZoomIn;
        private RelayCommand _commandZoomOut;
        private RelayCommand _commandZoomDefault;
        private RelayCommand _commandPhotoRecall;
        private RelayCommand _commandRotateLeft;
        private RelayCommand _commandRotateRight;
        private RelayCommand _commandSchedule;
        private RelayCommand _commandLabelAbove;
        private RelayCommand _commandLabelBelow;
        private RelayCommand _commandNoLabel;
        private RelayCommand _commandPopout;
        #endregion

        #region Public Methods
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="parent">The parent <see cref="MonitorTransMap"/>.</param>
        public MapCommands(MonitorTransMap parent)
        {
            _parent = parent;
        }
        #endregion

        #region public commands

        #region CommandEdit
        /// <summary>
        /// CommandEdit field
        /// </summary>
        public ICommand CommandEdit
        {
            get
            {
                // Built on first access and cached, so every binding that reads CommandEdit gets
                // the same command object.
                if (_commandEdit == null)
                {
                    _commandEdit = new RelayCommand(Edit);
                }
                return _commandEdit;
            }
        }

        
        /// <summary>
        /// Edit method
        /// </summary>
        private void Edit()
        {
            try
            {
                // Only Config and Monitor are handled; in any other display mode Edit does
                // nothing.
                switch (_parent.DMode)
                {
                    case MonitorTransMap.DisplayMode.Config:
                        if (_parent.CurrentMapIcon != null)
                        {
                            // The icon's properties dialog is given the current map image size
                            // through these two properties before it opens.
                            _parent.CurrentMapIcon.MapWidth = _parent.Map.MapImage.Width;
                            _parent.CurrentMapIcon.MapHeight = _parent.Map.MapImage.Height;
                            _parent.CurrentMapIcon.PropertiesDialog(MonitorTransMap.LargeImageList, false);
                        }
                        else
                        {
                            // A cancelled map properties dialog triggers LoadMapImage; in either
                            // outcome the parent's load handler is then invoked again as if the
                            // form had just loaded.
                            if (_parent.Map.PropertiesDialog(MonitorTransMap.LargeImageList, false) == DialogResult.Cancel)
                            {
                                _parent.Map.LoadMapImage();
                            }
                            _parent.MonitorTransMapLoad(_parent, EventArgs.Empty);
                        }
                        break;

                    case MonitorTransMap.DisplayMode.Monitor:

                        if (_parent.CurrentMapIcon != null)
                        {
                            // In Monitor mode a selected icon opens its action dialog rather than
                            // a properties dialog.
                            _parent.OpenMapIconActionDialog();
                        }
                        else
                        {
                            var mapPropertiesDialog = new MonitorTransMapProperties(_parent);
                            // -1 is passed as the map id when no map is loaded.
                            mapPropertiesDialog.MapId = _parent.Map != null ? _parent.Map.MapId : -1;
                            var returnValue = mapPropertiesDialog.ShowDialog();
                            // The map is only switched when the user confirms and picks a
                            // different map id, or any map when none is loaded. This comparison
                            // checks _parent.Map for null, like the read above it.
                            if(returnValue == DialogResult.OK && (_parent.Map == null || mapPropertiesDialog.MapId != _parent.Map.MapId))
                                _parent.SwitchMap(mapPropertiesDialog.MapId);
                        }

                        break;
                }            
            }
            catch (Exception ex)
            {
                // The global handler decides the outcome; when it returns true the exception is
                // rethrown with throw, keeping its original stack trace, otherwise it is swallowed
                // here.
                if (AppContext.One.ExHandler.Handle(ex))
                {
                    throw;
                }
            }
        }

        #endregion CommandEdit
           
        #region CommandDelete
        /// <summary>
        /// CommandDelete field
        /// </summary>
        public ICommand CommandDelete
        {
            get
            {
                if (_commandDelete == null)
                {
                    _commandDelete = new RelayCommand(PerformDelete);
                }
                return _commandDelete;
            }
        }

        
        /// <summary>
        /// Perform delete method
        /// </summary>
        private void PerformDelete()
        {
            // Deletion is only possible in Config mode with an icon selected; in every other case
            // this method returns without doing anything.
            if (_parent.DMode == MonitorTransMap.DisplayMode.Config && _parent.CurrentMapIcon != null)
            {
                if (_parent.CurrentMapIcon.Type == MapIconTypeEnum.LinkedRack)
                {
                    var rackObjectList = new List<MapIcon>();
                    // A Cabinet is built from the selected icon's node id, and Read fills the ACR
                    // ids and half-rack state that the queries below rely on.
                    var cabinetByParentNodeId = new Cabinet(_parent.CurrentMapIcon.MapIconNodeId, null);
                    cabinetByParentNodeId.Read();
                    // The data context is disposed when the block ends, after both the queries and
                    // the deletion dialogs have run.
                    using (PremisysDataContext cxt = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                    {
                        List<short?> linkedRacksNodeIds;
                        // A full rack gathers the distinct Input_ID of elevator floors on either
                        // its front or back ACR; a half rack instead uses only the front ACR and
                        // maps its floor nodes to their parent node ids.
                        if (!cabinetByParentNodeId.IsHalfRack())
                        {
                            linkedRacksNodeIds = cxt.ElevatorFloors.Where(elevatorfloor =>
                              cabinetByParentNodeId.FrontAcrId == elevatorfloor.ACR_ID || cabinetByParentNodeId.BackAcrId == elevatorfloor.ACR_ID).Select(elevatorfloor => elevatorfloor.Input_ID).Distinct().ToList();
                        }
                        else
                        {
                            var floorNodes = cxt.ElevatorFloors.Where(s => s.ACR_ID == cabinetByParentNodeId.FrontAcrId).Select(s => s.Node_ID).Distinct().ToList();
                            // The first ToList brings the matching Node rows into memory, so the
                            // floorNodes.Any filter and the parent id selection run in memory
                            // rather than in the database query.
                            linkedRacksNodeIds = cxt.Nodes.Where(s => s.NameSpace_ID == NameSpaceIdEnum.ElevatorFloor && s.Parent_NameSpace_ID != null && s.Parent_NameSpace_ID == 153).ToList()
                                .Where(s => floorNodes.Any(t => t == s.Node_ID)).Select(s => s.Parent_Node_ID).Distinct().ToList();
                        }
                        
                        // More than one id means the rack is linked to others, so the whole row is
                        // deleted together; zero or one id falls back to the single-icon path.
                        // Example: ids {4, 7} select every icon on this map with namespace id 152
                        // and node id 4 or 7, removed after one confirmation.
                        if (linkedRacksNodeIds.Count > 1)
                        {
                            // Only icons on the currently loaded map are collected; if none match,
                            // DeleteRackRowFromMap shows no prompt and deletes nothing.
                            rackObjectList.AddRange(_parent.Map.MapIconColl.Cast<MapIcon>().Where(mi => mi.MapIconNamespaceId == 152 && linkedRacksNodeIds.Contains(mi.MapIconNodeId)));
                            DeleteRackRowFromMap(rackObjectList);
                        }
                        else
                        {
                            DeleteSingleObjectFromMap(_parent.CurrentMapIcon);
                        }
                    }
                }
                else
                {
                    DeleteSingleObjectFromMap(_parent.CurrentMapIcon);
                }
            }
        }
        
        /// <summary>
        /// Delete single map icon from map
        /// </summary>
        /// <param name="mi">Map icon for deletion</param>
        private void DeleteSingleObjectFromMap(MapIcon mi)
        {
            // Nothing changes unless the user answers Yes. On Yes, mi leaves the map's collection,
            // Delete is called on the parent's current icon, and the map is repainted.
            if (MessageBox.Show(ResConstants.ConfirmMapIconDelete, ResConstants.HeaderDelete, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                _parent.Map.MapIconColl.RemoveChild(mi);
                _parent.CurrentMapIcon.Delete();
                // Invalidate marks the picture box for repaint and Update forces that paint to
                // happen now, so the removed icon disappears before photo recall availability is
                // re-evaluated for the changed icon set.
                _parent.PictureBoxMap.Invalidate();
                _parent.PictureBoxMap.Update();
                _parent.EnableDisablePhotoRecallForMap();
            }
        }

        /// <summary>
        /// Delete all icons that contains in linked rack
        /// </summary>
        /// <param name="rackIcons"></param>
        private void DeleteRackRowFromMap(List<MapIcon> rackIcons)
        {
            // The Any check short-circuits, so an empty list neither prompts the user nor deletes
            // anything.
            if (rackIcons.Any() && MessageBox.Show(ResUI.Are_you_sure_want_to_delete_all_Map_Icon_s__associated_with_this_Linked_Rack_, ResConstants.HeaderDelete, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // Each icon is first removed from the map's collection and then deleted; the
                // repaint happens once after the loop rather than per icon.
                foreach (var mapIcon in rackIcons)
                {
                    _parent.Map.MapIconColl.RemoveChild(mapIcon);
                    mapIcon.Delete();
                }

                _parent.PictureBoxMap.Invalidate();
                _parent.PictureBoxMap.Update();
                _parent.EnableDisablePhotoRecallForMap();
            }
        }
        #endregion
        
        #region CommandZoomIn
        /// <summary>
        /// CommandZoomIn field
        /// </summary>
        public ICommand CommandZoomIn
        {
            get
            {
                if (_commandZoomIn == null)
                {
                    _commandZoomIn = new RelayCommand(() =>
                    {
                        // Each click adds 0.15 to the zoom, e.g. 1.0 becomes 1.15 and then 1.30;
                        // no clamp is applied here, and RefreshState runs after every change.
                        _parent.PictureBoxMap.Zoom += 0.15F;
                        _parent.RefreshState();
                    });
                }
                return _commandZoomIn;
            }
        }
        #endregion
        
        #region CommandZoomOut
        /// <summary>
        /// CommandZoomOut field
        /// </summary>
        public ICommand CommandZoomOut
        {
            get
            {
                if (_commandZoomOut == null)
                {
                    _commandZoomOut = new RelayCommand(() =>
                    {
                        // The mirror of zoom in: each click takes 0.15 off the zoom, e.g. 1.0
                        // becomes 0.85 and then 0.70.
                        _parent.PictureBoxMap.Zoom -= 0.15F;
                        _parent.RefreshState();
                    });
                }
                return _commandZoomOut;
            }
        }
        #endregion
        
        #region CommandZoomDefault
        /// <summary>
        /// CommandZoomDefault field
        /// </summary>
        public ICommand CommandZoomDefault
        {
            get
            {
                if (_commandZoomDefault == null)
                {
                    _commandZoomDefault = new RelayCommand(() =>
                    {
                        // The default view is a zoom of exactly 1.0 together with a scroll
                        // position at the top-left corner.
                        _parent.PictureBoxMap.Zoom = 1.0F;
                        _parent.PictureBoxMap.AutoScrollPosition = new Point(0, 0);    // restore the scroll position to 0,0
                        _parent.RefreshState();
                    });
                }
                return _commandZoomDefault;
            }
        }
        #endregion
        
        #region CommandPhotoRecall
        /// <summary>
        /// CommandPhotoRecall field
        /// </summary>
        public ICommand CommandPhotoRecall
        {
            get
            {
                if (_commandPhotoRecall == null)
                {
                    _commandPhotoRecall = new RelayCommand(PhotoRecall);
                }
                return _commandPhotoRecall;
            }
        }


        /// <summary>
        /// Photo recall method
        /// </summary>
        private void PhotoRecall()
        {
            try
            {
                // Collects the hardware ids that become the dialog's filter; it stays empty when
                // there is neither a selected icon nor a loaded map.
                var srcHardware = new List<short>();

                // The dialog is created with no photo recall configuration and shares the form's
                // large image list for its icons.
                var photoDialog = new PhotoRecallActions(_parent.AccessMethods)
                {
                    PhotoRecallConfig = null,
                    //set the images for the dialog window
                    MasterImageList = MonitorTransMap.LargeImageList
                };


                // A selected icon takes precedence over the map: only the selection's hardware
                // goes into the filter, never the rest of the map.
                if (_parent.CurrentMapIcon != null)     //if one of the map objects is selected
                {
                    photoDialog.SourceName = _parent.CurrentMapIcon.Name;
                    // if the map object is a "Group" type
                    if (_parent.CurrentMapIcon is DoorGroupMapIcon)
                    {
                        var doorGroup = (DoorGroupMapIcon)_parent.CurrentMapIcon;
						// A group icon contributes its member door points rather than its own node
						// id.
						srcHardware.AddRangeWithNoDuplicates(doorGroup.DoorPoints);
                    }
                    else if (_parent.CurrentMapIcon is ElevatorGroupMapIcon)
                    {
						var elevator = (ElevatorGroupMapIcon)_parent.CurrentMapIcon;
						srcHardware.AddRangeWithNoDuplicates(elevator.ElevatorPoints);
                    }
                    else if (_parent.CurrentMapIcon is CabinetMapIcon)
                    {
	                    // For a cabinet, the parent cabinet is read first, then its front and back
	                    // ACR ids are added only when the matching reader exists; a null
	                    // CabinetParent adds nothing.
	                    var icon = (CabinetMapIcon) _parent.CurrentMapIcon;
	                    var cabinet = icon.CabinetParent;
                        if (cabinet != null)
	                    {
	                        cabinet.Read();
	                        if (cabinet.FrontReader != null)
	                        {
	                            srcHardware.Add((short)cabinet.FrontAcrId);
	                        }
	                        if (cabinet.BackReader != null)
	                        {
	                            srcHardware.Add((short)cabinet.BackAcrId);
	                        }
	                    }
                    }
                    else
                    {
						//Add one object
						srcHardware.Add(_parent.CurrentMapIcon.MapIconNodeId);
                    }
                }
				//if the Map has been set already in the collection (selected map or optional map)
                else if (_parent.Map != null)
                {
                    // With no selection the whole map is scanned: door and elevator points add
                    // their own node id, groups add their member points, linked racks add their
                    // readers' ACR ids, and all other icon types are skipped.
                    photoDialog.SourceName = _parent.Map.Name;
                    foreach (MapIcon mapIcon in _parent.Map.MapIconColl)
                    {
                        if (mapIcon.Type == MapIconTypeEnum.DoorPoint || mapIcon.Type == MapIconTypeEnum.ElevatorPoint || mapIcon.Type == MapIconTypeEnum.DoorGroup || mapIcon.Type == MapIconTypeEnum.ElevatorGroup)
                        {
                            if (mapIcon.Type == MapIconTypeEnum.DoorGroup)    //DoorGroup type
                            {
                                var doorGroup = (DoorGroupMapIcon)mapIcon;
                                srcHardware.AddRangeWithNoDuplicates(doorGroup.DoorPoints);
                            }
                            else if (mapIcon.Type == MapIconTypeEnum.ElevatorGroup)    //ElevatorGroup type
                            {
                                var doorGroup = (ElevatorGroupMapIcon)mapIcon;
                                srcHardware.AddRangeWithNoDuplicates(doorGroup.ElevatorPoints);
                            }
                            else     //DoorPoint or ElevatorPoint type:
                            {
                                // Point icons add their node id converted to short.
                                srcHardware.Add(Convert.ToInt16(mapIcon.MapIconNodeId));
                            }
                        }
                        else if (mapIcon.Type == MapIconTypeEnum.LinkedRack)
                        {
                            // The cast expects LinkedRack icons to be CabinetMapIcon instances;
                            // any other class would raise InvalidCastException, which reaches the
                            // general catch below.
                            var cabinet = (CabinetMapIcon)mapIcon;
                            var cabinetParent = cabinet.CabinetParent;
                            if (cabinetParent != null)
                            {
                                cabinetParent.Read();
                                if (cabinetParent.FrontReader != null)
                                {
                                    srcHardware.Add((short)cabinetParent.FrontAcrId);
                                }
                                if (cabinetParent.BackReader != null)
                                {
                                    srcHardware.Add((short)cabinetParent.BackAcrId);
                                }
                            }
                        }
                    }
                }

                // The filter is assigned only after collection finishes; Show opens the dialog
                // without blocking, so this method returns while it stays open.
                photoDialog.HardwareFilter = srcHardware;
                photoDialog.Show();
            }
            catch (IDDataException e)
            {
                // Data errors are wrapped in FatalDataException and propagate to the caller,
                // unlike all other exceptions, which the parent handles through HandleUiException.
                var ex = new FatalDataException(e.Message, e);
                throw ex;
            }
            catch (Exception ex)
            {
                _parent.HandleUiException(ex, true);
            }           
        }

        #endregion

        #region CommandRotateLeft

        /// <summary>
        /// Rotate left method
        /// </summary>
        public ICommand CommandRotateLeft
        {
            get
            {
                if (_commandRotateLeft == null)
                {
                    _commandRotateLeft = new RelayCommand(() =>
                    {
                        // With no selection the command does nothing; otherwise the rotation is
                        // applied and Update is called on the icon straight away.
                        if (_parent.CurrentMapIcon != null)
                        {
                            _parent.CurrentMapIcon.RotateLeft();
                            _parent.CurrentMapIcon.Update();
                        }
                    });
                }
                return _commandRotateLeft;
            }
        }

        #endregion CommandRotateLeft

        #region CommandRotateRight

        /// <summary>
        /// Rotate right method
        /// </summary>
        public ICommand CommandRotateRight
        {
            get
            {
                if (_commandRotateRight == null)
                {
                    _commandRotateRight = new RelayCommand(() =>
                    {
                        // Same pattern as rotate left: no-op without a selection, otherwise rotate
                        // then call Update.
                        if (_parent.CurrentMapIcon != null)
                        {
                            _parent.CurrentMapIcon.RotateRight();
                            _parent.CurrentMapIcon.Update();
                        }
                    });
                }
                return _commandRotateRight;
            }
        }

        #endregion CommandRotateRight

        #region CommandSchedule
        /// <summary>
        /// CommandSchedule field
        /// </summary>
        public ICommand CommandSchedule
        {
            get
            {
                if (_commandSchedule == null)
                {
                    _commandSchedule = new RelayCommand(PerformSchedule);
                }
                return _commandSchedule;
            }
        }

        
        /// <summary>
        /// Perform schedule method
        /// </summary>
        private void PerformSchedule()
        {
            // Scheduling runs only when the selected icon has a link whose target is a door icon;
            // for any other selection nothing happens.
            if (_parent.CurrentMapIcon != null && _parent.CurrentMapIcon.Link != null && _parent.CurrentMapIcon.Link.AccessObjectLink is DoorMapIcon)
            {
                #region Get server offset (FROM Scheduler MAIN FORM)

                #region get GMT offset

                // The offset is computed on the first schedule request only; later calls reuse the
                // cached value.
                if (_serverOffset == null)
                {
                    //server offset
                    //use ado.net here - we don't want to rely upon data providers for this small action
                    var conn = new System.Data.SqlClient.SqlConnection(AppContext.One.Settings.SystemDBConnStr);
                    conn.Open();
                    System.Data.SqlClient.SqlCommand comm = conn.CreateCommand();
                    // The query yields the minutes the server's local time is ahead of UTC;
                    // subtracting the client's own UTC offset gives server minus client. Example:
                    // server at +120 and client at -300 give 120 - (-300) = 420.
                    comm.CommandText = "SELECT DATEDIFF(minute, GETUTCDATE(), GETDATE())";
                    // DATEDIFF returns an int, so the scalar is unboxed directly as int.
                    int svrOffset = (int)comm.ExecuteScalar();
                    conn.Close();
                    System.TimeZone tz = System.TimeZone.CurrentTimeZone;
                    // The client offset is taken for the current moment, so any daylight saving
                    // time in effect right now is included.
                    TimeSpan utcOffset = tz.GetUtcOffset(DateTime.Now);

                    _serverOffset = svrOffset - (int)utcOffset.TotalMinutes;
                }

                #endregion get GMT offset

                #endregion Get server offset (FROM Scheduler MAIN FORM)


                // Open the profile wizard, and add the task to the dataprovider (if OK).
                DoorMapIcon doormapicon = (DoorMapIcon)_parent.CurrentMapIcon.Link.AccessObjectLink;

                // The id and namespace come from the linked door icon, while the display name
                // comes from the link on the selected icon.
                short selectedId = doormapicon.MapIconNodeId;

                LinkNode selectedDoor = new LinkNode { Id = selectedId, NamespaceId = doormapicon.MapIconNamespaceId, Name = _parent.CurrentMapIcon.Link.Name };

                // Parameters are keyed by strings and addressed to a panel type: DoorsListPanel
                // receives single-door mode and the chosen door, and ScheduleMainPanel receives
                // the cached offset, which is non-null by this point.
                var param = new List<WizardParameter>
                        {
                            new WizardParameter("Selected LinkNode ID", Convert.ToString(selectedId), typeof(DoorsListPanel)),
                            new WizardParameter("Is One Door Mode", Convert.ToString(true), typeof(DoorsListPanel)),
                            new WizardParameter("Is One Door Object", selectedDoor, typeof(DoorsListPanel)),
                            new WizardParameter(ScheduleMainPanel.KeyClientOffset, _serverOffset.Value, typeof(ScheduleMainPanel))
                        };
                var panel = new DoorLockUnlockTasksListPanel(null, param.ToArray());

                var wizardDialog = new WizardDialog(panel);
                // A task is built from the wizard's selected values and inserted only when the
                // wizard returns OK; a cancelled wizard leaves the database untouched.
                if (wizardDialog.ShowDialog() == DialogResult.OK)
                {
                    BaseSchedulerTask scheduleTask = ConvertScheduleTasksHelper.FromWizardParameters(wizardDialog.SelectedValues);
                    scheduleTask.Insert(AppContext.One.Settings.SystemDBConnStr);
                }
            }
        }

        #endregion

        #region CommandLabelAbove
        /// <summary>
        /// CommandLabelAbove field
        /// </summary>
        public ICommand CommandLabelAbove
        {
            get
            {
                if (_commandLabelAbove == null)
                {
                    _commandLabelAbove = new RelayCommand(() =>
                    {
                        // Each label command sets LabelPosition on the selected icon and then
                        // calls Update; without a selection it does nothing.
                        if (_parent.CurrentMapIcon != null)
                        {
                            _parent.CurrentMapIcon.LabelPosition = LabelPosition.Above;
                            _parent.CurrentMapIcon.Update();
                        }
                    });
                }
                return _commandLabelAbove;
            }
        }
        #endregion
        
        #region CommandLabelBelow
        /// <summary>
        /// CommandLabelBelow field
        /// </summary>
        public ICommand CommandLabelBelow
        {
            get
            {
                if (_commandLabelBelow == null)
                {
                    _commandLabelBelow = new RelayCommand(() =>
                    {
                        // Same as label above, but places the label below the icon.
                        if (_parent.CurrentMapIcon != null)
                        {
                           _parent.CurrentMapIcon.LabelPosition = LabelPosition.Below;
                           _parent.CurrentMapIcon.Update();
                        }
                    });
                }
                return _commandLabelBelow;
            }
        }

        #endregion
        
        #region CommandNoLabel
        /// <summary>
        /// CommandNoLabel field
        /// </summary>
        public ICommand CommandNoLabel
        {
            get
            {
                if (_commandNoLabel == null)
                {
                    _commandNoLabel = new RelayCommand(() =>
                    {
                        // Same as the other label commands, but sets the position to Off.
                        if (_parent.CurrentMapIcon != null)
                        {
                            _parent.CurrentMapIcon.LabelPosition = LabelPosition.Off;
                            _parent.CurrentMapIcon.Update();
                        }
                    });
                }
                return _commandNoLabel;
            }
        }
        #endregion
        
        #region CommandPopout
        /// <summary>
        /// CommandPopout field
        /// </summary>
        public ICommand CommandPopout
        {
            get
            {
                if (_commandPopout == null)
                {
                    _commandPopout = new RelayCommand(() =>
                    {
                        // Popout is handed entirely to the parent form; this command adds no
                        // checks of its own.
                        _parent.Popout();
                    });
                }
                return _commandPopout;
            }
        }
        #endregion
        
        #endregion
    }
}

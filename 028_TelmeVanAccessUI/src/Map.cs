/*
 * Represents a map picture and its icons as an access business object, loaded and saved through
 * stored procedures on the system database. The picture is kept either in the Map table or as a
 * file in the share of type MapImageLocation. _isStoredInDatabase chooses between them, and Read
 * fills it from the DBStore column. LoadMapImage brings the picture into memory after a memory
 * check, Update writes it back along with a thumbnail, and ReleaseMapImage frees it. Delete
 * removes the row, detaches indicator icons, deletes the icon collection and clears saved user
 * settings. UserHasComponentPermission grants access only if the user passes the checks for every
 * recognised icon on the map.
 */
#region

using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Data.Linq;
using System.Data.SqlClient;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Runtime;
using System.Windows.Forms;

using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Access.Services;
using TelmeVan.AccessUI.Objects;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.AccessUI.Objects.MapIcons;
using TelmeVan.AccessUI.Objects.MapIcons.Collections;
using TelmeVan.AccessUI.Security;
using TelmeVan.AccessUI.SysCfg;
using TelmeVan.Common;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Data.SqlClient;
using TelmeVan.DesktopUI.Data;
using TelmeVan.Premisys;
using TelmeVan.Types;
using TelmeVan.Utilities;
using TelmeVan.BusinessObject.Fileshare;

#endregion



namespace TelmeVan.AccessUI
{
    /// <summary>
    /// A map record keyed by _mapId, where -1 means no loaded record. Each create, read, update and
    /// delete override wraps failures in the matching data exception and rethrows only when the
    /// application exception handler asks for it.
    /// </summary>
    public class Map : AccessBO
    {
        /// <summary>
        /// Decoded picture held in memory and disposed by ReleaseMapImage. LoadMapImage calls
        /// ReleaseMapImage first, so reloading does not leave the previous image undisposed.
        /// </summary>
        private Image _image;
        /// <summary>
        /// True when the image bytes are in the Map table's MapImage column. False when they are a
        /// file named FileName in the MapImageLocation share. It selects the path taken in both
        /// LoadMapImage and Update.
        /// </summary>
        private bool _isStoredInDatabase;
        private MapIconCollection _mapIconCollection;
        /// <summary>
        /// Stays -1 until a constructor sets it. The Map(int) constructor puts it back to -1 when
        /// no record is found.
        /// </summary>
        private int _mapId = -1;
        private string _fileName = string.Empty;

        /// <summary>
        /// Builds the map from a tree node, using the node's Id as the map id and reading the row
        /// at once.
        /// </summary>
        public Map(LinkNode linkNode)
            : base(linkNode)
        {
            _mapId = linkNode.Id;
            Read();
        }

        public Map(int databaseId)
            : base(databaseId, null)
        {
            _mapId = databaseId;
            // The timestamp is set to a sentinel before Read so the check below can tell whether a
            // record was loaded. Read only reaches base.Read when ID_MapRead returns a row.
            Modified_TimeStamp = Constant.DefaultStartTimeDateTime;
            Read();
            // If the timestamp still holds the sentinel, nothing was read, so the object is marked
            // as having no record.
            if (Modified_TimeStamp == Constant.DefaultStartTimeDateTime)
                _mapId = -1;
        }

        public Map(int databaseId, object parent)
            : base(databaseId, parent)
        {
            _mapId = databaseId;
            ReadCreateIfAbsent();
        }

        /// <summary>
        /// Takes the file name and storage flag from the arguments and calls base.Read directly,
        /// skipping ID_MapRead. This keeps the given values from being overwritten by the Map row.
        /// </summary>
        public Map(int databaseId, string fileName, bool isStoredInDatabase, object parent)
            : base(databaseId, parent)
        {
            _mapId = databaseId;
            _fileName = fileName;
            _isStoredInDatabase = isStoredInDatabase;

            base.Read();
        }

        public int MapId{
            get
            {
                return _mapId;
            }
        }

        /// <summary>
        /// Image size in megabytes, computed as bytes divided by 1,048,576. LoadMapImage sets it
        /// and ReleaseMapImage resets it to 0. Update also uses it as the initial capacity of the
        /// encoding stream.
        /// </summary>
        public double MapSize { get; set; }

        public string FileName
        {
            get { return _fileName; }
            set { _fileName = value; }
        }

        public Image MapImage
        {
            get { return _image; }
            set { _image = value; }
        }

        public bool IsStoredInDatabase
        {
            get
            {
                return _isStoredInDatabase;
            }
            set
            {
                _isStoredInDatabase = value;
            }
        }

        public override int ControlMenuMask
        {
            get
            {
                return 1;
            }
        }

        /// <summary>
        /// Created on first access for the current _mapId and reused afterwards. Delete and
        /// UserHasComponentPermission fill the same field, so all three share one collection.
        /// </summary>
        public MapIconCollection MapIconColl
        {
            get
            {
                if (_mapIconCollection == null)
                {
                    _mapIconCollection = new MapIconCollection(_mapId, this);
                }
                return _mapIconCollection;
            }
        }

        /// <summary>
        /// False only between Create and the next GetPropertiesDialog call, which hands it to the
        /// dialog and sets it back to true.
        /// </summary>
        private bool isEditMode = true;

        /// <summary>
        /// Loads the picture into _image from the store that _isStoredInDatabase selects. On
        /// failure inside the guarded blocks, whatever was loaded is released and the exception is
        /// rethrown unchanged.
        /// </summary>
        public void LoadMapImage()
        {         
            ReleaseMapImage();

            if (_isStoredInDatabase)
                using (var dc = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    // Asks the server for the byte length first, so memory can be reserved before
                    // the bytes are fetched.
                    var result = dc.ExecuteQuery<int>("SELECT DATALENGTH(MapImage) FROM Map WHERE Map_ID = {0}", _mapId);

                    if (result != null)
                    {
                        try
                        {
                            // Converts bytes to megabytes: 2,621,440 bytes gives 2.5.
                            MapSize = Convert.ToDouble(result.First()) / Convert.ToDouble(1048576);

                            // Rounds up because MemoryFailPoint takes whole megabytes, so 2.5
                            // becomes 3. A zero-length image gives 0, which MemoryFailPoint
                            // rejects with an exception that the last catch rethrows.
                            int memoryBytes = Convert.ToInt32(Math.Ceiling(MapSize));

                            // MemoryFailPoint throws InsufficientMemoryException when the
                            // reservation cannot be met, before any image bytes are read. The
                            // reservation ends when the using block exits.
                            using (
                                new MemoryFailPoint(memoryBytes)){
                            var mapBytes = dc.Maps.Where(map => map.Map_ID == _mapId).Select(map => map.MapImage).First();

                            if (mapBytes != null)
                            {
                                byte[] arrayData = mapBytes.ToArray();
                                // The stream is left open because GDI+ needs the source stream of
                                // an Image made by FromStream for as long as that image is used.
                                MemoryStream ms = new MemoryStream(arrayData);
                                _image = Image.FromStream(ms);
                            }
                            }
                        }
                        catch (InsufficientMemoryException)
                        {
                            // Each catch frees whatever was loaded and rethrows with a bare throw,
                            // which keeps the original stack trace. The specific memory exceptions
                            // must come before the general catch.
                            ReleaseMapImage();

                            throw;
                        }
                        catch (OutOfMemoryException)
                        {
                            ReleaseMapImage();

                            throw;
                        }
                        catch (Exception)
                        {
                            ReleaseMapImage();

                            throw;
                        }
                    }
                }
            else
            {
                //Get the Fileshare Type:MapImageLocation 
                Fileshare[] fileshareCol = FileshareBO.GetFileshares();
                // First throws InvalidOperationException when no share of type MapImageLocation
                // exists. This lookup sits outside the try, so it propagates directly with _image
                // already released.
                Fileshare fileshareObject = fileshareCol.First(fileshareCheck => fileshareCheck.Type == FileshareTypeEnum.MapImageLocation);
                string filePath = Path.Combine(fileshareObject.Directory, FileName);
                FileInfo fileInfo = new FileInfo(filePath);
                // A missing file leaves the map with no image and MapSize at 0, and raises no
                // exception.
                if (fileInfo.Exists)
                {
                    try
                    {
                        MapSize = Convert.ToDouble(fileInfo.Length) / Convert.ToDouble(1048576);

                        // Reserves ten times the file's size in megabytes as room for the decoded
                        // bitmap. For example, a 2.5 MB file rounds to 3 and reserves 30 MB.
                        int memoryBytes = Convert.ToInt32(Math.Ceiling(MapSize)) * 10;

                        using (new MemoryFailPoint(memoryBytes))
                        {
                            // Image.FromFile keeps the file locked until the image is disposed.
                            // Copying into a new Bitmap and disposing the original frees the file,
                            // so Update can later save over the same path.
                            Image tempImage = Image.FromFile(filePath);
                            MapImage = new Bitmap(tempImage.Width, tempImage.Height);
                            Graphics graph = Graphics.FromImage(MapImage);
                            graph.DrawImage(tempImage, 0, 0);
                            tempImage.Dispose();
                        }
                    }
                    catch (InsufficientMemoryException)
                    {
                        ReleaseMapImage();

                        throw;
                    }
                    catch (OutOfMemoryException)
                    {
                        ReleaseMapImage();

                        throw;
                    }
                    catch (Exception)
                    {
                        ReleaseMapImage();

                        throw;
                    }
                }
            }
        }

        /// <summary>
        /// Can be called any number of times: it disposes only when an image is held, and always
        /// sets MapSize to 0.
        /// </summary>
        public void ReleaseMapImage()
        {
            if (_image != null)
            {
                _image.Dispose();
                _image = null;
            }
            MapSize = 0;
        }

        // remove any saved settings for this Map
        [Localizable(false)]
        private static void DeleteMapSettingsSavedInUserState(int mapId)
        {
            // For map 7 this builds the key fragment Map:MonitorTransMap:7 and passes it to
            // RemoveKeyFromAll.
            string fragment = "Map:" + typeof(MonitorTransMap).Name + ":" + mapId;

            Common.State.RemoveKeyFromAll(fragment);
        }

        /// <summary>
        /// Inserts the row through ID_MapCreate, then names the object after its parent collection
        /// and creates the base record and tree link. Parent must be an AccessBOCollection;
        /// otherwise the cast fails and is reported as a CreateDataException.
        /// </summary>
        public override void Create()
        {
            try
            {
                // Marks the next properties dialog as the one for a newly created map.
                isEditMode = false;
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_MapCreate", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter parameter = new SqlParameter("@Map_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parameter, _mapId);
                    cmd.Parameters.Add(parameter);

                    parameter = new SqlParameter("@FileName", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(parameter, _fileName);
                    cmd.Parameters.Add(parameter);

                    // No image or thumbnail is sent on create; only Update sends image bytes.
                    parameter = new SqlParameter("@MapImage", SqlDbType.Image);
                    parameter.IsNullable = true;
                    parameter.Value = DBNull.Value;
                    cmd.Parameters.Add(parameter);

                    parameter = new SqlParameter("@Thumbnail", SqlDbType.Image);
                    parameter.IsNullable = true;
                    parameter.Value = DBNull.Value;
                    cmd.Parameters.Add(parameter);

                    conn.Open();
                    cmd.ExecuteNonQuery();
                }

                string parentName = ((AccessBOCollection)Parent).ChildName;
                // For example, a parent child name of Maps and id 7 give the name Maps(ID: 7).
                Name = parentName + "(ID: " + _mapId + ")";
                Description = Constant.Description + parentName;

                base.Create();
                AssociateLinkNode(((AccessBOCollection)Parent).Link, TreeType.AccessComponent, false);
            } 
            catch (CreateDataException createException)
            {
                // An exception that is already a CreateDataException is passed on as it is, while
                // others are wrapped below so callers see one type. In both cases it is rethrown
                // only when the handler returns true; otherwise it is swallowed.
                if (AppContext.One.ExHandler.Handle(createException))
                    throw;
            }
            catch (Exception ex)
            {
                var createDataException = new CreateDataException(
                    ex, Constant.ExceptionFailAccessBoCreate,
                    GetType().Name);
                if (AppContext.One.ExHandler.Handle(createDataException))
                    throw createDataException;
            }
        }

        /// <summary>
        /// Loads FileName and the DBStore flag for _mapId. When no row comes back, both fields keep
        /// their current values and base.Read is not called.
        /// </summary>
        public override void Read()
        {
            try
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_MapRead", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter parameter = new SqlParameter("@Map_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parameter, _mapId);
                    cmd.Parameters.Add(parameter);

                    conn.Open();
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            _fileName = reader["FileName"].ToString();
                            _isStoredInDatabase = Convert.ToBoolean(reader["DBStore"]);
                            // base.Read runs only for an existing row. The Map(int) constructor
                            // relies on this to detect a missing map.
                            base.Read();
                        }
                    }
                }
            }
            catch (ReadDataException readException)
            {
                if (AppContext.One.ExHandler.Handle(readException))
                    throw;
            }
            catch (Exception ex)
            {
                var readDataException = new ReadDataException(
                    ex, Constant.ExceptionFailAccessBoRead,
                    GetType().Name);

                if (AppContext.One.ExHandler.Handle(readDataException))
                    throw readDataException;
            }
        }

        /// <summary>
        /// Writes the file name, image, thumbnail and storage flag through ID_MapUpdate, then
        /// updates the base record. Failures, including a missing MapImageLocation share, surface
        /// as UpdateDataException and are rethrown only if the handler agrees.
        /// </summary>
        public override void Update()
        {
            try
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_MapUpdate", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter parameter = new SqlParameter("@Map_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parameter, _mapId);
                    cmd.Parameters.Add(parameter);

                    parameter = new SqlParameter("@FileName", SqlDbType.NVarChar, 255);
                    SqlParamHelper.SetString(parameter, _fileName);
                    cmd.Parameters.Add(parameter);

                    parameter = new SqlParameter("@MapImage", SqlDbType.Image, int.MaxValue);
                    parameter.IsNullable = true;

                    if (_isStoredInDatabase)
                    {
                        if (_image != null)
                        {
                            // Database storage re-encodes the current image as JPEG at quality
                            // 100. The capacity taken from MapSize is only a starting size; the
                            // stream grows as the encoder writes.
                            using (var imageStream = new MemoryStream(Convert.ToInt32(Math.Ceiling(MapSize))))
                            {
                                ImageCodecInfo imageEncoder = ImageCodecInfo.GetImageEncoders().First(s => s.FormatID == ImageFormat.Jpeg.Guid);
                                EncoderParameters encoderParams = new EncoderParameters(1);
                                encoderParams.Param[0] = new EncoderParameter(Encoder.Quality, 100L);
                                _image.Save(imageStream, imageEncoder, encoderParams);
                                imageStream.Seek(0, SeekOrigin.Begin);
                                byte[] saveSize = imageStream.ToArray();
                                parameter.Value = saveSize;
                            }
                        }
                        else
                        {
                            parameter.Value = DBNull.Value;
                        }
                    }
                    else
                    {
                        // File storage leaves the column NULL and writes the image to FileName in
                        // the share. If the share directory does not exist, no file is written but
                        // the row is still updated.
                        parameter.Value = DBNull.Value;
                        //Get the Fileshare Type:MapImageLocation 
                        if (MapImage != null)
                        {
                            Fileshare[] fileshareCol = FileshareBO.GetFileshares();
                            Fileshare fileshareObject = fileshareCol.First(fileshareCheck => fileshareCheck.Type == FileshareTypeEnum.MapImageLocation);
                            if (Directory.Exists(fileshareObject.Directory))
                            {
                                string filePath = Path.Combine(fileshareObject.Directory, FileName);

                                MapImage.Save(filePath);
                            }
                        }
                    }

                    cmd.Parameters.Add(parameter);

                    parameter = new SqlParameter("@Thumbnail", SqlDbType.Image, int.MaxValue);

                    // In both storage modes the thumbnail is built from a copy of the image,
                    // passed with a 200 by 200 size and white. With no image, the thumbnail is
                    // NULL.
                    if (MapImage != null)
                    {
                        var bestFit = new BestFitImage();
                        parameter.Value = bestFit.BestFitToBuffer(new Bitmap(MapImage), new Size(200, 200), Color.White);
                    }
                    else
                    {
                        parameter.Value = DBNull.Value;
                    }

                    cmd.Parameters.Add(parameter);

                    // Sent as @DBStore alongside the image, so the row records which store holds
                    // the picture.
                    parameter = new SqlParameter("@DBStore", SqlDbType.Bit);
                    parameter.Value = _isStoredInDatabase;

                    cmd.Parameters.Add(parameter);

                    conn.Open();
                    cmd.ExecuteNonQuery();
                }

                base.Update();
            }
            catch (UpdateDataException updateException)
            {
                if (AppContext.One.ExHandler.Handle(updateException))
                    throw;
            }
            catch (Exception ex)
            {
                var updateDataException = new UpdateDataException(
                    ex, Constant.ExceptionFailAccessBoUpdate,
                    GetType().Name);

                if (AppContext.One.ExHandler.Handle(updateDataException))
                    throw updateDataException;
            }
        }

        /// <summary>
        /// Deletes in this order: the Map row, the indicator icons pointing at it, the base record,
        /// the icon collection and the saved user settings. An exception partway through stops the
        /// remaining steps.
        /// </summary>
        public override void Delete()
        {
            try
            {
                using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                {
                    SqlCommand cmd = new SqlCommand("ID_MapDelete", conn);
                    cmd.CommandType = CommandType.StoredProcedure;

                    SqlParameter parameter = new SqlParameter("@Map_ID", SqlDbType.SmallInt);
                    SqlParamHelper.SetInt(parameter, _mapId);
                    cmd.Parameters.Add(parameter);

                    conn.Open();
                    cmd.ExecuteNonQuery();

                    // Runs on the same open connection. Rows matching this object's Node_ID are
                    // moved to Map_ID -1 rather than deleted.
                    using (SqlCommand command = new SqlCommand(@"update Indicator_Icon
                                                        set Map_ID = -1
                                                        where Map_ID = @nodeId", conn))
                    {
                        command.Parameters.AddWithValue("@nodeId", Node_ID);

                        command.ExecuteNonQuery();
                    }

                    conn.Close();
                }

                base.Delete();

                // Builds the collection for the current _mapId if it does not exist yet, so its
                // icons can be deleted after the map row is gone.
                if (_mapIconCollection == null)
                {
                    _mapIconCollection = new MapIconCollection(_mapId, this);
                }

                _mapIconCollection.Delete();
                DeleteMapSettingsSavedInUserState(_mapId);
            }
            catch (DeleteDataException deleteException)
            {
                if (AppContext.One.ExHandler.Handle(deleteException))
                    throw;
            }
            catch (Exception ex)
            {
                var deleteDataException = new DeleteDataException(
                    ex, Constant.ExceptionFailAccessBoDelete,
                    GetType().Name);

                if (AppContext.One.ExHandler.Handle(deleteDataException))
                    throw deleteDataException;
            }
        }

        /// <summary>
        /// Hands the current edit flag to the dialog and resets it, so only the first dialog after
        /// Create opens with it false.
        /// </summary>
        public override PropertiesBase GetPropertiesDialog()
        {
            var mapProp = new MapProperties(this, isEditMode);
            isEditMode = true;
            return (mapProp);
        }



        /// <summary>
        /// Grants the permission only if every icon of a listed type passes its checks. An empty
        /// collection, or icons of unlisted types, leave the result true.
        /// </summary>
        public override bool UserHasComponentPermission(AccessPermissionType permissionType)
        {
            bool userhasPermission = true;

            //Getting the Icons from Database of Map.
            if (_mapIconCollection == null)
            {
                _mapIconCollection = new MapIconCollection(_mapId, this);
            }
            // Each branch first checks the group permission for the icon's node and type name. The
            // component-specific helper is called only when the result is still true, so it is
            // skipped once access is denied.
            foreach (MapIcon mapobject in (CollectionBase)_mapIconCollection)
            {
                if (mapobject is AccessAreaMapIcon)
                {
                    userhasPermission &= GroupSecurity.UserHasObjectPermission(mapobject.MapIconNodeId, typeof(AccessArea).ToString(), permissionType);
                }
                else if (mapobject is ControlPointMapIcon)
                {
                    userhasPermission &= GroupSecurity.UserHasObjectPermission(mapobject.MapIconNodeId, typeof(ControlPoint).ToString(), permissionType);
                    if (userhasPermission)
                        userhasPermission &= SecurityPermissionHelper.UserHasComponentPermissionForControlPoint(mapobject.MapIconNodeId, permissionType);
                }
                else if (mapobject is DoorMapIcon)
                {
                    userhasPermission &= GroupSecurity.UserHasObjectPermission(mapobject.MapIconNodeId, typeof(Door).ToString(), permissionType);
                    if (userhasPermission)
                        userhasPermission &= SecurityPermissionHelper.UserHasComponentPermissionForDoor(mapobject.MapIconNodeId, permissionType, false);
                }
                else if (mapobject is ElevatorMapIcon)
                {
                    userhasPermission &= GroupSecurity.UserHasObjectPermission(mapobject.MapIconNodeId, typeof(Elevator).ToString(), permissionType);
                    if (userhasPermission)
                        userhasPermission &= SecurityPermissionHelper.UserHasComponentPermissionForElevator(mapobject.MapIconNodeId, permissionType);
                }
                else if (mapobject is MonitorPointMapIcon)
                {
                    userhasPermission &= GroupSecurity.UserHasObjectPermission(mapobject.MapIconNodeId, typeof(MonitorPoint).ToString(), permissionType);
                    if (userhasPermission)
                        userhasPermission &= SecurityPermissionHelper.UserHasComponentPermissionForMonitorPoint(mapobject.MapIconNodeId, permissionType);
                }
                else if (mapobject is SCPMapIcon)
                {
                    userhasPermission &= GroupSecurity.UserHasObjectPermission(mapobject.MapIconNodeId, typeof(SCP).ToString(), permissionType);
                    if (userhasPermission)
                        userhasPermission &= SecurityPermissionHelper.UserHasComponentPermissionForController(mapobject.MapIconNodeId, permissionType);
                }
                else if (mapobject is SIOMapIcon)
                {
                    userhasPermission &= GroupSecurity.UserHasObjectPermission(mapobject.MapIconNodeId, typeof(SIO).ToString(), permissionType);
                    if (userhasPermission)
                        userhasPermission &= SecurityPermissionHelper.UserHasComponentPermissionForSio(mapobject.MapIconNodeId, permissionType);
                }
                else if (mapobject is DoorGroupMapIcon)
                {
                    userhasPermission &=
                                GroupSecurity.UserHasObjectPermission(mapobject.MapIconNodeId,typeof(DoorGroup).ToString(),
                                permissionType);
                    if (userhasPermission)
                        userhasPermission &=
                            SecurityPermissionHelper.UserHasComponentPermissionForDoorGroup(mapobject.MapIconNodeId,
                                permissionType);
                }

                else if (mapobject is ElevatorGroupMapIcon)
                {
                    userhasPermission &=
                        GroupSecurity.UserHasObjectPermission(mapobject.MapIconNodeId,typeof(ElevatorGroup).ToString(),
                            permissionType);
                    if (userhasPermission)
                        userhasPermission &=
                            SecurityPermissionHelper.UserHasComponentPermissionForElevatorGroup(mapobject.MapIconNodeId,
                                permissionType);
                }

                else if (mapobject is AlarmPointGroupMapIcon)
                {
                    userhasPermission &=
                      GroupSecurity.UserHasObjectPermission(mapobject.MapIconNodeId, typeof(AlarmPointGroup).ToString(),
                          permissionType);
                    if (userhasPermission)
                        userhasPermission &=
                            SecurityPermissionHelper.UserHasComponentPermissionForAlarmPointGroup(mapobject.MapIconNodeId,
                                permissionType);
                }

                else if (mapobject is MonitorPointGlobalGroupMapIcon)
                {
                    userhasPermission &=
                      GroupSecurity.UserHasObjectPermission(mapobject.MapIconNodeId,typeof(MonitorPointGlobal).ToString(),
                          permissionType);
                    if (userhasPermission)
                        userhasPermission &=
                            SecurityPermissionHelper.UserHasComponentPermissionForGlobalGroupMonitorPoint(mapobject.MapIconNodeId,
                                permissionType);
                }
                else if (mapobject is ControlPointGroupMapIcon)
                {
                    userhasPermission &=
                      GroupSecurity.UserHasObjectPermission(mapobject.MapIconNodeId,
                          typeof(ControlPointGlobal).ToString(), permissionType);
                    if (userhasPermission)
                        userhasPermission &=
                            SecurityPermissionHelper.UserHasComponentPermissionForGlobalGroupControlPoint(mapobject.MapIconNodeId,
                                permissionType);
                }

                // The result is an AND over the icons, so once false it cannot become true again,
                // and the loop stops at the first denial. For example, a permitted door icon
                // followed by a denied SCP icon returns false without checking any later icons.
                if (userhasPermission == false)
                {
                    break;
                }
            }
            return userhasPermission;
        }
    }
}

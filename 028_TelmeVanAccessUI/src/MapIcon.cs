/*
 * Abstract base for an icon placed on a map. It stores its own row in the Map_Icons table through
 * the data context in Create, Read, Update and Delete, and loads a lookup from display state to
 * icon id through a stored procedure. It draws itself onto a Graphics surface, with optional
 * rotation, a name label and a highlight frame with a resize grip, and it hit-tests points against
 * those bounds. Both constructors load or take the icon's data first, then attach a leaf LinkNode
 * under the parent collection's link, and then fill the state-icon table. Subclasses supply the
 * hardware filter, the status request, the action dialog and the accepted reply types; the shared
 * status-event handler switches StateIcon when a report names this icon's node.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using TelmeVan.Access.Common;
using TelmeVan.Access.Common.Helper;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using TelmeVan.Data;
using TelmeVan.Data.Framework;
using TelmeVan.Data.SqlClient;
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.HardwareStatusing;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// The parent passed to either constructor must be a MapIconCollection, because both
    /// constructors cast it to that type to reach its Link, and the first one also reads its MapId.
    /// </summary>
    public abstract class MapIcon : AccessBO
    {
        #region Private Member Variables
        /// <summary>
        /// Width and height, in pixels, that the first constructor gives the icon before calling
        /// ReadCreateIfAbsent.
        /// </summary>
        private const int DEFAULT_SIZE = 32;

        /// <summary>
        /// A value of -1 marks an id as unset. Read also writes -1 back whenever a nullable column
        /// is null. The sub type id has no such default and starts at 0.
        /// </summary>
        private short _mapIconId = -1;
        private short _mapId = -1;
        protected short _mapIconNodeId = -1;
        protected short _mapIconNamespaceId = -1;
        private short _mapIconSubTypeId;
        private short _mapIconScpId = -1;
        private short _xPosition;
        private short _yPosition;
        /// <summary>
        /// While this is -1, the StateIcon getter falls back to the icon mapped for display state
        /// 0.
        /// </summary>
        private int _stateIcon = -1;
        private int _mercuryIndex = -1;
        private short _drillDownMapId = -1;

        /// <summary>
        /// Maps a display state id to an icon id. ChildrenInit creates it and LoadIconTable fills
        /// it, so IconByState relies on a constructor having run.
        /// </summary>
        private Dictionary<short, short> _mapDisplayStateToIconId;

        private Size _size = Size.Empty;
        /// <summary>
        /// Only Draw assigns this, and only while Highlight is set, so it stays Empty until the
        /// first highlighted draw. It is not cleared when Highlight is turned off, so it keeps the
        /// last grip drawn.
        /// </summary>
        private Rectangle _gripRectangle = Rectangle.Empty;
        /// <summary>
        /// The Location, XPosition and YPosition setters keep this in step with _xPosition and
        /// _yPosition.
        /// </summary>
        private Point _location;
        /// <summary>
        /// Hidden makes Draw skip the name label altogether.
        /// </summary>
        private LabelPosition _labelPosition = LabelPosition.Hidden;

        /// <summary>
        /// CanUnsubscribe checks the event client's availability through this object.
        /// </summary>
        protected IAsi _asi;
        protected MapIconTypeEnum _type;
        /// <summary>
        /// Rotation in degrees. Draw applies it to both the image and the highlight frame. Read and
        /// Update carry it to and from the RotateAngle column.
        /// </summary>
        private float _RotateAngle;
        #endregion
        #region Properties
        public Size Size
        {
            get
            {
                return _size;
            }
            set
            {
                _size = value;
            }
        }

        public LabelPosition LabelPosition
        {
            get { return _labelPosition; }
            set { _labelPosition = value; }
        }
        
        public MapIconSize IconSize { get; set; }

        /// <summary>
        /// The setter casts both coordinates to short and, unlike XPosition and YPosition, does not
        /// clamp negative values to 0.
        /// </summary>
        public Point Location
        {
            get
            {
                return _location;
            }
            set
            {
                _location = value;
                _xPosition = (short)_location.X;
                _yPosition = (short)_location.Y;
            }
        }

        public bool Highlight { get; set; }

        /// <summary>
        /// Gets or sets the current state icon identifier for this instance.
        /// </summary>
        /// <value>The state icon.</value>
        public int StateIcon
        {
            // If no state has been set and display state 0 has no mapping either, IconByState
            // returns -1, so the getter returns -1 as well.
            get
            {
                if (_stateIcon == -1)
                    return IconByState(0);
                else
                    return _stateIcon;
            }
            set
            {
                _stateIcon = value;
            }
        }

        /// <summary>
        /// Gets or sets the tool tip.
        /// </summary>
        /// <value>The tool tip.</value>
        public string ToolTip { get; set; }

        public MapIconTypeEnum Type
        {
            get { return _type; }
            set { _type = value; }
        }

        public short MapIconId
        {
            get { return _mapIconId; }
        }

        public short MapId
        {
            get { return _mapId; }
            set { _mapId = value; }
        }

        public short MapIconNodeId
        {
            get { return _mapIconNodeId; }
            set { _mapIconNodeId = value; }
        }

        public short MapIconNamespaceId
        {
            get { return _mapIconNamespaceId; }
            set { _mapIconNamespaceId = value; }
        }

        public string MapIconUiId { get; set; }
        public short MapIconSubTypeId
        {
            get { return _mapIconSubTypeId; }
            set { _mapIconSubTypeId = value; }
        }

        public short MapIconScpId
        {
            get { return _mapIconScpId; }
            set { _mapIconScpId = value; }
        }

        /// <summary>
        /// Create and Update write this value to the MercuryIndex column, and Read loads it back,
        /// using -1 when the column is null.
        /// </summary>
        public int MapIconMercuryIndex
        {
            get { return _mercuryIndex; }
            set { _mercuryIndex = value; }
        }
        public short XPosition
        {
            get { return _xPosition; }
            // A negative value is raised to 0 before it is stored, so -5 becomes 0. Because of
            // this, Read turns a null X column into 0. The setter also updates _location.X.
            set
            {
                if (value < 0)
                {
                    value = 0;
                }
                _xPosition = value;
                _location.X = value;
            }
        }

        public short YPosition
        {
            get { return _yPosition; }
            // Same clamping as XPosition: negatives become 0, and _location.Y is kept in step.
            set
            {
                if (value < 0)
                {
                    value = 0;
                }
                _yPosition = value;
                _location.Y = value;
            }
        }

        /// <summary>
        /// The setter stores the value as given, without the wrapping that RotateRight and
        /// RotateLeft apply.
        /// </summary>
        public float RotateAngle
        {
            get { return _RotateAngle; }
            set { _RotateAngle = value; }
        }

        public int MapWidth { get; set; }
        public int MapHeight { get; set; }
        public string MapPointName { get; set; }
        #endregion
        #region Constructors and Destructors
        /// <summary>
        /// Builds the icon from its database id inside a MapIconCollection. The map id comes from
        /// the collection, and databaseId is cast to short.
        /// </summary>
        public MapIcon(int databaseId, object parent)
            : base(databaseId, parent)
        {
            MapIconCollection parentCollection = (MapIconCollection)parent;

            _mapId = (short)parentCollection.MapId;
            _mapIconId = (short)databaseId;
            _size = new Size(DEFAULT_SIZE, DEFAULT_SIZE);
            // This call must come before the LinkNode is built, because the node copies Node_ID,
            // Name, Description, DefaultIcon and the timestamps from this object.
            ReadCreateIfAbsent();

            LinkNode parentLink = parentCollection.Link;

            _linkNode = new LinkNode()
                            {
                                Id = this.Node_ID,
                                Name = this.Name,
                                Description = this.Description,
                                IconId = this.DefaultIcon,
                                NamespaceId = this.NameSpaceID,
                                Type = TreeType.Leaf,
                                UiId = this.GetType().FullName,
                                Parent = parentLink,
                                CreatedDateTime = this.CreatedTimeStamp,
                                ModifiedDateTime = this.Modified_TimeStamp,
                                IsTreeNode = false,
                                IsExpanded = false,
                                IsSystemGenerated = false,
                                IsCollection = false,
                                AccessObjectLink = this,
                            };
            // Registers the icon as a leaf child of the collection's link node, with
            // AccessObjectLink pointing back to this object.
            parentLink.Children.Add(_linkNode);

            // LoadIconTable does nothing while the namespace id is still -1, so that id must be
            // set before this call.
            ChildrenInit();
            // Rebuilds the point from the stored coordinates, because reading sets _xPosition and
            // _yPosition.
            _location = new Point(_xPosition, _yPosition);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="MapIcon"/> class.
        /// </summary>
        /// <param name="databaseId">The database id.</param>
        /// <param name="mapId">The map id.</param>
        /// <param name="drillDownMapId">The identifier of the drill down map ID.</param>
        /// <param name="mapIconNodeId">The map icon node id.</param>
        /// <param name="mapIconNamespaceId">The map icon namespace id.</param>
        /// <param name="mapIconSubTypeId">The map icon sub type id.</param>
        /// <param name="mapIconScpId">The map icon SCP id.</param>
        /// <param name="xPosition">The x position.</param>
        /// <param name="yPosition">The y position.</param>
        /// <param name="height">The height.</param>
        /// <param name="width">The width.</param>
        /// <param name="labelPosition">The label position.</param>
        /// <param name="parent">The parent.</param>
        public MapIcon(
            int databaseId,
            short mapId,
            short drillDownMapId,
            short mapIconNodeId,
            short mapIconNamespaceId,
            short mapIconSubTypeId,
            short mapIconScpId,
            short xPosition,
            short yPosition,
            int height,
            int width,
            int labelPosition,
            object parent)
            : base(databaseId, parent)
        {
            // Takes every value from the caller instead of querying the Map_Icons row.
            _mapIconId = (short)databaseId;
            _mapId = mapId;
            _drillDownMapId = drillDownMapId;
            _mapIconNodeId = mapIconNodeId;
            _mapIconNamespaceId = mapIconNamespaceId;
            _mapIconSubTypeId = mapIconSubTypeId;
            _mapIconScpId = mapIconScpId;
            // Goes through the property setters, so a negative coordinate is clamped to 0.
            this.XPosition = xPosition;
            this.YPosition = yPosition;
            // Size takes width first, then height, which is the reverse of the parameter order.
            _size = new Size(width, height);
            // The integer is cast to the enum without checking it. Any value other than Hidden or
            // Above draws the label below the icon.
            _labelPosition = (LabelPosition)labelPosition;
            // base.Read() calls the AccessBO implementation directly and skips this class's Read
            // override, so the Map_Icons row is not queried again.
            base.Read();
            LinkNode parentLink = ((MapIconCollection)parent).Link;

            _linkNode = new LinkNode()
            {
                Id = this.Node_ID,
                Name = this.Name,
                Description = this.Description,
                IconId = this.DefaultIcon,
                NamespaceId = this.NameSpaceID,
                Type = TreeType.Leaf,
                UiId = this.GetType().FullName,
                Parent = parentLink,
                CreatedDateTime = this.CreatedTimeStamp,
                ModifiedDateTime = this.Modified_TimeStamp,
                IsTreeNode = false,
                IsExpanded = false,
                IsSystemGenerated = false,
                IsCollection = false,
                AccessObjectLink = this,
            };
            parentLink.Children.Add(_linkNode);

            ChildrenInit();
            // Only this constructor sets MapIconUiId, resolving it from the namespace id.
            MapIconUiId = NameSpace.GetUiId(MapIconNamespaceId);
            _location = new Point(xPosition, yPosition);
        }
        #endregion
        #region Methods

        /// <summary>
        /// Create a map icon.
        /// </summary>
        public override void Create()
        {
            // Inserts a new Map_Icons row from the current fields, then names the icon after the
            // parent collection's ChildName before calling base.Create. RotateAngle is not in the
            // inserted row; Update writes it.
            try
            {
                string parentName;
                using (PremisysDataContext context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    Map_Icon mapIcon = new Map_Icon();
                    mapIcon.Map_Icon_ID = _mapIconId;
                    mapIcon.Map_ID = _mapId;
                    mapIcon.Node_ID = _mapIconNodeId;
                    mapIcon.NameSpace_ID = _mapIconNamespaceId;
                    mapIcon.SubType_ID = _mapIconSubTypeId;
                    mapIcon.SCP_ID = _mapIconScpId;
                    mapIcon.X = _xPosition;
                    mapIcon.Y = _yPosition;
                    mapIcon.Height = Size.Height;
                    mapIcon.Width = Size.Width;
                    mapIcon.LabelPosition = (int)this.LabelPosition;
                    mapIcon.IconType = (int)this.Type;
                    mapIcon.MercuryIndex = this.MapIconMercuryIndex;

                    context.Map_Icons.InsertOnSubmit(mapIcon);
                    context.SubmitChanges();
                }
                parentName = ((AccessBOCollection)this.Parent).ChildName;
                // For example, a ChildName of "Door" and id 7 give the name "Door(ID: 7)".
                Name = parentName + "(ID: " + _mapIconId + ")";
                Description = Constant.Description + parentName;
                base.Create();
            }
            catch (CreateDataException createDataEx)
            {
                // The exception handler decides whether to rethrow. When Handle returns false, the
                // error is swallowed and Create simply returns.
                if (AppContext.One.ExHandler.Handle(createDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                // Any other exception is wrapped in a CreateDataException and passed to the same
                // handler.
                CreateDataException createDataEx
                    = new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate, GetType().Name);

                if (AppContext.One.ExHandler.Handle(createDataEx)) { throw createDataEx; }
            }
        }

        /// <summary>
        /// Read a map icon.
        /// </summary>
        public override void Read()
        {
            try
            {
                using (PremisysDataContext context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    IQueryable<Map_Icon> mapIcons =
                        from mapIcon in context.Map_Icons
                        where mapIcon.Map_Icon_ID == _mapIconId
                        select mapIcon;

                    // Fields are loaded only when exactly one row matches. With zero or several
                    // matches the object is left as it was, and base.Read is skipped.
                    if (mapIcons.Count() == 1)
                    {
                        Map_Icon mapIcon = mapIcons.First();
                        _mapIconId = mapIcon.Map_Icon_ID;
                        _mapId = mapIcon.Map_ID ?? -1;
                        _mapIconNodeId = mapIcon.Node_ID ?? -1;
                        _mapIconNamespaceId = mapIcon.NameSpace_ID ?? -1;
                        _mapIconSubTypeId = mapIcon.SubType_ID ?? -1;
                        _mapIconScpId = mapIcon.SCP_ID ?? -1;
                        // A null column becomes -1 cast to the enum type, which may match no named
                        // member.
                        _labelPosition = (LabelPosition)mapIcon.LabelPosition.GetValueOrDefault(-1);
                        _type = (MapIconTypeEnum)mapIcon.IconType.GetValueOrDefault(-1);
                        _mercuryIndex = mapIcon.MercuryIndex.GetValueOrDefault(-1);
                        XPosition = mapIcon.X ?? -1;
                        YPosition = mapIcon.Y ?? -1;
                        // Size takes width first. A null width or height becomes -1.
                        _size = new System.Drawing.Size(mapIcon.Width ?? -1, mapIcon.Height ?? -1);
                        _RotateAngle = (float)mapIcon.RotateAngle;
                        
                        // Base data is read only after this class's fields are loaded.
                        base.Read();
                    }
                }
            }
            catch (ReadDataException readDataEx)
            {
                if (AppContext.One.ExHandler.Handle(readDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                ReadDataException readDataEx
                    = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, GetType().Name);

                if (AppContext.One.ExHandler.Handle(readDataEx)) { throw readDataEx; }
            }
        }

        /// <summary>
        /// Update the map icon.
        /// </summary>
        public override void Update()
        {
            try
            {
                using (PremisysDataContext context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    IQueryable<Map_Icon> mapIcons =
                        from mapIcon in context.Map_Icons
                        where mapIcon.Map_Icon_ID == _mapIconId
                        select mapIcon;

                    // The same exactly-one rule as Read applies. Unlike Read, however, base.Update
                    // still runs when no row matched.
                    if (mapIcons.Count() == 1)
                    {
                        Map_Icon mapIcon = mapIcons.First();
                        mapIcon.Map_ID = _mapId;
                        mapIcon.Node_ID = _mapIconNodeId;
                        mapIcon.NameSpace_ID = _mapIconNamespaceId;
                        mapIcon.SubType_ID = _mapIconSubTypeId;
                        mapIcon.SCP_ID = _mapIconScpId;
                        mapIcon.X = _xPosition;
                        mapIcon.Y = _yPosition;
                        mapIcon.Height = Size.Height;
                        mapIcon.Width = Size.Width;
                        mapIcon.LabelPosition = (int)this.LabelPosition;
                        mapIcon.IconType = (int)this.Type;
                        mapIcon.MercuryIndex = this.MapIconMercuryIndex;
                        // Update writes the rotation to the row, which Create does not.
                        mapIcon.RotateAngle = (double)this._RotateAngle;

                        context.SubmitChanges();
                    }
                }
                base.Update();
            }
            catch (UpdateDataException updateDataEx)
            {
                if (AppContext.One.ExHandler.Handle(updateDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                UpdateDataException updateDataEx
                    = new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate, GetType().Name);

                if (AppContext.One.ExHandler.Handle(updateDataEx)) { throw updateDataEx; }
            }
        }

        /// <summary>
        /// Draw the image passed in to the given graphics object at the location and size.
        /// </summary>
        /// <param name="g">Graphics object to draw on.</param>
        /// <param name="img">Image to draw.</param>
        public void Draw(Graphics g, Image img)
        {
            // Draws the image, or a green placeholder, then the optional label, then the optional
            // highlight frame, in that order, so each later part is painted over the earlier ones.
            if (img != null)
            {
                g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBilinear;
                if (RotateAngle != 0)
                {
                    // The image is first scaled to Size and then rotated. The rotated bitmap can
                    // be larger than Size, so it is drawn at its own size and not stretched.
                    using var scaled = new Bitmap(img, Size);
                    using var rotated = ImageHelper.RotateImage(scaled, RotateAngle);
                    // Half the growth is taken off the position so the rotation stays centred on
                    // the icon. For example, a 32x32 icon whose rotated bitmap is 46x46 gives an
                    // augment of (14,14) and is drawn 7 pixels up and to the left.
                    var augment = new Point(rotated.Width - Size.Width, rotated.Height - Size.Height);
                    g.DrawImage(rotated, new System.Drawing.Point(this.Location.X - (augment.X / 2), this.Location.Y - (augment.Y / 2)));
                }
                else
                {
                    g.DrawImage(img, this.Location.X, this.Location.Y, this.Size.Width, this.Size.Height);                    
                }
            }
            else
            {
                // With no image, a green filled rectangle of the icon's size stands in for it.
                SolidBrush brush = new SolidBrush(Color.Green);
                g.FillRectangle(brush, new Rectangle(Location, Size));
                brush.Dispose();
            }

            if (LabelPosition != LabelPosition.Hidden)
            {
                Font font = new Font(FontFamily.GenericSansSerif, 10.0f, GraphicsUnit.Pixel);
                Brush drawBrush = new SolidBrush(Color.Black);
                SizeF strSize = g.MeasureString(Name, font);
                // The label is centred horizontally on the icon. For example, an icon at (100,50)
                // of size 32x32 with text 40x12 gives left = 116 - 20 = 96.
                int left = Location.X + (Size.Width / 2);
                int leftAdjust = (int)strSize.Width / 2;

                // Below is the default. With the example numbers, top is 50 + 32 + 5 = 87, and for
                // Above it is 50 - 12 - 5 = 33.
                float top = Location.Y + Size.Height + 5;

                switch (LabelPosition)
                {
                    case LabelPosition.Above:
                        top = Location.Y - strSize.Height - 5;
                        break;
                    case LabelPosition.Below:
                        top = Location.Y + Size.Height + 5;
                        break;
                }

                PointF strPoint = new PointF(left - leftAdjust, top);

                // A white box the size of the measured text is filled behind the label so it stays
                // readable over the map.
                g.FillRectangle(new SolidBrush(Color.White), new Rectangle(Point.Round(strPoint), Size.Round(strSize)));
                g.DrawString(Name, font, drawBrush, strPoint);
            }

            if (Highlight)
            {
                Pen drawPen = new Pen(Color.Red, 1);
                drawPen.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDot;

                var selection = new Rectangle(Location, Size);
                
                // Integer division happens before the conversion to float, so an odd width loses
                // half a pixel from the centre point.
                float cx = selection.Width / 2;
                float cy = selection.Height / 2;

                var matrix = new System.Drawing.Drawing2D.Matrix();
                matrix.RotateAt(RotateAngle, new PointF(selection.Left + cx, selection.Top + cy) );

                // Assigning the transform replaces any transform already set on the Graphics
                // object. The rectangle and grip drawn next rotate about the icon's centre,
                // matching the rotated image.
                g.Transform = matrix;                

                g.DrawRectangle(drawPen, new Rectangle(Location, Size));
                drawPen.Dispose();

                Rectangle bounds = new Rectangle(Location, Size);
                // The 5x5 grip starts 3 pixels inside the bottom-right corner, so it straddles the
                // corner by 2 pixels.
                Point gripPoint = new Point(bounds.Right - 3, bounds.Bottom - 3);

                _gripRectangle = new System.Drawing.Rectangle(gripPoint, new System.Drawing.Size(5, 5));
                g.FillRectangle(new SolidBrush(Color.White), _gripRectangle);
                g.DrawRectangle(new System.Drawing.Pen(Color.Black), _gripRectangle);

                // The grip's stored bounds are converted to the axis-aligned box around its
                // rotated position, so InGripBounds tests where the grip actually appears on
                // screen.
                _gripRectangle = ImageHelper.BoundingBox(_gripRectangle, matrix);

                // Resetting the transform keeps later drawing on the same Graphics object from
                // being rotated.
                g.ResetTransform();
            }
        }

        /// <summary>
        /// State icons Init.
        /// </summary>
        private void ChildrenInit()
        {
            // The dictionary is created only once. LoadIconTable clears and refills it on each
            // call.
            if (_mapDisplayStateToIconId == null)
            {
                _mapDisplayStateToIconId = new Dictionary<short, short>();
            }

            LoadIconTable();
        }

        /// <summary>
        /// Determines whether the specified point is contained within the icon's bounds.
        /// </summary>
        /// <param name="point">Point to check for bounds.</param>
        /// <returns>True if the point is within the icon, otherwise false.</returns>
        public bool InBounds(Point point)
        {
            // Tests the unrotated icon rectangle, plus the grip's last drawn bounds.
            Rectangle r = new Rectangle(Location, Size);
            return r.Contains(point) || InGripBounds(point);
        }

        public bool InGripBounds(Point point)
        {
            return _gripRectangle.Contains(point);            
        }

        /// <summary>
        /// Loads the icon lookup table into the member dictionary.
        /// </summary>
        public void LoadIconTable()
        {
            try
            {
                // While the namespace id is -1, the query is skipped and the existing mappings are
                // kept, which is an empty table right after construction.
                if (_mapIconNamespaceId != -1)
                {
                    DataSet ds = null;

                    // read the icon states for the namespace and sub type
                    using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
                    {
                        SqlCommand readCmd = new SqlCommand("ID_IconStateRead", conn);
                        readCmd.CommandType = CommandType.StoredProcedure;
                        SqlParameter parameter = new SqlParameter("@NameSpace_ID", SqlDbType.SmallInt);
                        SqlParamHelper.SetInt(parameter, _mapIconNamespaceId);
                        readCmd.Parameters.Add(parameter);
                        parameter = new SqlParameter("@SubType_ID", SqlDbType.SmallInt);
                        SqlParamHelper.SetInt(parameter, _mapIconSubTypeId);
                        readCmd.Parameters.Add(parameter);
                        SqlDataAdapter adapter = new SqlDataAdapter(readCmd);
                        ds = new DataSet("IconState");
                        conn.Open();

                        // load the data using the command which we just set up
                        adapter.Fill(ds);
                    }

                    // Clearing happens only after the fill succeeds, so if the query fails the
                    // previous mappings stay in place.
                    _mapDisplayStateToIconId.Clear();

                    // map each display state to its icon
                    if (ds.Tables[0] != null)
                    {
                        for (int i = 0; i < ds.Tables[0].Rows.Count; i++)
                        {
                            DataRow dr = ds.Tables[0].Rows[i];

                            // A repeated Display_State_ID makes Add throw. The catch below then
                            // wraps that error as a read failure, and the rows added before the
                            // duplicate remain.
                            _mapDisplayStateToIconId.Add(
                                                        Convert.ToInt16(dr["Display_State_ID"]),
                                                        Convert.ToInt16(dr["Icon_ID"])
                                                        );
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Every failure, including a conversion error on a column value, is reported as a
                // ReadDataException. It is rethrown only when the handler asks for it.
                ReadDataException readDataEx =
                    new ReadDataException(ex, Constant.ExceptionFailAccessBoRead, GetType().Name);

                if (AppContext.One.ExHandler.Handle(readDataEx))
                {
                    throw readDataEx;
                }
            }
        }

        /// <summary>
        /// Gets the icon for the given display state.
        /// </summary>
        /// <param name="displayState">State of the display.</param>
        /// <returns>The icon id, or -1 when the state has no icon.</returns>
        public short IconByState(short displayState)
        {
            // Returns -1 for a display state with no mapping, which is also what the StateIcon
            // getter falls back on.
            if (_mapDisplayStateToIconId.ContainsKey(displayState))
                return _mapDisplayStateToIconId[displayState];
            else
                return -1;
        }

        /// <summary>
        /// Delete the child access bo.
        /// </summary>
        public override void Delete()
        {
            // Removes every row with this icon id (zero matches is not an error), then runs
            // base.Delete. It uses the same handler-decides-rethrow pattern as Create.
            try
            {
                using (PremisysDataContext context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
                {
                    context.Map_Icons.DeleteAllOnSubmit(
                        from mapIcons in context.Map_Icons
                        where mapIcons.Map_Icon_ID == _mapIconId
                        select mapIcons
                    );

                    context.SubmitChanges();
                }
                base.Delete();
            }
            catch (DeleteDataException deleteDataEx)
            {
                if (AppContext.One.ExHandler.Handle(deleteDataEx))
                {
                    throw;
                }
            }
            catch (Exception ex)
            {
                // Non-delete exceptions are written to the trace before they are wrapped.
                ex.WriteToTrace();
                DeleteDataException deleteDataEx =
                    new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete, GetType().Name);

                if (AppContext.One.ExHandler.Handle(deleteDataEx)) { throw deleteDataEx; }
            }
        }

        /// <summary>
        /// Read the namespace.
        /// </summary>
        public override void ReadNamespace()
        {
            // Looks up the node using the MapIcon type name, not the subclass name. This method
            // has no catch, so errors propagate, and First throws when the lookup returns no rows.
            using (PremisysDataContext context = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                this.NameSpaceID =
                    context.ID_NodeRead(
                    typeof(MapIcon).ToString(),
                    Node_ID,
                    (short)0).First().NameSpace_ID;
            }
        }

        public override PropertiesBase GetPropertiesDialog()
        {
            return new MapIconProperties(this);
        }
        #endregion

        #region Property Functions
        /// <summary>
        /// Negative angles restart at 0. The step from settings is added, and any result of 360 or
        /// more wraps to exactly 0. For example, with a step of 90, 270 becomes 0; with a step of
        /// 50, 340 becomes 0, not 30.
        /// </summary>
        public void RotateRight()
        {
            if (_RotateAngle < 0)
            {
                _RotateAngle = 0;
            }

            _RotateAngle += TelmeVan.AccessUI.Properties.Settings.Default.MapIconRotationStep;

            if (_RotateAngle >= 360)
            {
                _RotateAngle = 0;
            }
        }

        /// <summary>
        /// An angle of 0 or less is treated as 360 before the step is subtracted, and a negative
        /// result is clamped to 0. For example, with a step of 90, 0 becomes 270; with a step of
        /// 50, 30 becomes 0.
        /// </summary>
        public void RotateLeft()
        {
            if (_RotateAngle <= 0)
            {
                _RotateAngle = 360;
            }

            _RotateAngle -= TelmeVan.AccessUI.Properties.Settings.Default.MapIconRotationStep;

            if (_RotateAngle < 0)
            {
                _RotateAngle = 0;
            }
        }
        #endregion

        /// <summary>
        /// Subclasses describe which hardware status reports concern them.
        /// </summary>
        public abstract TelmeVan.Access.Eventing.HardwareStatusing.AccessHardwareStatusFilterSpec GetFilterSpec();

        /// <summary>
        /// Subclasses send a status request for their hardware through the given object.
        /// </summary>
        public abstract void RequestStatus(IAsi _Asi);

        protected override string GetNameString()
        {
            // Returns the MapIcon type name for every subclass, matching the type name
            // ReadNamespace passes.
            return typeof(MapIcon).FullName.ToString();
        }

        /// <summary>
        /// Subclasses show their own action dialog using the given image list and main form
        /// methods.
        /// </summary>
        public abstract void ShowActionDialog(ImageList imgList, IMainFormAccessMethods methods);

        /// <summary>
        /// The base version ignores both arguments and allows unsubscribing only while the event
        /// client is available.
        /// </summary>
        protected virtual bool CanUnsubscribe(MercurySCPReplyType replyType, SCPReplyStatusReportBase report)
        {
            return _asi.EventClient.IsAvailable;
        }

        /// <summary>
        /// Only reply types accepted by the subclass are handled. The reply data is cast to
        /// SCPReplyStatusReportBase, and an icon changes its StateIcon only when the report's
        /// database id matches its node id, so every other icon ignores the event.
        /// </summary>
        protected virtual void EventClient_HardwareStatusEventReceived(object sender, AccessHardwareStatusEventArgs args, AccessHardwareStatusEvent statusEvent)
        {
            if (ValidReportType(statusEvent.ReplyType))
            {
                var data = (SCPReplyStatusReportBase)statusEvent.Reply.ReplyData;

                if (MapIconNodeId == data.StatusObject.DatabaseId)
                    StateIcon = data.StatusObject.StatusIcon;
            }
        }

        /// <summary>
        /// Filters status events before EventClient_HardwareStatusEventReceived reads the reply
        /// data.
        /// </summary>
        protected abstract bool ValidReportType(MercurySCPReplyType replyType);
    }
}

using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Forms;
using TorviTra.Enums;
using TorviTra.Helpers;
using TorviTra.Properties;
using TorviTra.UI.Commands.Interfaces;
using Keyboard = System.Windows.Input.Keyboard;
using Key = System.Windows.Input.Key;

namespace TorviTra.UI.WinFormControls
{
    public class VideoPictureBox: PictureBox
    {
        /// <summary>
        /// Enabled while a Ctrl or Alt key is held; IsZoomKeyPressed rewrites it on every call.
        /// While Enabled, mouse moves and presses do not pan or tilt.
        /// </summary>
        private ZoomMode _controlZoomMode = ZoomMode.Disabled;
        /// <summary>
        /// Width in pixels of the edge bands that Regions turns into pan and tilt areas.
        /// </summary>
        private const int HoverMargin = 50;

        public DisplayMode Mode { get; set; }

        /// <summary>
        /// Region under the pointer from the last UpdateCursor; it stays None outside live PTZ
        /// mode.
        /// </summary>
        public PtzHoverRegion hoverRegion { get; set; }

        /// <summary>
        /// Set on a left press over a direction region and cleared when a stop command runs, so
        /// moving into another region can stop the camera.
        /// </summary>
        public bool IsInMotion { get; set; }

        /// <summary>
        /// Null until InitializeDisplayMode runs; while null, UpdateCursor shows the wait cursor.
        /// </summary>
        public bool? IsPtzEnabled { get; set; }

        /// <summary>
        /// One cursor per region, with None mapped to null; created once by LoadCursors and
        /// disposed with the control.
        /// </summary>
        private Dictionary<PtzHoverRegion, Cursor> _cursors;

        private ILiveVideoCameraCommands _commands;


        /// <summary>
        /// Inclusive on all four edges, so a point on a shared boundary matches both neighbouring
        /// regions and HoverRegion takes whichever it checks first.
        /// </summary>
        public static bool PointIsInRegion(Point position, Rect regionBoundary)
        {
            return position.X >= regionBoundary.Left &&
                   position.X <= regionBoundary.Right &&
                   position.Y >= regionBoundary.Top &&
                   position.Y <= regionBoundary.Bottom;
        }

        public void InitializeCommands(ILiveVideoCameraCommands commands)
        {
            ElmebexVideo.Log.Info($"VideoPictureBox InitializeCommands Start");

            //Prevent unnecessary re-drawing, as video files would been greatly affected by Mouse actions
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.UserPaint, true);
            SetStyle(ControlStyles.DoubleBuffer, true);

            // Zoom scales each frame to fit the control while keeping its aspect ratio.
            this.SizeMode = PictureBoxSizeMode.Zoom;

            _commands = commands;
            LoadCursors();

            // Cursor.Position is in screen coordinates; converting it lets the cursor be set now
            // without waiting for a mouse move.
            var clientPoint = PointToClient(Cursor.Position);
            UpdateCursor(new Point(clientPoint.X, clientPoint.Y));

            ElmebexVideo.Log.Info($"VideoPictureBox InitializeCommands Complete");
        }

        public void InitializeDisplayMode(DisplayMode mode, bool isPtzEnabled)
        {
            ElmebexVideo.Log.Info($"VideoPictureBox InitializeDisplayMode Mode={Mode} isPtzEnabled={isPtzEnabled} Start");

            Mode = mode;
            IsPtzEnabled = isPtzEnabled;

            // Recorded modes force PTZ off whatever was passed, so they get no input handlers and
            // only the arrow cursor.
            if (Mode == DisplayMode.RecordedVideo || Mode == DisplayMode.RecordedVideoClip || Mode == DisplayMode.ReplayRecordedVideo)
            {
                IsPtzEnabled = false;
            }
            // Handlers are attached only here, so a view without PTZ never reacts to keys, mouse
            // buttons or the wheel.
            if (IsPtzEnabled.Value)
            {
                KeyDown += VideoPictureBoxKeyDown;
                KeyUp += VideoPictureBoxKeyUp;
                MouseDown += VideoPictureBoxMouseDown;
                MouseUp += VideoPictureBoxMouseUp;
                MouseWheel += VideoPictureBoxMouseWheel;
                MouseMove += VideoPictureBoxMouseMove;
                LostFocus += VideoPictureBoxLostFocus;
            }

            var clientPoint = PointToClient(Cursor.Position);
            UpdateCursor(new Point(clientPoint.X, clientPoint.Y));

            ElmebexVideo.Log.Info($"VideoPictureBox InitializeDisplayMode Mode={Mode} isPtzEnabled={isPtzEnabled} Complete");
        }

        protected override void Dispose(bool disposing)
        {
            ElmebexVideo.Log.Info($"VideoPictureBox Dispose Start");

            // The base control is disposed first; the cursors are then released, and any error is
            // logged instead of thrown.
            base.Dispose(disposing);

            try
            {
                if (_cursors != null)
                {
                    foreach (Cursor cursor in _cursors.Values)
                    {
                        // The null check covers the None entry, which holds no cursor.
                        cursor?.Dispose();
                    }
                }

                ElmebexVideo.Log.Info($"VideoPictureBox Dispose Complete");
            }
            catch (Exception e)
            {
                ElmebexVideo.WriteToLog(e);
            }
        }

        private void VideoPictureBoxLostFocus(object sender, System.EventArgs e)
        {
            // Stops the camera once the control loses focus, so a move does not continue
            // unattended; IsInMotion is cleared only when the stop can run.
            if (_commands?.StopMovingCommand.CanExecute(null) ?? false)
            {
                _commands.StopMovingCommand.Execute(null);
                IsInMotion = false;
            }
        }

        private void VideoPictureBoxMouseMove(object sender, MouseEventArgs e)
        {
            // Focus is taken on every move so key events for zoom modifiers and I/O reach this
            // control without a click.
            SetVideoControlFocus();

            if (_controlZoomMode != ZoomMode.Enabled)
            {
                var previousRegion = hoverRegion;
                UpdateCursor(new Point(e.X, e.Y));
                // A camera moving because of a press is stopped as soon as the pointer crosses
                // into a different region, for example from PanLeft into the centre.
                if (IsInMotion && previousRegion != hoverRegion)
                {
                    if (_commands.StopMovingCommand.CanExecute(null))
                    {
                        _commands.StopMovingCommand.Execute(null);
                        IsInMotion = false;
                    }
                }
            }
            else if (!IsZoomKeyPressed())
            {
                // Zoom mode was on but the modifier has been released: leave zoom mode and
                // recompute the cursor from where the pointer is.
                Cursor = Cursors.Arrow;
                _controlZoomMode = ZoomMode.Disabled;

                var clientPoint = PointToClient(Cursor.Position);
                UpdateCursor(new Point(clientPoint.X, clientPoint.Y));
            }
        }

        private void VideoPictureBoxMouseWheel(object sender, MouseEventArgs e)
        {
            DoZooming(e.Delta);
        }

        private void VideoPictureBoxMouseUp(object sender, MouseEventArgs e)
        {
            // Any button release sends a stop, not only the left button that started the move.
            if (_commands?.StopMovingCommand.CanExecute(null) ?? false)
            {
                _commands.StopMovingCommand.Execute(null);
                IsInMotion = false;
            }
        }

        private void VideoPictureBoxMouseDown(object sender, MouseEventArgs e)
        {
            // Only a left press outside zoom mode can start a pan or tilt.
            if (_controlZoomMode != ZoomMode.Enabled && e.Button == MouseButtons.Left)
            {
                IsInMotion = true;
                // UpdateCursor picks the region's cursor, and the chain below identifies the
                // region by comparing Cursor against the cached cursor objects. For example, a
                // press at (10,10) on a 400x300 control gets the PanLeftTiltUp cursor and sends
                // that region.
                UpdateCursor(new Point(e.X, e.Y));

                var ptzRegion = PtzHoverRegion.None;

                if (Cursor == _cursors[PtzHoverRegion.PanRight])
                {
                    ptzRegion = PtzHoverRegion.PanRight;
                }
                else if (Cursor == _cursors[PtzHoverRegion.PanLeft])
                {
                    ptzRegion = PtzHoverRegion.PanLeft;
                }
                else if (Cursor == _cursors[PtzHoverRegion.TiltUp])
                {
                    ptzRegion = PtzHoverRegion.TiltUp;
                }
                else if (Cursor == _cursors[PtzHoverRegion.TiltDown])
                {
                    ptzRegion = PtzHoverRegion.TiltDown;
                }
                else if (Cursor == _cursors[PtzHoverRegion.PanLeftTiltUp])
                {
                    ptzRegion = PtzHoverRegion.PanLeftTiltUp;
                }
                else if (Cursor == _cursors[PtzHoverRegion.PanRightTiltUp])
                {
                    ptzRegion = PtzHoverRegion.PanRightTiltUp;
                }
                else if (Cursor == _cursors[PtzHoverRegion.PanLeftTiltDown])
                {
                    ptzRegion = PtzHoverRegion.PanLeftTiltDown;
                }
                else if (Cursor == _cursors[PtzHoverRegion.PanRightTiltDown])
                {
                    ptzRegion = PtzHoverRegion.PanRightTiltDown;
                }
                else
                {
                    // A press in the centre or outside every region leaves the arrow cursor, which
                    // matches no entry, so motion is cancelled and no move is sent.
                    IsInMotion = false;
                }

                if (IsInMotion)
                {
                    // The move command receives the region value as its parameter.
                    if (_commands?.MoveCommand.CanExecute(ptzRegion) ?? false)
                    {
                        _commands.MoveCommand.Execute(ptzRegion);
                    }
                }
            }
        }

        private void VideoPictureBoxKeyUp(object sender, KeyEventArgs e)
        {
            // After a key is released with no Ctrl or Alt still down, the cursor is recomputed and
            // zoom mode ends.
            if (!IsZoomKeyPressed())
            {
                var clientPoint = PointToClient(Cursor.Position);
                UpdateCursor(new Point(clientPoint.X, clientPoint.Y));
                _controlZoomMode = ZoomMode.Disabled;
            }
        }

        private void VideoPictureBoxKeyDown(object sender, KeyEventArgs e)
        {
            // The first key press with a modifier held switches to zoom mode and the zoom cursor;
            // other keys set the None entry's cursor.
            if (IsPtzEnabled.GetValueOrDefault() && _controlZoomMode != ZoomMode.Enabled)
            {
                if (IsZoomKeyPressed())
                {
                    Cursor = _cursors[PtzHoverRegion.Zoom];
                    _controlZoomMode = ZoomMode.Enabled;
                }
                else
                {
                    Cursor = _cursors[PtzHoverRegion.None];
                }
            }
            else if (IsPtzEnabled.GetValueOrDefault() && _controlZoomMode == ZoomMode.Enabled)
            {
                if (IsZoomKeyPressed())
                {
                    if (e.KeyCode == Keys.I)
                    {
                        DoZooming(1);
                    }
                    else if (e.KeyCode == Keys.O)
                    {
                        DoZooming(-1);
                    }
                }
            }
        }

        /// <summary>
        /// Reads the WPF keyboard state for either Alt or Ctrl. It also sets _controlZoomMode as a
        /// side effect, so callers see the updated mode after calling it.
        /// </summary>
        private bool IsZoomKeyPressed()
        {
            var isKeyPressed = Keyboard.IsKeyDown(Key.RightAlt);
            isKeyPressed |= Keyboard.IsKeyDown(Key.RightCtrl);
            isKeyPressed |= Keyboard.IsKeyDown(Key.LeftAlt);
            isKeyPressed |= Keyboard.IsKeyDown(Key.LeftCtrl);
            _controlZoomMode = isKeyPressed ? ZoomMode.Enabled : ZoomMode.Disabled;
            return isKeyPressed;
        }

        private void UpdateCursor(Point position)
        {
            // Reset first, so any case other than live PTZ leaves the region as None.
            hoverRegion = PtzHoverRegion.None;
            if (!IsPtzEnabled.HasValue)
            {
                Cursor = Cursors.WaitCursor;
            }
            else if (Mode == DisplayMode.LiveVideo)
            {
                if (IsPtzEnabled.Value)
                {
                    // The centre Zoom region and None fall to the default case and get the plain
                    // arrow.
                    hoverRegion = HoverRegion(position, this);
                    switch (hoverRegion)
                    {
                        case PtzHoverRegion.PanLeft:
                        case PtzHoverRegion.PanRight:
                        case PtzHoverRegion.TiltUp:
                        case PtzHoverRegion.TiltDown:
                        case PtzHoverRegion.PanLeftTiltUp:
                        case PtzHoverRegion.PanRightTiltUp:
                        case PtzHoverRegion.PanLeftTiltDown:
                        case PtzHoverRegion.PanRightTiltDown:
                            Cursor = _cursors[hoverRegion];
                            break;
                        default:
                            Cursor = Cursors.Arrow;
                            break;
                    }
                }
                else
                {
                    Cursor = Cursors.Arrow;
                }
            }
            else
            {
                Cursor = Cursors.Arrow;
            }
        }

        /// <summary>
        /// Returns the first region in the dictionary's enumeration that contains the point, or
        /// None for points outside the control.
        /// </summary>
        private PtzHoverRegion HoverRegion(Point position, Control control)
        {
            var hoverRegion = PtzHoverRegion.None;
            var regions = Regions(control);
            foreach (var region in regions)
            {
                if (PointIsInRegion(position, region.Value))
                {
                    hoverRegion = region.Key;
                    break;
                }
            }

            return hoverRegion;
        }

        /// <summary>
        /// Rebuilt on every call so the regions follow resizing. For a 400x300 control,
        /// rightBoundary is 350 and bottomBoundary is 250; TiltUp spans x 50–350 and y 0–50,
        /// PanRight spans x 350–400 and y 50–250, and Zoom is the centre x 50–350, y 50–250.
        /// </summary>
        private static Dictionary<PtzHoverRegion, Rect> Regions(Control control)
        {
            var rightBoundary = control.Width - HoverMargin;
            var subWidth = control.Width;
            var bottomBoundary = control.Height - HoverMargin;
            var subHeight = control.Height;
            var regions = new Dictionary<PtzHoverRegion, Rect>
            {
                {PtzHoverRegion.TiltUp, new Rect(new Point(HoverMargin, 0), new Point(rightBoundary, HoverMargin))},
                {PtzHoverRegion.TiltDown, new Rect(new Point(HoverMargin, bottomBoundary), new Point(rightBoundary, subHeight))},
                {PtzHoverRegion.PanRight, new Rect(new Point(rightBoundary, HoverMargin), new Point(subWidth, bottomBoundary))},
                {PtzHoverRegion.PanLeft, new Rect(new Point(0, HoverMargin), new Point(HoverMargin, bottomBoundary))},
                {PtzHoverRegion.PanLeftTiltUp, new Rect(new Point(0, 0), new Point(HoverMargin, HoverMargin))},
                {PtzHoverRegion.PanRightTiltUp, new Rect(new Point(rightBoundary, 0), new Point(subWidth, HoverMargin))},
                {PtzHoverRegion.PanLeftTiltDown, new Rect(new Point(0, bottomBoundary), new Point(HoverMargin, subHeight))},
                {PtzHoverRegion.PanRightTiltDown, new Rect(new Point(rightBoundary, bottomBoundary),new Point(subWidth, subHeight))},
                {PtzHoverRegion.Zoom, new Rect(new Point(HoverMargin, HoverMargin), new Point(rightBoundary, bottomBoundary))}
            };
            return regions;
        }

        private void SetVideoControlFocus()
        {
            // Takes keyboard focus, and while zoom mode is on, keeps the zoom cursor showing as
            // the pointer moves.
            Focus();
            if (_controlZoomMode == ZoomMode.Enabled)
            {
                Cursor = _cursors[PtzHoverRegion.Zoom];
            }
        }

        private void LoadCursors()
        {
            // Cursors are loaded once; repeated InitializeCommands calls reuse the existing set.
            if (_cursors == null)
            {
                _cursors = new Dictionary<PtzHoverRegion, Cursor>
                {
                    {PtzHoverRegion.None, null},
                    {PtzHoverRegion.PanLeft, CursorHelper.Load(Resources.arrowLeft)},
                    {PtzHoverRegion.PanRight, CursorHelper.Load(Resources.arrowRight)},
                    {PtzHoverRegion.TiltDown, CursorHelper.Load(Resources.arrowDown)},
                    {PtzHoverRegion.TiltUp, CursorHelper.Load(Resources.arrowUp)},
                    {PtzHoverRegion.PanLeftTiltUp, CursorHelper.Load(Resources.arrowLeftUp)},
                    {PtzHoverRegion.PanRightTiltUp, CursorHelper.Load(Resources.arrowRightUp)},
                    {PtzHoverRegion.PanLeftTiltDown, CursorHelper.Load(Resources.arrowLeftDown)},
                    {PtzHoverRegion.PanRightTiltDown, CursorHelper.Load(Resources.arrowRightDown)},
                    {PtzHoverRegion.Zoom, CursorHelper.Load(Resources.zoom)}
                };
            }
        }

        private void DoZooming(int delta)
        {
            // Zooming needs both PTZ and zoom mode, so wheel turns without Ctrl or Alt do nothing.
            // The wheel passes its raw delta (120 per notch on standard mice), while the keys pass
            // ±1.
            if (IsPtzEnabled.GetValueOrDefault() && _controlZoomMode == ZoomMode.Enabled)
            {
                if (_commands?.ZoomCommand.CanExecute(delta) ?? false)
                {
                    _commands.ZoomCommand.Execute(delta);
                }
            }
        }
    }
}

using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace TelmeVan.Access.Common
{
	/// <summary>
	/// Zoomable Picture
	/// </summary>
	public class ZoomPictureBox : ScrollableControl
	{
		private Image _image = null;
		private bool _isZooming = false;
		private float _zoom = 1.0F;
		private InterpolationMode _interpolationMode = InterpolationMode.High;
		private Matrix _lastMatrix = new Matrix();

		public ZoomPictureBox()
		{
			// UserPaint and AllPaintingInWmPaint with DoubleBuffer draw off-screen to avoid
			// flicker. ResizeRedraw repaints on every resize.
			this.SetStyle(ControlStyles.ResizeRedraw | ControlStyles.UserPaint | ControlStyles.DoubleBuffer | 
				ControlStyles.AllPaintingInWmPaint, true);

			this.AutoScroll = false;
		}

		/// <summary>
		/// The image to be displayed
		/// </summary>
		[Category("Appearance"),
		 Description("The image to be displayed")]
		public Image Image
		{
			get { return _image; }
			set 
			{ 
				_image = value;
				UpdateScaleFactor();
				this.Invalidate();
			}
		}

		/// <summary>
		/// The zoom factor. Less than 1 to reduce. More than 1 to magnify.
		/// </summary>
		[Category("Appearance"),
		 Description("The zoom factor. Less than 1 to reduce. More than 1 to magnify.")]
		public float Zoom
		{
			get { return _zoom; }
			set 
			{
				// Floored at 0.00001, so the scale and the divisions by zoom in OnPaint never use
				// zero or a negative value.
				if (value < 0 || value < 0.00001) value = 0.00001f;
				_zoom = value;
				_isZooming = true;
				UpdateScaleFactor();
				this.Invalidate();
			}
		}

		/// <summary>
		/// The interpolation mode used to smooth the drawing
		/// </summary>
		[Category("Appearance"),
		 Description("The interpolation mode used to smooth the drawing")]
		public InterpolationMode InterpolationMode
		{
			get { return _interpolationMode; }
			set { _interpolationMode = value; }
		}

		public Matrix LastMatrix
		{
			get { return _lastMatrix; }
			set { _lastMatrix = value; }
		}
		
		private void UpdateScaleFactor()
		{
			if (_image == null) 
			{
				this.AutoScrollMargin = this.Size;
				return;
			}

			// somehow we can't simply convert float to int when calculating the AutoScrollMinSize
			this.AutoScrollMinSize = new Size(
				(int)(((float)_image.Width * _zoom) + 0.5f),
				(int)(((float)_image.Height * _zoom) + 0.5f)
				);
		}

		/// <summary>
		/// Main drawing procedure
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			if (_image == null) 
			{
				base.OnPaintBackground(e);
			}
			else
			{
				// Kept in LastMatrix as the transform of the most recent paint.
				_lastMatrix = new Matrix(_zoom, 0, 0, _zoom, 0, 0);
				// Translate prepends by default, so the offset is applied before scaling and must
				// be divided by zoom; e.g. scroll -100 at zoom 2 gives -50, which scales back to
				// -100 pixels.
				_lastMatrix.Translate((float)AutoScrollPosition.X / _zoom, (float)AutoScrollPosition.Y / _zoom);
				e.Graphics.Transform = _lastMatrix;

				e.Graphics.InterpolationMode = _interpolationMode;

				if (_isZooming)
				{
					_isZooming = false;
				}
			}
			
			base.OnPaint(e);
		}
	}
}

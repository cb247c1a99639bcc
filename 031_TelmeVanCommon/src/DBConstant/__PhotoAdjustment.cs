namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Data dictionary for photo adjustment
	/// </summary>
	public class __PhotoAdjustment
	{
		/// <summary>
		/// table name
		/// </summary>
		public const string TablePhotoAdjustment = "PhotoAdjustment";

		/// <summary>
		/// Stored Procedure for create photo adjustment
		/// </summary>
		public const string SPCreatePhotoAdjustment = "ID_PhotoAdjustmentCreate";

		/// <summary>
		/// Stored procedure for delete photo adjustment
		/// </summary>
		public const string SPDeletePhotoAdjustment = "ID_PhotoAdjustmentDelete";

		/// <summary>
		/// Stored Procedure for read all photo adjustments
		/// </summary>
		public const string SPReadPhotoAdjustment = "ID_PhotoAdjustmentRead";

		/// <summary>
		/// Stored Procedure for update photo adjustment
		/// </summary>
		public const string SPUpdatePhotoAdjustment = "ID_PhotoAdjustmentUpdate";

		/// <summary>
		/// Parameter for adjustment id
		/// </summary>
		public const string SPParamAdjustmentId = "@Adjustment_ID";

		/// <summary>
		/// Parameter for name
		/// </summary>
		public const string SPParamName = "@Name";

		/// <summary>
		/// Parameter for contrast
		/// </summary>
		public const string SPParamContrast = "@Contrast";

		/// <summary>
		/// Parameter for brightness
		/// </summary>
		public const string SPParamBrightness = "@Brightness";

		/// <summary>
		/// Parameter for saturation
		/// </summary>
		public const string SPParamSaturation = "@Saturation";

		/// <summary>
		/// Parameter for hue
		/// </summary>
		public const string SPParamHue = "@Hue";

		/// <summary>
		/// Parameter for sharpness
		/// </summary>
		public const string SPParamSharpness = "@Sharpness";

		/// <summary>
		/// Parameter for gamma
		/// </summary>
		public const string SPParamGamma = "@Gamma";

		/// <summary>
		/// Parameter for rotation
		/// </summary>
		public const string SPParamRotation = "@Rotation";

		/// <summary>
		/// Parameter for red channel
		/// </summary>
		public const string SPParamRedChannel = "@RedChannel";

		/// <summary>
		/// Parameter for green channel
		/// </summary>
		public const string SPParamGreenChannel = "@GreenChannel";

		/// <summary>
		/// Parameter for blue channel
		/// </summary>
		public const string SPParamBlueChannel = "@BlueChannel";

		/// <summary>
		/// Parameter for head detection
		/// </summary>
		public const string SPParamHeadDetection = "@HeadDetection";

		/// <summary>
		/// Parameter for intellichrome
		/// </summary>
		public const string SPParamIntellichrome = "@Intellichrome";

		/// <summary>
		/// Parameter for horizontal flip
		/// </summary>
		public const string SPParamHorizontalFlip = "@HorizontalFlip";

		/// <summary>
		/// Parameter for vertical flip
		/// </summary>
		public const string SPParamVerticalFlip = "@VerticalFlip";

		/// <summary>
		/// Parameter for crop box x
		/// </summary>
		public const string SPParamCropBoxX = "CropBoxX";

		/// <summary>
		/// Parameter for crop box y
		/// </summary>
		public const string SPParamCropBoxY = "CropBoxY";

		/// <summary>
		/// Parameter for crop box width
		/// </summary>
		public const string SPParamCropBoxWidth = "CropBoxWidth";

		/// <summary>
		/// Parameter for crop box height
		/// </summary>
		public const string SPParamCropBoxHeight = "CropBoxHeight";

		/// <summary>
		/// Parameter for intellichrome adjust
		/// </summary>
		public const string SPParamIntelliChromeAdjust = "IntelliChromeAdjust";

		/// <summary>
		/// Parameter for intellichrome X
		/// </summary>
		public const string SPParamIntelliChromeX = "IntelliChromeX";

		/// <summary>
		/// Parameter for intellichrome Y
		/// </summary>
		public const string SPParamIntelliChromeY = "IntelliChromeY";

		/// <summary>
		/// Parameter for crop box image height
		/// </summary>
		public const string SPParamCropBoxImageHeight = "CropBoxImageHeight";

		/// <summary>
		/// Parameter for crop box image width
		/// </summary>
		public const string SPParamCropBoxImageWidth = "CropBoxImageWidth";

		/// <summary>
		/// Adjustment id
		/// </summary>
		public const string ColumnAdjustmentId = "Adjustment_ID";

		/// <summary>
		/// Photo adjustment name
		/// </summary>
		public const string ColumnName = "Name";

		/// <summary>
		/// Contrast
		/// </summary>
		public const string ColumnContrast = "Contrast";

		/// <summary>
		/// Brightness
		/// </summary>
		public const string ColumnBrightness = "Brightness";

		/// <summary>
		/// Saturation
		/// </summary>
		public const string ColumnSaturation = "Saturation";

		/// <summary>
		/// Hue
		/// </summary>
		public const string ColumnHue = "Hue";

		/// <summary>
		/// Sharpness
		/// </summary>
		public const string ColumnSharpness = "Sharpness";

		/// <summary>
		/// Gamma
		/// </summary>
		public const string ColumnGamma = "Gamma";

		/// <summary>
		/// Rotation
		/// </summary>
		public const string ColumnRotation = "Rotation";

		/// <summary>
		/// Red channel
		/// </summary>
		public const string ColumnRedChannel = "RedChannel";

		/// <summary>
		/// Green channel
		/// </summary>
		public const string ColumnGreenChannel = "GreenChannel";

		/// <summary>
		/// Blue channel
		/// </summary>
		public const string ColumnBlueChannel = "BlueChannel";

		/// <summary>
		/// Head detection
		/// </summary>
		public const string ColumnHeadDetection = "HeadDetection";

		/// <summary>
		/// Intellichrome
		/// </summary>
		public const string ColumnIntellichrome = "Intellichrome";

		/// <summary>
		/// Horizontal flip
		/// </summary>
		public const string ColumnHorizontalFlip = "HorizontalFlip";

		/// <summary>
		/// Vertical flip
		/// </summary>
		public const string ColumnVerticalFlip = "VerticalFlip";

		/// <summary>
		/// Crop box X
		/// </summary>
		public const string ColumnCropBoxX = "CropBoxX";

		/// <summary>
		/// Crop box Y
		/// </summary>
		public const string ColumnCropBoxY = "CropBoxY";

		/// <summary>
		/// Crop box width
		/// </summary>
		public const string ColumnCropBoxWidth = "CropBoxWidth";

		/// <summary>
		/// Crop box height
		/// </summary>
		public const string ColumnCropBoxHeight = "CropBoxHeight";

		/// <summary>
		/// Intellichrome adjust
		/// </summary>
		public const string ColumnIntelliChromeAdjust = "IntelliChromeAdjust";

		/// <summary>
		/// IntellichromeX
		/// </summary>
		public const string ColumnIntelliChromeX = "IntelliChromeX";

		/// <summary>
		/// Intellichrome Y
		/// </summary>
		public const string ColumnIntelliChromeY = "IntelliChromeY";

		/// <summary>
		/// Crop box image height
		/// </summary>
		public const string ColumnCropBoxImageHeight = "CropBoxImageHeight";

		/// <summary>
		/// Crop box image width
		/// </summary>
		public const string ColumnCropBoxImageWidth = "CropBoxImageWidth";

		/// <summary>
		/// Size for name field
		/// </summary>
		public const int SizeName = 50;
	}
}

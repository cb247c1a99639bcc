namespace TelmeVan.Access.Common;

public enum IconPosition
{
    /// <summary>
    /// Numbers go right to left: upper right is 0 and lower left is 3.
    /// </summary>
    UpperLeft = 1, 
    UpperRight = 0,
    LowerLeft = 3,
    LowerRight = 2,

    // The name the global groups use for the lower right corner.
    BelowRight = LowerRight
}

/*
 * Names fourteen positions numbered 0 to 13: four corners, four borders, four border centers, then
 * Inside and Outside.
 */
namespace TelmeVan.Extensions
{
    public enum OverlapArea
    {
        NorthWestCorner = 0,

        NorthEastCorner = 1,

        SouthWestCorner = 2,

        SouthEastCorner = 3,

        NorthBorder = 4,

        SouthBorder = 5,

        WestBorder = 6,

        EastBorder = 7,

        NorthBorderCenter = 8,

        SouthBorderCenter = 9,

        WestBorderCenter = 10,

        EastBorderCenter = 11,

        Inside = 12,

        Outside = 13
    }
}

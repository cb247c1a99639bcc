using System.Linq;

namespace Solrovia.GMS_API.Data
{
    /// <summary>
    /// Predefined enums from the .net decription between
    /// points and the double value defining them
    /// double doubleValue = (double)point.PointType;
    /// </summary>
    public enum ePointType
    {
        /// <summary>
        /// Numbers run in declaration order from 0 to 7, and the casts to double rely on them. Do
        /// not reorder members or insert new ones in the middle. The trailing ranges describe the
        /// point-number band for each kind.
        /// </summary>
        BuildingManagementSystem = 0,   /// BuildingManagementSystem         0           0-31
        /// <summary>
        /// Declared second, so it is 1, even though its range lies at the top of the point-number
        /// space.
        /// </summary>
        Camera,                        // /// CCTVFrame                        1           160-167
        CardReader,                    // /// AccessController                 2           32-63
        Device,                        // /// SystemDevice                     3           96-127
        InputPoint,                    // /// Input                            4           0-31
        Keypad,                        // /// VirtualKeypad                    5           128-159
        OutputPoint,                   // /// Output                           6           0-31
        Panel                          // /// DigitalAlarmController           7           64-95
    }

}

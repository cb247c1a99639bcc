/*
 * Three kinds of change numbered from 1, so the default value 0 names none of them.
 */
namespace VelocityDoorGroups.MasterDoors
{
    internal enum ModifyMethod
    {
        ADD = 1,
        UPDATE = 2,
        DELETE = 3,
    }
}

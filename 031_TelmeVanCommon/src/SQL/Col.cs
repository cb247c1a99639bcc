using TelmeVan.Common.DBConstant;

namespace TelmeVan.Common.SQL
{
    /// <summary>Column names of the system database under the short names the dialogs read.</summary>
    public static class Col
    {
        public const string CommType_ID = __CommType.ColumnCommTypeID;
        public const string SCPType_ID = __SCPType.ColumnSCPTypeID;
    }
}

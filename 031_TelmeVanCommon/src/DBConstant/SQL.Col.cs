using TelmeVan.Common.DBConstant;

namespace TelmeVan.Common.SQL
{
    /// <summary>Column names of the system database under the short names the dialogs read rows by (the DBConstant names).</summary>
    public static class Col
    {
        public const string CommType_ID = __Channel.ColumnCommTypeID;
        public const string SCPType_ID = __SCP.ColumnSCPTypeID;
    }
}

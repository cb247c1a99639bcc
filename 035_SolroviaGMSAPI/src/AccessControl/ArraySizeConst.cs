/*
 * Fixed array sizes; each total is 8 times an entry size (8×41=328, 8×21=168).
 */
namespace Solrovia.GMS_API.AccessControl
{
    public enum ArraySizeConst
    {
        // needed for marshaling
        UDFARRAY_SIZE = 8,
        UDFENTRY_SIZE = 41,
        UDFENTRY2_SIZE = 21,
        TOTAL_UDFARRAY_SIZE = 328,
        TOTAL_UDF8ARRAY_SIZE = 168
    }
}

/*
 * Shared constants for the ProWatch common code: bit flags for event processing, decimal minimum
 * versions, fixed ID strings in hex text, and a request header name.
 */
namespace DravoVia.ProWatch.PWCommon
{
    public class PwConstants
    {
        /// <summary>
        /// Each EVENT_PROCESS value is a distinct power of two, one bit of the EventProcessingFlags
        /// integer that EventHelper copies. Combine them with | and test them with &amp;:
        /// AUTOCLEAR|SHUNTED is 10, and (10 &amp; 8) != 0 means shunted.
        /// </summary>
        public const int EVENT_PROCESS_FORCENOTE = 1;
        public const int EVENT_PROCESS_AUTOCLEAR = 2;
        public const int EVENT_PROCESS_RTNSEP = 4;
        public const int EVENT_PROCESS_SHUNTED = 8;
        public const int EVENT_PROCESS_ANNUNCIATE = 16;
        public const int EVENT_PROCESS_FLASHALARM = 32;
        public const int EVENT_PROCESS_FORCENOTE_CLOSE = 64;
        public const int EVENT_PROCESS_ALARMPROC = 128;
        public const int EVENT_PROCESS_WAVEREPEAT = 256;
        public const int EVENT_PROCESS_EVENTPOINTRTN = 512;
        public const int EVENT_PROCESS_EVENTNOLOG = 1024;
        public const int EVENT_PROCESS_DIRECTPROC = 2048;
        public const int EVENT_PROCESS_CARDTRACE = 4096;
        public const int EVENT_PROCESS_AREA_PROCESSING_REQUIRED = 8192;
        public const int EVENT_PROCESS_ROLLUP_EVENT = 16384;
        public const int EVENT_PROCESS_DOWNLOADCARD = 32768;
        public const int EVENT_PROCESS_NO_REPROC = 65536;
        public const int EVENT_PROCESS_FAILED_INSERT = 131072;
        public const int EVENT_PROCESS_NONCRITICAL_FAILURE = 262144;
        public const int EVENT_PROCESS_CAD_AUTO_TRANSFER = 524288;
        public const int EVENT_PROCESS_SEND_EMAIL = 1048576;
        public const int EVENT_PROCESS_CONTACT_ID = 2097152;
        /// <summary>
        /// The highest flag is 2^22, so every flag fits in a signed int.
        /// </summary>
        public const int EVENT_PROCESS_POINTCCTVCMD_NULL = 4194304;

        /// <summary>
        /// Versions are decimals, so 4.0 compares exactly, with no floating-point rounding.
        /// </summary>
        public const decimal MIN_DB_VERSION = (decimal)4.0;
        public const decimal MIN_SVR_VERSION = (decimal)4.0;
        public const decimal INVALID_DONGLE_VERSION = (decimal)1.0;

        public const string SYSTEM_ALL_TIMES_TZ = "0x000E4DB976AD4D7D4AAFA3CBF12C2B7DA7F6";
        public const string SYSTEM_NO_TIMES_TZ = "0x000EDD0A22A854354481A401EB29BC5D0AAF";
        public const string ALL_SYSTEM_EVENTS = "0x004CD4094A008D5F11D4A45600508BC86902";
        public const string WEBDTU_WRKST = "0x001282398B9D6C0D4D1E9E32C78CD1992837";
        public const string ALL_WRKST = "0x00121889299A22F84475B55761073E21CD71";

        /// <summary>
        /// EventHelper's string switches match these values verbatim against GUID text and parses
        /// them back with BadManDB.GUID, so their case and length must match what that class
        /// produces.
        /// </summary>
        public const string DISP_RCV = "0x0059AF90CFA4080211D3AA910040051FCE21";
        public const string DISP_ACK = "0x0059AF90CFA3080211D3AA910040051FCE21";
        public const string DISP_UNACK = "0x0059AC83D0CA4D81424494DBD7FD3322D598";
        public const string DISP_WAIT = "0x0059AE63B59FB6F2440DB2219E755ACE0B15";
        public const string DISP_CLEAR = "0x0059AF90CFA6080211D3AA910040051FCE21";

        public const string REQ_HEADER_WORKSTATION = "X-PW-WRKST";
    }
}

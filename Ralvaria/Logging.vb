Namespace Ralvaria.Utilities.Logging

    ''' <summary>
    ''' Severity of a log line, most severe first: a log level lets through the types at or below
    ''' it. The callers spell the members many ways; the aliases share the values.
    ''' </summary>
    Public Enum LOG_TYPE
        CRIT = 0
        CRITICAL = 0
        ERR_CRIT = 0
        FATAL_ERROR = 0
        ERR = 1
        [ERROR] = 1
        ERROR_ = 1
        LOG_ERROR = 1
        LT_ERROR = 1
        ERROR_NORMAL = 1
        ERROR_MESSAGE = 1
        ErrorMsg = 1
        WARN = 2
        WAR = 2
        WARNING = 2
        L_WARNING = 2
        INFO = 3
        INF = 3
        LOG_INFO = 3
        LOG_INFORMATIONAL = 3
        STATUS = 3
        SUCCESS = 3
        LOG_DB = 3
        DATA2 = 3
        DATA3 = 3
        DATA4 = 3
        DEBUG = 4
        LOG_DEBUG = 4
        ltDebug = 4
        ltError = 1
        LOG_DEBUG_DETAIL = 4
        VERBOSE = 4
        INFO_DEBUG = 4
        MSG = 5
    End Enum

    ''' <summary>The part of the system a log line comes from.</summary>
    Public Enum LOG_SOURCE
        ALL = 0
        lsUnknown = 0
        SERVER = 1
        LOG_SERVER = 1
        XPE = 1
        XPRESSENTRY = 1
        lsService = 2
        RFID = 3
        lsRFID = 3
        PRINTER = 4
        DATABASE = 5
        LS_DATABASE = 5
        lsDataManager = 6
        lsDesktop = 7
        lsHandheld = 8
        lsWebServer = 9
        IDCAREX = 10
    End Enum

    ''' <summary>Writes one log line.</summary>
    Public Delegate Sub WriteLogDelegate(sMsg As String, lt As LOG_TYPE, ls As LOG_SOURCE)

    ''' <summary>One line of the server log.</summary>
    Public Class LogEntry
        Public iID As Integer
        Public iType As Integer
        Public iSource As Integer
        Public sMsg As String
        Public created_at As DateTime

        Public Sub New(lt As LOG_TYPE, sMessage As String, Optional ls As LOG_SOURCE = LOG_SOURCE.SERVER)
            iType = lt
            sMsg = sMessage
            iSource = ls
            created_at = DateTime.Now
        End Sub

        Public Shared Function GetLogTypeName(iLogType As Integer) As String
            Select Case iLogType
                Case LOG_TYPE.CRIT : Return "Critical"
                Case LOG_TYPE.ERR : Return "Error"
                Case LOG_TYPE.WARN : Return "Warning"
                Case LOG_TYPE.INFO : Return "Info"
                Case LOG_TYPE.DEBUG : Return "Debug"
                Case LOG_TYPE.MSG : Return "Message"
                Case Else : Return iLogType.ToString()
            End Select
        End Function

        Public Shared Function GetLogSourceName(iLogSource As Integer) As String
            Return CType(iLogSource, LOG_SOURCE).ToString()
        End Function
    End Class

    ''' <summary>Writes log lines to table server_logs of the program's database (modDatabase.g_sConn).</summary>
    Public Class DatabaseLogger
        Public Shared Sub AddToDatabaseLog(sMsg As String, lt As LOG_TYPE, Optional ls As LOG_SOURCE = LOG_SOURCE.SERVER)
            Dim sErr As String = ""
            Dim lst As New List(Of Data.Common.DbParameter) From {
                DatabaseSync.modDatabase.NewDbParameter("@source", Data.DbType.Int32, CInt(ls)),
                DatabaseSync.modDatabase.NewDbParameter("@type", Data.DbType.Int32, CInt(lt)),
                DatabaseSync.modDatabase.NewDbParameter("@now", Data.DbType.DateTime, DateTime.UtcNow),
                DatabaseSync.modDatabase.NewDbParameter("@data", Data.DbType.String, sMsg)}
            Try
                Const sSQL As String = "INSERT INTO server_logs (source, type, created_at, updated_at, data) VALUES (@source, @type, @now, @now, @data)"
                If LogQueueHandler.s_db Is Nothing Then
                    DatabaseSync.modDatabase.ExecuteNonQuery(sSQL, lst, sErr)
                Else
                    Using conn = LogQueueHandler.s_db.CreateDbConnection()
                        conn.Open()
                        DatabaseSync.modDatabase.ExecuteNonQuery(sSQL, lst, sErr, conn)
                    End Using
                End If
                If sErr = "" AndAlso LogQueueHandler.s_handler IsNot Nothing Then LogQueueHandler.s_handler(New List(Of LogEntry) From {New LogEntry(lt, sMsg, ls)})
            Catch ex As Exception
                ' Logging never stops the caller, also when the database cannot be opened.
            End Try
        End Sub
    End Class

    ''' <summary>Where the server log goes: the database that DatabaseLogger writes to, and the handler that is shown each line written (the Server Log tab).</summary>
    Public Class LogQueueHandler
        Public Delegate Sub LogProcessedDelegate(lst As List(Of LogEntry))
        Friend Shared s_handler As LogProcessedDelegate
        Friend Shared s_db As cDb

        Public Shared Sub SetLogProcessedHandler(handler As LogProcessedDelegate, db As cDb, sPathData As String)
            s_handler = handler
            s_db = db
        End Sub
    End Class

End Namespace

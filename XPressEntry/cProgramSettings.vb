Imports System.Data
Imports System.Data.Common
Imports System.Drawing
Imports System.Reflection
Imports Ralvaria.Alerts.modAlerts
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Models
Imports Ralvaria.Utilities

Namespace XPressEntry

    ''' <summary>What a settings change hands on to the windows (SettingsChangedDelegate): the program's settings.</summary>
    Public MustInherit Class cSettingsVariables
    End Class

    ''' <summary>
    ''' The program's settings, one row each of table settings (name = property name, value as
    ''' text). The constructor loads them and fails when the table is missing; a property that is
    ''' assigned by the programs writes its row back at once.
    ''' </summary>
    Public Class cProgramSettings
        Inherits cSettingsVariables
        ''' <summary>
        ''' The database the settings come from; SetText opens a new connection on it for every
        ''' write.
        ''' </summary>
        Private ReadOnly m_db As cDb
        ''' <summary>
        ''' A cache of each row as name to value text, matched ignoring case. A NULL value is kept
        ''' as Nothing, which GetText and the constructor treat like a missing row.
        ''' </summary>
        Private ReadOnly m_dictValues As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(db As cDb)
            m_db = db
            Dim sErr As String = ""
            ' A failed read, such as a missing settings table, throws with the database's message,
            ' so no half-loaded instance exists. An empty table is accepted and leaves every
            ' default.
            Dim dt = db.GetDataTableBySQL("SELECT name, value FROM settings", sErr:=sErr)
            If dt Is Nothing Then Throw New Exception("Settings could not be read: " & sErr)
            For Each dr As DataRow In dt.Rows
                ' Passing Nothing as the default keeps a NULL value distinct from stored empty
                ' text. When two rows share a name (ignoring case), the later one wins.
                m_dictValues(modGeneral.NullToString(dr("name"))) = modGeneral.NullToString(dr("value"), Nothing)
            Next
            ' Auto-implemented properties (backing field "_Name") take their stored values here.
            For Each p In GetType(cProgramSettings).GetProperties()
                Dim sValue As String = Nothing
                ' Properties with their own Get and Set, such as DBVersion or NCUDF1, have no such
                ' field. They are skipped here and read the cache on each Get instead.
                If GetType(cProgramSettings).GetField("_" & p.Name, BindingFlags.NonPublic Or BindingFlags.Instance) Is Nothing Then Continue For
                ' With no row, or a NULL value, the initializer's default stays; for example,
                ' ServerPort keeps 8080.
                If Not m_dictValues.TryGetValue(p.Name, sValue) OrElse sValue Is Nothing Then Continue For
                Try
                    ' Assigning an auto-implemented property does not call SetText, so loading
                    ' never writes anything back.
                    p.SetValue(Me, FromText(sValue, p.PropertyType))
                Catch ex As Exception
                    ' A value that does not convert keeps the default.
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Turns stored text into a property's type, mirroring what SaveSetting writes. Enums are
        ''' parsed by name ignoring case, and numeric text is also accepted. Colours come from HTML
        ''' colour text. Booleans go through NullToBoolean, so "yes" or "1" work and unknown text
        ''' gives False instead of throwing. Anything else goes through Convert.ChangeType in the
        ''' invariant culture, so a Double is read from "8.5" on any machine.
        ''' </summary>
        Private Shared Function FromText(sValue As String, t As Type) As Object
            If t.IsEnum Then Return [Enum].Parse(t, sValue, True)
            If t Is GetType(Color) Then Return ColorTranslator.FromHtml(sValue)
            If t Is GetType(Boolean) Then Return modGeneral.NullToBoolean(sValue)
            Return Convert.ChangeType(sValue, t, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Reads only the cache, never the database, so a row changed by another process after
        ''' construction is not seen until a new instance is made.
        ''' </summary>
        Private Function GetText(sName As String, sDefault As String) As String
            Dim sValue As String = Nothing
            If m_dictValues.TryGetValue(sName, sValue) AndAlso sValue IsNot Nothing Then Return sValue
            Return sDefault
        End Function

        ''' <summary>Writes one setting: updates its row, or inserts it when there is none.</summary>
        Private Sub SetText(sName As String, sValue As String)
            ' The cache is updated before the database write, so later Gets return the new value
            ' at once.
            m_dictValues(sName) = sValue
            Dim sErr As String = ""
            ' Uses a connection of its own, opened and disposed here, so the write is never part
            ' of a caller's connection or transaction.
            Using conn = m_db.CreateDbConnection()
                conn.Open()
                ' One parameter list serves both statements; on insert, @now fills created_at and
                ' updated_at alike.
                Dim lst As New List(Of DbParameter) From {
                    modDatabase.NewDbParameter("@name", DbType.String, sName),
                    modDatabase.NewDbParameter("@value", DbType.String, sValue),
                    modDatabase.NewDbParameter("@now", DbType.DateTime, modDatabase.UtcNowForDBInsert())}
                ' The update runs first, and the insert follows only when exactly zero rows
                ' changed, meaning no row has this name yet. Repeated writes of a name therefore
                ' reuse its row instead of adding rows.
                If modDatabase.ExecuteNonQuery("UPDATE settings SET value = @value, updated_at = @now WHERE name = @name", lst, sErr, conn) = 0 Then
                    modDatabase.ExecuteNonQuery("INSERT INTO settings (name, value, created_at, updated_at) VALUES (@name, @value, @now, @now)", lst, sErr, conn)
                End If
            End Using
        End Sub

        ''' <summary>Writes the current value of a plain setting (one of the region below, e.g. after the Settings window changed it) to its row.</summary>
        Public Sub SaveSetting(sName As String)
            ' Only names with a "_Name" backing field are written, which means the
            ' auto-implemented properties. The lookups here match case exactly, unlike the cache.
            ' Properties with their own Set already write on assignment, so for them this does
            ' nothing.
            If GetType(cProgramSettings).GetField("_" & sName, BindingFlags.NonPublic Or BindingFlags.Instance) Is Nothing Then Return
            Dim o = GetType(cProgramSettings).GetProperty(sName).GetValue(Me)
            ' Colours go out as HTML text for FromText to read back. Other values go out as
            ' invariant-culture text, so 8.5 is written as "8.5" and True as "True".
            SetText(sName, If(TypeOf o Is Color, ColorTranslator.ToHtml(CType(o, Color)), Convert.ToString(o, Globalization.CultureInfo.InvariantCulture)))
        End Sub

        ''' <summary>Every stored setting, by name.</summary>
        Public ReadOnly Property AllVariables As Hashtable
            Get
                ' Each Get builds a new table with case-insensitive keys like the cache, so
                ' changing it does not touch the settings. It holds the loaded rows plus SetText
                ' writes, not auto-implemented properties changed without SaveSetting.
                Dim ht As New Hashtable(StringComparer.OrdinalIgnoreCase)
                For Each kv In m_dictValues
                    ht(kv.Key) = kv.Value
                Next
                Return ht
            End Get
        End Property

#Region "Settings that the programs assign"
        Public Property DBVersion As Integer
            Get
                ' Stored text that is not numeric, or that lies outside the Integer range, gives
                ' 0. "12.7" gives 12, since NullToInteger truncates.
                Return modGeneral.NullToInteger(GetText("DBVersion", "0"))
            End Get
            Set(value As Integer)
                SetText("DBVersion", value.ToString())
            End Set
        End Property

        Public Property TimestampDisplayFormat As String
            Get
                Return GetText("TimestampDisplayFormat", "MM/dd hh:mm:ss tt")
            End Get
            Set(value As String)
                SetText("TimestampDisplayFormat", value)
            End Set
        End Property

        Public Property ShowFreedomReaderForm As Boolean
            Get
                ' value.ToString() writes "True" or "False", which NullToBoolean reads back;
                ' unknown stored text gives False.
                Return modGeneral.NullToBoolean(GetText("ShowFreedomReaderForm", "False"))
            End Get
            Set(value As Boolean)
                SetText("ShowFreedomReaderForm", value.ToString())
            End Set
        End Property

        Public Property iPagination As Integer
            Get
                ' With no row, or text that is not a number, this gives 100.
                Return modGeneral.NullToInteger(GetText("iPagination", "100"))
            End Get
            Set(value As Integer)
                SetText("iPagination", value.ToString())
            End Set
        End Property

        ''' <summary>Milliseconds before migration 12 and seconds after it.</summary>
        Public Property MaxTimeToHoldEmail As Integer
            Get
                Return modGeneral.NullToInteger(GetText("MaxTimeToHoldEmail", "300"))
            End Get
            Set(value As Integer)
                SetText("MaxTimeToHoldEmail", value.ToString())
            End Set
        End Property

        Public Property SendEmailIfNotSeen As Integer
            Get
                Return modGeneral.NullToInteger(GetText("SendEmailIfNotSeen", "0"))
            End Get
            Set(value As Integer)
                SetText("SendEmailIfNotSeen", value.ToString())
            End Set
        End Property

        ''' <summary>The data managers' settings (data_manager_type, dm_guid, enable_data_manager ...).</summary>
        Public Property DataManagerSettingsList As List(Of Hashtable)
            Get
                ' No row or empty text gives a new empty list. Otherwise each Get deserializes a
                ' fresh copy, so changes to the returned list or its tables are kept only when the
                ' whole list is assigned back.
                Dim s = GetText("DataManagerSettingsList", "")
                If s = "" Then Return New List(Of Hashtable)
                Return CType(modGeneral.DeSerializeDataFromB64(s), List(Of Hashtable))
            End Get
            Set(value As List(Of Hashtable))
                ' The whole list is serialized into one row each time, and every value in its
                ' tables must be serializable for this to succeed.
                SetText("DataManagerSettingsList", modGeneral.SerializeDatatoB64(value))
            End Set
        End Property

        ''' <summary>
        ''' NCUDF1 to NCUDF10 all forward their number to GetUDF and SetUDF. Each is stored in the
        ''' row named "NCUDF" plus the number, so NCUDF3 is stored in row NCUDF3.
        ''' </summary>
        Public Property NCUDF1 As UDFWithType
            Get
                Return GetUDF(1)
            End Get
            Set(value As UDFWithType)
                SetUDF(1, value)
            End Set
        End Property
        Public Property NCUDF2 As UDFWithType
            Get
                Return GetUDF(2)
            End Get
            Set(value As UDFWithType)
                SetUDF(2, value)
            End Set
        End Property
        Public Property NCUDF3 As UDFWithType
            Get
                Return GetUDF(3)
            End Get
            Set(value As UDFWithType)
                SetUDF(3, value)
            End Set
        End Property
        Public Property NCUDF4 As UDFWithType
            Get
                Return GetUDF(4)
            End Get
            Set(value As UDFWithType)
                SetUDF(4, value)
            End Set
        End Property
        Public Property NCUDF5 As UDFWithType
            Get
                Return GetUDF(5)
            End Get
            Set(value As UDFWithType)
                SetUDF(5, value)
            End Set
        End Property
        Public Property NCUDF6 As UDFWithType
            Get
                Return GetUDF(6)
            End Get
            Set(value As UDFWithType)
                SetUDF(6, value)
            End Set
        End Property
        Public Property NCUDF7 As UDFWithType
            Get
                Return GetUDF(7)
            End Get
            Set(value As UDFWithType)
                SetUDF(7, value)
            End Set
        End Property
        Public Property NCUDF8 As UDFWithType
            Get
                Return GetUDF(8)
            End Get
            Set(value As UDFWithType)
                SetUDF(8, value)
            End Set
        End Property
        Public Property NCUDF9 As UDFWithType
            Get
                Return GetUDF(9)
            End Get
            Set(value As UDFWithType)
                SetUDF(9, value)
            End Set
        End Property
        Public Property NCUDF10 As UDFWithType
            Get
                Return GetUDF(10)
            End Get
            Set(value As UDFWithType)
                SetUDF(10, value)
            End Set
        End Property

        Private Function GetUDF(i As Integer) As UDFWithType
            Dim s = GetText("NCUDF" & i, "")
            ' No row gives an empty UDF of type STRING rather than Nothing, so callers can read it
            ' without a check.
            If s = "" Then Return New UDFWithType("", UDFWithType.UDF_TYPES.STRING)
            ' Each Get returns a fresh deserialized object, so a change to it lasts only if it is
            ' assigned back through the matching NCUDF property.
            Return CType(modGeneral.DeSerializeDataFromB64(s), UDFWithType)
        End Function

        Private Sub SetUDF(i As Integer, udf As UDFWithType)
            SetText("NCUDF" & i, modGeneral.SerializeDatatoB64(udf))
        End Sub
#End Region

#Region "Settings that the Settings window edits (SaveSetting writes them)"
        ''' <summary>
        ''' The initializers here are the defaults kept when a row is missing or does not convert.
        ''' Assigning one of these properties changes only memory until SaveSetting is called with
        ''' its name.
        ''' </summary>
        Public Property NCZone As String = "Zone"
        Public Property NCUser As String = "User"
        Public Property NCDoor As String = "Door"
        Public Property NCPluralZone As String = "Zones"
        Public Property NCPluralUser As String = "Users"
        Public Property NCPluralDoor As String = "Doors"
        Public Property MainAppFunction As String = "Entry / Exit"
        Public Property LogLevelDataManager As Integer = 2
        Public Property LogLevelDesktop As Integer = 2
        Public Property LogLevelHandheld As Integer = 2
        Public Property LogLevelRFID As Integer = 2
        Public Property LogLevelService As Integer = 2
        Public Property AlertTypeOnDataManagerError As ALERT_NOTIFICATIONS = ALERT_NOTIFICATIONS.atNone
        Public Property AlertTypeOnMuster As ALERT_NOTIFICATIONS = ALERT_NOTIFICATIONS.atNone
        Public Property AlertTypeOnPanic As ALERT_NOTIFICATIONS = ALERT_NOTIFICATIONS.atNone
        Public Property AlertTypeOnRFIDError As ALERT_NOTIFICATIONS = ALERT_NOTIFICATIONS.atNone
        Public Property AutoGenerateMin As Integer = 1
        Public Property AutoGenerateMax As Integer = 999999
        Public Property BadgePrintResolution As Integer = 300
        Public Property DisplayTimeSinceLastSeenTimestamp As Boolean = False
        Public Property EnableMusterEmails As Boolean = False
        Public Property EnableMusterOnSMS As Boolean = False
        Public Property EnableVehicles As Boolean = False
        Public Property HandheldSetupAutoCreateDoors As Boolean = False
        Public Property HandheldSetupReaderProfileID As Integer = 0
        Public Property HighlightOccupants As Boolean = False
        Public Property MusterEmails As String = ""
        Public Property MusterReportName As String = ""
        Public Property OccupantHighlightColor_1 As Color = Color.LightGreen
        Public Property OccupantHighlightColor_2 As Color = Color.Yellow
        Public Property OccupantHighlightColor_3 As Color = Color.LightCoral
        Public Property OccupantHighlightDuration_1 As Double = 8
        Public Property OccupantHighlightDuration_2 As Double = 12
        Public Property OccupantHighlightDuration_3 As Double = 24
        Public Property PasswordExpirationDays As Integer = 0
        Public Property ProcessBadgeActivityPairing As Boolean = True
        Public Property RFIDDTrendIntervalms As Integer = 1000
        Public Property RFIDDebug As Boolean = False
        Public Property RFIDDownloadInterval As Integer = 60
        Public Property RFIDEnableWiegandBadgeConversion As Boolean = False
        Public Property RFIDEvaluationInterval As Integer = 1000
        Public Property RFIDEvaluationMethod As Integer = 0
        Public Property RFIDMinSecondsBetweenActivities As Integer = 0
        Public Property RFIDNullValuesToAverageScans As Integer = 0
        Public Property RFIDNullValuesToTrim As Integer = 0
        Public Property RFIDRequireActivityFromEntryAndExit As Boolean = False
        Public Property RFIDTrendPercentageThreshold As Double = 0
        Public Property RFIDTrendThresholdMinScans As Integer = 0
        Public Property RfidSmoothingCoefficient As Double = 0
        Public Property RequireAdminToAddEdit As Boolean = False
        Public Property RequireReaderCredentials As Boolean = False
        Public Property ServerPort As Integer = 8080
        Public Property ServerSSLPort As Integer = 8443
        Public Property ShowGPSColumnsInActivityHistory As Boolean = False
        Public Property SyncUsersWithoutBadges As Boolean = True
        Public Property ThumbnailQuality As Integer = 80
        Public Property ThumbnailSize As Integer = 150
        Public Property TwilioAccountID As String = ""
        Public Property TwilioAuthentication As String = ""
        Public Property TwilioPhoneNumber As String = ""
        Public Property UpdatedDefaultReportFilesLocation As String = ""
        Public Property UpdatedDefaultReportLocation As String = ""
        Public Property WebSocketSSL As Boolean = False
        ''' <summary>
        ''' Text that modWiegandFormats.ReadWiegandFormats parses into g_aWF; it is stored in one
        ''' row as it stands, line breaks included.
        ''' </summary>
        Public Property WiegandFormatData As String = ""
#End Region
    End Class

End Namespace

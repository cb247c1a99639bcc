' Reader settings, antenna settings and tag sightings that the RFID manager and the server share.

Public Module modSharedRFIDEnums
    ''' <summary>What the manager reports: every sighting, or activities at antennas.</summary>
    Public Enum RFID_FILTER_MODE
        NO_FILTER = 0
        ACTIVITY_FILTER = 1
    End Enum
End Module

Public Module modXPEXPTSharedRFID

    ''' <summary>Stores a Freedom board's memory image and the last byte read from it.</summary>
    Public Delegate Sub SaveMemoryEvent(iRFIDReaderId As Integer, baMemory As Byte(), iLastByteRead As Integer)

    ''' <summary>One RFID reader as configured in table rfid_readers.</summary>
    Public Class RFIDReaderInfo
        Public iRFIDReaderID As Integer
        Public sReaderName As String
        Public iTypeId As Integer
        Public bEnabled As Boolean
        Public bOnlyKnownTags As Boolean
        Public bSingleTagMode As Boolean
        Public iConnectionType As Integer
        Public sIPAddress As String
        Public iTCPPort As Integer
        Public iComPort As Integer
        Public iBaudRate As Integer
        Public sUsername As String
        Public sPassword As String
        Public iTagCollectionInterval As Integer
        Public iWaitToSendAlertMS As Integer = 45000
        Public iSecondsUntilUpdatePersonel As Integer
        Public iNumberofMillisecondsVendGate As Integer
        Public iSearchMode As Integer
        Public iReaderMode As Integer
        Public iSession As Integer
        Public iRebootAfterFailures As Integer
        Public iLinkDownThreshold As Integer
        Public iKeepAliveTimeout As Integer
        Public bQueryMode As Boolean
        Public FreedomMemory As Byte()
        Public iLastReadByte As Integer
        Public DaysBetweenPurge As Integer
        Public FreedomVersionOld As Boolean
        Public iBadgeAllocation As Integer
        Public lAntennaInfo As New List(Of RFIDAntennaInfo)
    End Class

    ''' <summary>One antenna port of a reader and the XPressEntry reader (ReaderID) it stands for.</summary>
    Public Class RFIDAntennaInfo
        Public ReaderID As Integer
        Public AntennaPort As Integer
        Public liModes As New List(Of Integer)
        Public bProcessAsTrend As Boolean
        Public bProcessActivitiesTwice As Boolean
        Public LocationID As Integer
        Public LocationType As modRFIDHelpers.ANTENNA_LOCATION_TYPES
        Public bOnlyKnownTags As Boolean
        Public ReaderType As Integer
        Public bSingleTagMode As Boolean
        Public Power As String
    End Class

    ''' <summary>A tag seen at an antenna, as the manager hands it to the server.</summary>
    Public Class RecentActivity
        Public TagNo As String
        Public TimeStamp As DateTime
        ''' <summary>The XPressEntry reader (the antenna's readers row).</summary>
        Public iReaderID As Integer
        Public LocationID As Integer
        Public ReaderType As modRFIDHelpers.RFID_READER_TYPES
        Public RSSI As Integer
        Public MillisecondsFromDavesPrime As Long
        Public BatteryLevel As Integer
        Public Success As Boolean = True
        Public sMessage As String = ""
        Public bProcessOnlyKnownTags As Boolean
        Public bProcessActivitiesTwice As Boolean
        Public bSingleTagModeScan As Boolean
    End Class

End Module

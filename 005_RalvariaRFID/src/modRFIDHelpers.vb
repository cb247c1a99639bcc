' Reader types, antenna and connection settings shared by the RFID readers and the server.

Public Module modRFIDHelpers

    Public Enum RFID_READER_TYPES
        NONE = 0
        UHF_APEXX = 1
        UHF_AWID = 2
        UHF_FREEDOM = 3
        UHF_PRS = 4
        HANDHELD_CAEN = 5
        HANDHELD_IOTAG = 6
        RFID_XPE = 7
    End Enum

    ''' <summary>What an antenna is placed at.</summary>
    Public Enum ANTENNA_LOCATION_TYPES
        DOOR = 0
        ZONE = 1
    End Enum

    ''' <summary>How a reader is reached; rfid_readers.connection_mode holds the number.</summary>
    Public Enum CONNECTION_MODE
        CONNECTION_MODE_TCP = 0
        CONNECTION_MODE_SERIAL = 1
    End Enum

    ''' <summary>One antenna port of a reader.</summary>
    Public Class RFIDAntenna
        Public iPort As Integer
        Public iReaderID As Integer
    End Class

    ''' <summary>A badge holder that a reader may admit, as the server sends them to the readers.</summary>
    Public Structure RFIDUserInfo
        Public sBadge As String
        Public sRawBadgeData As String
        Public iBadge As Integer
        Public iFacilityCode As Integer
        Public sFirstName As String
        Public sLastName As String
        Public sCompanyName As String
        Public iGroupId As Integer
        Public iRFIDReaderId As Integer
        Public bIsUHF As Boolean
    End Structure

    Public Function GetReaderTypeName(iType As Integer) As String
        Return CType(iType, RFID_READER_TYPES).ToString()
    End Function

    ''' <summary>
    ''' Reads one value from a reader's other_settings text, which holds "key=value" pairs split by
    ''' semicolons or line breaks. A missing key gives sDefault.
    ''' </summary>
    Public Function GetSettingsFromOtherSetting(sOtherSettings As String, sKey As String, Optional sDefault As String = "") As String
        For Each sPair In If(sOtherSettings, "").Split({";"c, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Dim iEquals = sPair.IndexOf("="c)
            If iEquals > 0 AndAlso String.Equals(sPair.Substring(0, iEquals).Trim(), sKey, StringComparison.OrdinalIgnoreCase) Then
                Return sPair.Substring(iEquals + 1).Trim()
            End If
        Next
        Return sDefault
    End Function

End Module

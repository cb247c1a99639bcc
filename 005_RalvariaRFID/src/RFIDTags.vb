' Tag types of the RFID library: a single scan (clsRFIDTag) and a tag in the field with its sighting count (RFIDTagWithCount).

''' <summary>One tag as a reader reported it.</summary>
Public Class clsRFIDTag
    Public TagNo As String
    Public TimeStamp As DateTime

    Public Sub New(sTagNo As String, dtTimeStamp As DateTime)
        TagNo = sTagNo
        TimeStamp = dtTimeStamp
    End Sub
End Class

''' <summary>A tag in a reader's field: first and last sighting and how often it was seen.</summary>
Public Class RFIDTagWithCount
    Public sTagNo As String
    Public FirstSeenTimeStamp As DateTime
    Public LastSeenTimeStamp As DateTime
    Public iTimesSeenCount As Integer = 1

    Public Sub New(sTag As String, dtTimeStamp As DateTime)
        sTagNo = sTag
        FirstSeenTimeStamp = dtTimeStamp
        LastSeenTimeStamp = dtTimeStamp
    End Sub
End Class

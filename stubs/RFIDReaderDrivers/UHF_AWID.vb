' Stand-in for the driver of an AWID UHF RFID reader, a device that is not part of this code
' base. It connects to nothing; the tags it is given through ScanTags are reported through
' cBaseRFIDClass's events as if the reader had seen them.
Imports Ralvaria.RFID

Public Class UHF_AWID
    Inherits cBaseRFIDClass

    ''' <summary>Reports the tags as seen now by this reader.</summary>
    Public Sub ScanTags(ParamArray sTags As String())
        m_bConnected = True
        RaiseTagsScanned(sTags.Select(Function(s) New clsRFIDTag(s, DateTime.Now)).ToList())
    End Sub
End Class

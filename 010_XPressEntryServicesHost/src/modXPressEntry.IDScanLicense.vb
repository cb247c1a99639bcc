' The ID-scan licence that the program loads for the handheld readers; empty until it does.
Partial Public Module modXpressEntry
    Public g_sIDScanLicense As String = ""
    Public g_sIDScanMRZLicense As String = ""
    Public g_iIDScanLicenseCount As Integer = 0
End Module

Imports System.Windows.Forms

Namespace XPressReports

    ''' <summary>
    ''' The report engine that the program hands to modXpressEntry.g_xpr (cXPressReports); these
    ''' are the calls the parts make on it.
    ''' </summary>
    Public Interface IXPressReports
        Function InitializeXPressReports(sConn As String, sConnType As String, sReportsConn As String, sReportsConnType As String, bClient As Boolean,
                                         bUpdateDefaultReportFile As Boolean, sDefaultReportFile As String, sDefaultReportFilesFile As String,
                                         sCulture As String, ByRef sErr As String) As Boolean
        Sub ShutdownXPressReports()
        Function LoadReportByName(sName As String, sFolder As String) As ReportInformation
        Function BuildDefaultReportName(sName As String) As String
        Function GenerateReport(ri As ReportInformation, rv As XPRReportValues, eMode As GenerationModes, ByRef byResult As Byte(), sFile As String, bShow As Boolean, ByRef sErr As String) As Boolean
        Function SendEmailReport(sRecipients As String, sSubject As String, sBody As String, sAttachment As String, bHtml As Boolean, ByRef sErr As String) As Boolean
    End Interface

    Public Module modXPressReportsEnums
        Public Enum GenerationModes
            ToPDF = 0
            File = 1
        End Enum
    End Module

    ''' <summary>The engine's windows that the program closes when it ends; Nothing while none is open.</summary>
    Public Module modXPressReports
        Public g_frmReportWiz As Form
        Public g_frmCustomReports As Form
        Public g_frmFilters As Form
        Public g_frmReportFiles As Form
        Public g_frmReportSections As Form
        Public g_frmScheduleReports As Form
    End Module

    ''' <summary>One filter value of a report run, e.g. name "Muster ID" with its value.</summary>
    Public Class XPRFilter
        Public name As String
        Public sValue As String
    End Class

    ''' <summary>The values a report runs with.</summary>
    Public Class XPRReportValues
        Public lstFilterDatas As New List(Of XPRFilter)
    End Class

    ''' <summary>A report design: its name, the names of its filters and the SQL it runs.</summary>
    Public Class ReportInformation
        Public name As String
        Public lstFilterNames As New List(Of String)
        Public sSQL As String

        ''' <summary>One empty value for each filter of the report.</summary>
        Public Function BuildDefaultReportValues() As XPRReportValues
            Dim rv As New XPRReportValues()
            For Each sName In lstFilterNames
                rv.lstFilterDatas.Add(New XPRFilter With {.name = sName, .sValue = ""})
            Next
            Return rv
        End Function
    End Class

    Public Class HelperFunctions
        ''' <summary>The current time as the database stores it (modDatabase.UtcNowForDBInsert).</summary>
        Public Shared Function UtcNowForDBInsert() As DateTime
            Return Ralvaria.DatabaseSync.modDatabase.UtcNowForDBInsert()
        End Function
    End Class

End Namespace

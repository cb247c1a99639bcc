Imports System.IO
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports PdfSharpCore.Drawing
Imports PdfSharpCore.Pdf
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Utilities

Namespace XPressReports

    ''' <summary>
    ''' The report engine of the program (modXpressEntry.g_xpr). Its report designs are read from the
    ''' default report file (Reports\DefaultXPEReportsSQLite.sql beside the program): for each report
    ''' its name, its filters and the SQL it runs on the program's database. A report is rendered to
    ''' PDF by PdfSharpCore and mailed through the SMTP server of the program's settings (smtp_*).
    ''' The other arguments of the calls (report-files file, culture, folder, mode, file, show) are
    ''' those of the maker's engine; no caller in the code base uses them.
    ''' </summary>
    Public Class cXPressReports
        Implements IXPressReports

        Private m_db As cDb
        Private ReadOnly m_lstReports As New List(Of ReportInformation)

        ''' <summary>
        ''' Opens the reports on the database of sReportsConn (provider name sReportsConnType) and reads
        ''' the designs of sDefaultReportFile; False, with sErr set, when that file cannot be read.
        ''' </summary>
        Public Function InitializeXPressReports(sConn As String, sConnType As String, sReportsConn As String, sReportsConnType As String, bClient As Boolean,
                                                bUpdateDefaultReportFile As Boolean, sDefaultReportFile As String, sDefaultReportFilesFile As String,
                                                sCulture As String, ByRef sErr As String) As Boolean Implements IXPressReports.InitializeXPressReports
            m_db = New cDb(sReportsConn, sReportsConnType)
            m_lstReports.Clear()
            Try
                Dim sText As String = File.ReadAllText(sDefaultReportFile)
                For Each m As Match In Regex.Matches(sText, "^--\s*report:(.*)$((?:.|\n)*?)(?=^--\s*report:|\z)", RegexOptions.Multiline)
                    Dim ri As New ReportInformation With {.name = m.Groups(1).Value.Trim()}
                    Dim lstSQL As New List(Of String)
                    For Each sLine In m.Groups(2).Value.Split({vbLf}, StringSplitOptions.None)
                        Dim mFilter = Regex.Match(sLine, "^--\s*filter:(.*)$")
                        If mFilter.Success Then
                            ri.lstFilterNames.Add(mFilter.Groups(1).Value.Trim())
                        Else
                            lstSQL.Add(sLine.TrimEnd())
                        End If
                    Next
                    ri.sSQL = String.Join(vbLf, lstSQL).Trim().TrimEnd(";"c)
                    m_lstReports.Add(ri)
                Next
                Return True
            Catch ex As Exception
                sErr = ex.Message
                Return False
            End Try
        End Function

        Public Sub ShutdownXPressReports() Implements IXPressReports.ShutdownXPressReports
            m_lstReports.Clear()
        End Sub

        ''' <summary>The design of the report named sName (any case); Nothing when there is none.</summary>
        Public Function LoadReportByName(sName As String, sFolder As String) As ReportInformation Implements IXPressReports.LoadReportByName
            Return m_lstReports.FirstOrDefault(Function(ri) String.Equals(ri.name, sName, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>A name for one run of a report, fit for a file name: "Finished Muster 2026-12-14 201503".</summary>
        Public Function BuildDefaultReportName(sName As String) As String Implements IXPressReports.BuildDefaultReportName
            Return sName & " " & DateTime.Now.ToString("yyyy-MM-dd HHmmss")
        End Function

        ''' <summary>
        ''' Runs the report's SQL with its filter values as parameters and renders the rows to a PDF,
        ''' byResult; False, with sErr set, when the query fails.
        ''' </summary>
        Public Function GenerateReport(ri As ReportInformation, rv As XPRReportValues, eMode As GenerationModes, ByRef byResult As Byte(), sFile As String, bShow As Boolean, ByRef sErr As String) As Boolean Implements IXPressReports.GenerateReport
            Dim lstParams = rv.lstFilterDatas.Select(Function(f) NewDbParameter("@" & f.name.Trim().ToLower().Replace(" ", "_"), DbType.String,
                                                                               If(String.IsNullOrEmpty(f.sValue), Nothing, f.sValue))).ToList()
            Dim dt = m_db.GetDataTableBySQL(ri.sSQL, lstParams, sErr:=sErr)
            If dt Is Nothing Then Return False
            byResult = RenderPDF(ri.name, rv, dt)
            Return True
        End Function

        Private Shared Function CellText(o As Object) As String
            If TypeOf o Is DateTime Then Return CDate(o).ToString("yyyy-MM-dd HH:mm")
            Return Convert.ToString(o)
        End Function

        ''' <summary>The title, the filter values, then the columns' titles and one line a row, on as many A4 pages as they need.</summary>
        Private Shared Function RenderPDF(sTitle As String, rv As XPRReportValues, dt As DataTable) As Byte()
            Const MARGIN As Double = 40, LINE As Double = 14
            Dim fnt As New XFont("Arial", 9), fntBold As New XFont("Arial", 9, XFontStyle.Bold)
            Using doc As New PdfDocument()
                doc.Info.Title = sTitle
                Dim page As PdfPage = Nothing, g As XGraphics = Nothing, y As Double = 0
                Dim dColWidth As Double = 0
                Dim lstHeaders = dt.Columns.Cast(Of DataColumn)().Select(Function(c) CType(c.ColumnName, Object)).ToList()
                Dim WriteLine = Sub(values As IList(Of Object), f As XFont)
                                    If g Is Nothing OrElse y > page.Height.Point - MARGIN Then
                                        If g IsNot Nothing Then g.Dispose()
                                        page = doc.AddPage()
                                        g = XGraphics.FromPdfPage(page)
                                        dColWidth = (page.Width.Point - 2 * MARGIN) / Math.Max(1, lstHeaders.Count)
                                        y = MARGIN
                                        If doc.PageCount = 1 Then
                                            g.DrawString(sTitle, New XFont("Arial", 14, XFontStyle.Bold), XBrushes.Black, MARGIN, y)
                                            y += LINE * 1.5
                                            g.DrawString("Printed " & DateTime.Now.ToString("yyyy-MM-dd HH:mm"), fnt, XBrushes.Black, MARGIN, y)
                                            y += LINE
                                            For Each fd In rv.lstFilterDatas
                                                g.DrawString(fd.name & ": " & fd.sValue, fnt, XBrushes.Black, MARGIN, y)
                                                y += LINE
                                            Next
                                            y += LINE
                                        End If
                                        If values IsNot lstHeaders Then
                                            For i = 0 To lstHeaders.Count - 1
                                                g.DrawString(CellText(lstHeaders(i)), fntBold, XBrushes.Black, MARGIN + i * dColWidth, y)
                                            Next
                                            y += LINE
                                        End If
                                    End If
                                    For i = 0 To values.Count - 1
                                        Dim s As String = CellText(values(i))
                                        While s.Length > 1 AndAlso g.MeasureString(s, f).Width > dColWidth - 4
                                            s = s.Substring(0, s.Length - 1)
                                        End While
                                        g.DrawString(s, f, XBrushes.Black, MARGIN + i * dColWidth, y)
                                    Next
                                    y += LINE
                                End Sub
                WriteLine(lstHeaders, fntBold)
                For Each row As DataRow In dt.Rows
                    WriteLine(row.ItemArray, fnt)
                Next
                If dt.Rows.Count = 0 Then WriteLine(New List(Of Object) From {"No records"}, fnt)
                g.Dispose()
                Using ms As New MemoryStream()
                    doc.Save(ms, False)
                    Return ms.ToArray()
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Mails sAttachment to the addresses of sRecipients (separated by "," or ";") through the
        ''' program's SMTP server; False, with sErr set, when it cannot be sent.
        ''' </summary>
        Public Function SendEmailReport(sRecipients As String, sSubject As String, sBody As String, sAttachment As String, bHtml As Boolean, ByRef sErr As String) As Boolean Implements IXPressReports.SendEmailReport
            Try
                Using msg As New MailMessage()
                    For Each sAddress In sRecipients.Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                        msg.To.Add(sAddress.Trim())
                    Next
                    msg.Subject = sSubject
                    msg.Body = sBody
                    msg.IsBodyHtml = bHtml
                    ' A Content-ID as .NET Framework gives every attachment (Mono gives none, which readers of it such as netDumbster fail on).
                    msg.Attachments.Add(New Attachment(sAttachment) With {.ContentId = Guid.NewGuid().ToString("N")})
                    Ralvaria.Alerts.cEmailAlertQueue.SendMail(msg)
                End Using
                Return True
            Catch ex As Exception
                sErr = modGeneral.GetExceptionText(ex, 25)
                Return False
            End Try
        End Function
    End Class

End Namespace

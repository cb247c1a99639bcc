Imports System.IO
Imports System.Net
Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Text
Imports Ralvaria.Utilities

''' <summary>
''' The occupancy web page (IWebOccupancy): the zones with the number of people in each, the
''' people in one zone, and the same as a CSV download. Its script, images and icon are the files
''' of the WebOccupancy folder beside the program.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class cWebOccupancy
    Implements IWebOccupancy

    ''' <summary>
    ''' The folder is found from the program's base directory, not the working directory, so the
    ''' files are found the same way however the host was started.
    ''' </summary>
    Private Shared ReadOnly Property FilesFolder As String
        Get
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WebOccupancy")
        End Get
    End Property

    ''' <summary>
    ''' Needs WebOperationContext.Current, so it only works while a web operation is being answered;
    ''' the text goes out as UTF-8 bytes, matching the charset in the content type.
    ''' </summary>
    Private Shared Function Reply(sText As String, sContentType As String) As Stream
        WebOperationContext.Current.OutgoingResponse.ContentType = sContentType
        Return New MemoryStream(Encoding.UTF8.GetBytes(sText))
    End Function

    ''' <summary>
    ''' Both uses of the title are HTML-encoded, but sBody goes in as given, so callers must encode
    ''' their own text. The head loads the script, icon and logo through the routes that GetJSFile,
    ''' FavIcon and GetImgFile answer.
    ''' </summary>
    Private Shared Function Page(sTitle As String, sBody As String) As Stream
        Return Reply("<!DOCTYPE html>" & vbNewLine & "<html><head><meta charset=""utf-8""><title>" & WebUtility.HtmlEncode(sTitle) & "</title>" &
                     "<link rel=""icon"" href=""/favicon.ico""><script src=""/js/occupancy.js""></script></head>" & vbNewLine &
                     "<body><img src=""/img/logo.png"" alt=""""><h1>" & WebUtility.HtmlEncode(sTitle) & "</h1>" & vbNewLine & sBody & "</body></html>", "text/html; charset=utf-8")
    End Function

    ''' <summary>One file of the folder sFolder (under WebOccupancy); not found when it is missing.</summary>
    Private Shared Function SendFile(sFolder As String, sFile As String, sContentType As String) As Stream
        ' Path.GetFileName keeps only the last part of sFile, so "../x.js" is looked up as "x.js"
        ' inside the folder; with sFolder "" (FavIcon) the path is WebOccupancy\favicon.ico.
        Dim sPath = Path.Combine(FilesFolder, sFolder, Path.GetFileName(sFile))
        If Not File.Exists(sPath) Then
            ' A missing file is answered with status 404 and an empty body; no exception is
            ' thrown.
            WebOperationContext.Current.OutgoingResponse.StatusCode = HttpStatusCode.NotFound
            Return New MemoryStream()
        End If
        WebOperationContext.Current.OutgoingResponse.ContentType = sContentType
        Return New MemoryStream(File.ReadAllBytes(sPath))
    End Function

    Public Function BaseRoute() As Stream Implements IWebOccupancy.BaseRoute
        Dim sb As New StringBuilder("<table><tr><th>" & WebUtility.HtmlEncode(g_Settings.NCZone) & "</th><th>Occupancy</th></tr>" & vbNewLine)
        For Each zd In GetZonesWithOccupancy()
            ' Each zone name links to "/<id>/", the zone's own page; the id and the count are
            ' numbers, so only the name needs encoding.
            sb.Append("<tr><td><a href=""/" & zd.id & "/"">" & WebUtility.HtmlEncode(zd.name) & "</a></td><td>" & zd.zone_occupancy & "</td></tr>" & vbNewLine)
        Next
        Return Page("Occupancy", sb.Append("</table>").ToString())
    End Function

    ''' <summary>The people in the zone as the table of BuildOccupantsCSVString's lines, the first one its header.</summary>
    Public Function GetOccupancy(zone_id As String) As Stream Implements IWebOccupancy.GetOccupancy
        ' The download link is relative, so from the page "/5/" the browser requests
        ' "/5/download".
        Dim sb As New StringBuilder("<p><a href=""/"">All</a> | <a href=""download"">Download CSV</a></p><table>" & vbNewLine)
        ' The first line of the CSV is its header, so its cells are th; after the first row sCell
        ' turns to td for every later row.
        Dim sCell = "th"
        For Each sLine In BuildOccupantsCSVString(zone_id).Split({vbNewLine}, StringSplitOptions.RemoveEmptyEntries)
            sb.Append("<tr>")
            For Each sField In sLine.Split(","c)
                sb.Append("<" & sCell & ">" & WebUtility.HtmlEncode(sField) & "</" & sCell & ">")
            Next
            sb.Append("</tr>" & vbNewLine)
            sCell = "td"
        Next
        ' Val reads the leading number of zone_id, so "12abc" gives 12 and text with no number
        ' gives 0; that id's zone name becomes the page title.
        Dim sZoneName = NullToString(Ralvaria.DatabaseSync.modDatabase.GetFieldFromID(CLng(Val(zone_id)), "zones", "name"))
        Return Page(sZoneName, sb.Append("</table>").ToString())
    End Function

    Public Function DownloadOccupancy(zone_id As String) As Stream Implements IWebOccupancy.DownloadOccupancy
        ' The header is set before the body is returned and uses the same Val-parsed id, so "7"
        ' gives occupancy_7.csv and a non-numeric id gives occupancy_0.csv.
        WebOperationContext.Current.OutgoingResponse.Headers("Content-Disposition") = "attachment; filename=occupancy_" & CLng(Val(zone_id)) & ".csv"
        Return Reply(BuildOccupantsCSVString(zone_id), "text/csv; charset=utf-8")
    End Function

    Public Function GetJSFile(js_file As String) As Stream Implements IWebOccupancy.GetJSFile
        Return SendFile("js", js_file, "application/javascript")
    End Function

    Public Function GetImgFile(img_file As String) As Stream Implements IWebOccupancy.GetImgFile
        ' Every file of the img folder is sent as image/png, whatever its extension.
        Return SendFile("img", img_file, "image/png")
    End Function

    Public Function FavIcon() As Stream Implements IWebOccupancy.FavIcon
        Return SendFile("", "favicon.ico", "image/x-icon")
    End Function
End Class

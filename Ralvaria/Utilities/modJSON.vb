Imports System.Data
Imports System.Web.Script.Serialization

Namespace Ralvaria.Utilities

    Public Module modJSON

        ''' <summary>
        ''' A row as a JSON object, from a header of BuildHeaderString ("Caption" : "CaptionN¾" per
        ''' column N): each placeholder becomes the value of column N, dates written with
        ''' sDateFormat (ISO 8601 when Nothing), NULL as "".
        ''' </summary>
        Public Function ConvertDataRowToJSONString(sHeader As String, dr As DataRow, sDateFormat As String) As String
            Dim js As New JavaScriptSerializer()
            For k = dr.Table.Columns.Count - 1 To 0 Step -1
                Dim o = dr(k)
                Dim sValue As String
                If TypeOf o Is DateTime Then
                    sValue = CDate(o).ToString(If(sDateFormat, "o"))
                Else
                    sValue = modGeneral.NullToString(o)
                End If
                Dim sQuoted = js.Serialize(sValue)
                sHeader = sHeader.Replace("""" & dr.Table.Columns(k).Caption & k.ToString() & "¾""", sQuoted)
            Next
            Return "{" & sHeader & "}"
        End Function

    End Module

End Namespace

' Stand-in for XPressBadge.Controls.DrawingViewer, the badge designer's renderer, which is not
' part of this code base. It keeps the badge layout it is given and draws a blank badge of the
' requested resolution with the row's fields as text, so the badge printing code can run.
Imports System.Data
Imports System.Drawing

Namespace XPressBadge.Controls

    Public Class DrawingViewer
        Private m_sLayout As String = ""

        Public Sub InitializeComponent()
        End Sub

        Public Sub ClearBadge()
            m_sLayout = ""
        End Sub

        ''' <summary>Takes a badge layout; False with sMsg set when it is empty.</summary>
        Public Function Parse(sLayout As String, ByRef sMsg As String) As Boolean
            If String.IsNullOrWhiteSpace(sLayout) Then
                sMsg = "Empty badge layout"
                Return False
            End If
            m_sLayout = sLayout
            Return True
        End Function

        ''' <summary>A CR80 badge (3.375 x 2.125 in) at iDpi with the row's values written on it.</summary>
        Public Function ToBitmap(dr As DataRow, bFront As Boolean, iDpi As Integer) As Bitmap
            Dim bmp As New Bitmap(CInt(3.375 * iDpi), CInt(2.125 * iDpi))
            Using g = Graphics.FromImage(bmp), f As New Font(FontFamily.GenericSansSerif, 10)
                g.Clear(Color.White)
                Dim y = 10.0F
                If dr IsNot Nothing Then
                    For Each col As DataColumn In dr.Table.Columns
                        g.DrawString(col.ColumnName & ": " & dr(col).ToString(), f, Brushes.Black, 10, y)
                        y += f.GetHeight(g)
                    Next
                End If
            End Using
            Return bmp
        End Function
    End Class

End Namespace

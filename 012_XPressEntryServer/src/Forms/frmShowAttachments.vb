Imports System.Data.Common
Imports Ralvaria.DatabaseSync.modDatabase

''' <summary>
''' Shows the pictures attached to a badge activity.
''' </summary>
Public Class frmShowAttachments
    Inherits System.Windows.Forms.Form

    Friend WithEvents flpImages As FlowLayoutPanel

    Public Sub New()
        flpImages = New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Controls.Add(flpImages)
        ClientSize = New Size(640, 480)
        Text = "Attachments"
    End Sub

    ''' <summary>
    ''' Loads the attachments of badge activity iActivityID (activity type 1) and shows them.
    ''' </summary>
    Public Sub ShowAttachmentsForActivity(ByVal iActivityID As Integer)
        ' Earlier images are removed, so repeated calls on the same form do not pile up pictures.
        flpImages.Controls.Clear()
        Dim lstParams As New List(Of DbParameter) From {NewDbParameter("activity_id", DbType.Int32, iActivityID)}
        ' Only attachments of activity type 1 that are not deleted are read, and the id is passed
        ' as a parameter.
        Dim dt As DataTable = GetDataTableBySQL("SELECT image FROM activity_attachments WHERE activity_id = @activity_id AND activity_type = 1 AND deleted_at IS NULL", lstParams)
        If dt IsNot Nothing Then
            For Each dr As DataRow In dt.Rows
                ' Rows whose image is DBNull or not a byte array are skipped.
                If TypeOf dr("image") Is Byte() Then
                    Dim pic As New PictureBox With {.Size = New Size(300, 300), .SizeMode = PictureBoxSizeMode.Zoom}
                    ' The stream is left open because an Image made by Image.FromStream needs its
                    ' stream for as long as the image is used.
                    pic.Image = Image.FromStream(New IO.MemoryStream(CType(dr("image"), Byte())))
                    flpImages.Controls.Add(pic)
                End If
            Next
        End If
        ' The form is shown non-modally, even with no pictures, and BringToFront raises it when it
        ' is already open.
        Show()
        BringToFront()
    End Sub
End Class

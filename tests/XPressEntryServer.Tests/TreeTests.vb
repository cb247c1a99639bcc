Imports System.Windows.Forms
Imports Ralvaria.DatabaseSync.modDatabase
Imports XPressEntryServer
Imports XPressEntryServicesHost.modXpressEntry
Imports Xunit

Public Class TreeTests

    ''' <summary>A database made by the start-up's own path (LaunchDatabaseTool) in a new folder.</summary>
    Friend Shared Sub NewDatabase()
        g_sGlobalINIFolder = IO.Path.Combine(IO.Path.GetTempPath(), "xpe_" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        g_Settings = Nothing
        Assert.True(LaunchDatabaseTool(True, True, True))
    End Sub

    <Fact>
    Public Sub ZoneTree_ShowsTheZonesWithTheirOccupancy()
        NewDatabase()
        Dim iBuildingID As Integer = CInt(ExecuteScalarQuery("SELECT id FROM zones WHERE name = 'Building'"))
        Dim sErr As String = ""
        Assert.True(InsertRecord(New List(Of String) From {"id", "current_zone_id"}, New List(Of Object) From {7, iBuildingID}, "user_occupancy", g_sConn, 0, Nothing, Nothing, sErr), sErr)
        Using frm As New frmMain()
            frm.LoadActivityTreeView()
        End Using
        Assert.Equal("All " & g_Settings.NCPluralZone & " (1)", g_EquipmentTreeNode.Text)
        Dim tnBuilding As TreeNode = g_EquipmentTreeNode.Nodes.Cast(Of TreeNode)().Single(Function(tn) CInt(tn.Tag) = iBuildingID)
        Assert.Equal("Building (1)", tnBuilding.Text)
    End Sub

End Class

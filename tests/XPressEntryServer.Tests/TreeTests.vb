Imports System.Windows.Forms
Imports Ralvaria.DatabaseSync.modDatabase
Imports XPressEntryServer
Imports XPressEntryServicesHost.modXpressEntry
Imports Xunit

Public Class TreeTests

    ''' <summary>A database made by the start-up's own path (LaunchDatabaseTool) in a new folder.</summary>
    Friend Shared Sub NewDatabase()
        ' A GUID makes the folder new on every call, so no earlier test's database is reused. The
        ' trailing separator is needed because file paths are made by concatenation, as with
        ' g_sGlobalINIFolder & "xpress_entry_sample.db3".
        g_sGlobalINIFolder = IO.Path.Combine(IO.Path.GetTempPath(), "xpe_" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        ' Clearing g_Settings makes the tool load the new database's settings instead of keeping
        ' the last test's.
        g_Settings = Nothing
        Assert.True(LaunchDatabaseTool(True, True, True))
    End Sub

    <Fact>
    Public Sub ZoneTree_ShowsTheZonesWithTheirOccupancy()
        NewDatabase()
        Dim iBuildingID As Integer = CInt(ExecuteScalarQuery("SELECT id FROM zones WHERE name = 'Building'"))
        Dim sErr As String = ""
        ' The occupant is user id 7 with no users row; only the count in Building matters here.
        Assert.True(InsertRecord(New List(Of String) From {"id", "current_zone_id"}, New List(Of Object) From {7, iBuildingID}, "user_occupancy", g_sConn, 0, Nothing, Nothing, sErr), sErr)
        ' A sub-zone of zone Wing hangs under Wing, not under the Building's door of the same id.
        Dim iWingID As Integer = -1
        Assert.True(InsertRecord(New List(Of String) From {"name", "zone_outside"}, New List(Of Object) From {"Wing", 0}, "zones", g_sConn, 0, Nothing, Nothing, sErr, True, iWingID), sErr)
        ' The door is given Wing's id on purpose, so the door ids and zone ids in the tree clash.
        Assert.True(InsertRecord(New List(Of String) From {"id", "name", "zone_1_id", "zone_2_id"}, New List(Of Object) From {iWingID, "Back Door", iWingID, iBuildingID}, "doors", g_sConn, 0, Nothing, Nothing, sErr), sErr)
        Assert.True(InsertRecord(New List(Of String) From {"name", "zone_outside", "parent_zone_id"}, New List(Of Object) From {"Office", 0, iWingID}, "zones", g_sConn, 0, Nothing, Nothing, sErr), sErr)
        Using frm As New frmMain()
            ' LoadActivityTreeView fills the global g_EquipmentTreeNode, which is still read below
            ' after the form is disposed.
            frm.LoadActivityTreeView()
        End Using
        ' The root counts every occupant; the single row added above gives (1).
        Assert.Equal("All " & g_Settings.NCPluralZone & " (1)", g_EquipmentTreeNode.Text)
        Dim tnBuilding As TreeNode = g_EquipmentTreeNode.Nodes.Cast(Of TreeNode)().Single(Function(tn) CInt(tn.Tag) = iBuildingID)
        Assert.Equal("Building (1)", tnBuilding.Text)
        Dim tnWing As TreeNode = g_EquipmentTreeNode.Nodes.Cast(Of TreeNode)().Single(Function(tn) CInt(tn.Tag) = iWingID)
        ' Office has no occupancy rows, so it shows (0) under Wing.
        Assert.Contains(tnWing.Nodes.Cast(Of TreeNode)(), Function(tn) tn.Text = "Office (0)")
    End Sub

End Class

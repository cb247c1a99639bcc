Imports System.Data.Common
Imports System.Windows.Forms
Imports Ralvaria.Models
Imports Ralvaria.Utilities
Imports DataManagerBase.modDataManagerEnums

Namespace DataManagerBase

    ''' <summary>
    ''' What the server asks of a data manager (a plug-in that syncs the local tables with an
    ''' access-control system): settings, status, the syncs, activities and software events.
    ''' </summary>
    Public Interface IDataManager
        Sub SetSettings(ht As Hashtable, dbConn As cDb)
        Function GetStatus(ByRef sErr As String) As Boolean
        Function GetDataManagerType() As DATAMANAGER_TYPE
        Function UpdateTables(sender As Object) As Boolean
        Function UpdatePartialTables(sender As Object) As Boolean
        Function UpdateActivities(sender As Object) As Boolean
        Function UpdateOccupancy(sender As Object) As Boolean
        Function UpdateSingleTable(sender As Object, listName As LISTS, bPartial As Boolean, ByRef sErr As String, Optional ByRef oPreviousSyncData As Object = Nothing) As Boolean
        Function AddActivity(obj As ActivityData, sender As Object, ByRef sErr As String, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As ACTIVITY_RESULT
        Sub StartWatchingTables()
        Sub StopWatchingTables()
        Sub ProcessSoftwareEvents()
        Function GetTableDataFields(iList As LISTS) As List(Of String)
        Function ShowSettingsForm() As DialogResult
    End Interface

End Namespace

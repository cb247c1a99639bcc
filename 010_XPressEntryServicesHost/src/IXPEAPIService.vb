Imports System.ServiceModel
Imports Ralvaria.Models

''' <summary>
''' The calls of the XPressEntry API services, served over WCF (net.tcp) by the services host
''' (modXPEServices) and called by the server window's client on My.Settings.SynchronizerMachineName.
''' </summary>
<ServiceContract()>
Public Interface IXPEAPIService
    <OperationContract()> Function GetZones() As List(Of ZoneData)
    <OperationContract()> Function GetAlarmsCount() As Integer
    <OperationContract()> Function ExitUser(ByVal iUserID As Integer, ByVal iReaderID As Integer, ByVal sNotes As String, ByRef sError As String) As Boolean
    <OperationContract()> Sub DataManagerSync(ByVal gDataManager As Guid, ByVal eSyncType As modXPEModelDataTypes.SyncType)
    <OperationContract()> Sub UpdateCachedVersionsResponse()
    <OperationContract()> Sub ShowfrmReaderStatus()
End Interface

Imports System.ServiceModel
Imports System.ServiceModel.Security
Imports Ralvaria.Models

''' <summary>
''' The server window's client of the API services: each call opens its own channel, so a failed
''' call leaves no faulted channel behind.
''' </summary>
Public Class cXPEAPIServiceClient
    Private ReadOnly m_factory As ChannelFactory(Of IXPEAPIService)

    Public Sub New(ByVal factory As ChannelFactory(Of IXPEAPIService))
        m_factory = factory
    End Sub

    ''' <summary>The zones with their occupancy; Nothing, with sError set, when the services cannot be reached.</summary>
    Public Function GetZones(ByRef sError As String) As List(Of ZoneData)
        Dim lst As List(Of ZoneData) = Nothing
        If Not CallService(Sub(s) lst = s.GetZones(), sError) Then Return Nothing
        Return lst
    End Function

    ''' <summary>The number of unacknowledged alarms; throws when the services cannot be reached.</summary>
    Public Function GetAlarmsCount() As Integer
        Dim iCount As Integer = 0, sError As String = ""
        If Not CallService(Sub(s) iCount = s.GetAlarmsCount(), sError) Then Throw New CommunicationException(sError)
        Return iCount
    End Function

    ''' <summary>
    ''' Runs one call on a new channel; False, with sError set, when it fails. Mono's WCF leaves an
    ''' ambient transaction behind a failed call, which later database connections would join, so
    ''' the one before the call is put back.
    ''' </summary>
    Public Function CallService(ByVal act As Action(Of IXPEAPIService), ByRef sError As String) As Boolean
        Dim channel As IXPEAPIService = Nothing
        Dim txBefore As Transactions.Transaction = Transactions.Transaction.Current
        Try
            channel = m_factory.CreateChannel()
            act(channel)
            CType(channel, ICommunicationObject).Close()
            Return True
        Catch ex As Exception
            If channel IsNot Nothing Then CType(channel, ICommunicationObject).Abort()
            sError = ex.Message
            Return False
        Finally
            Transactions.Transaction.Current = txBefore
        End Try
    End Function

    Public Sub Close()
        m_factory.Abort()
    End Sub
End Class

''' <summary>
''' The services' state as the status bar shows it (frmMain.DisplayServiceState), and how the
''' start-up reached them (APIServicesState, the same numbers).
''' </summary>
Public Enum SERVICE_STATES
    RUNNING_LOCAL
    RUNNING_REMOTE
    [ERROR]
    [EXIT]
End Enum

Public Enum APIServicesState
    RunningLocal = SERVICE_STATES.RUNNING_LOCAL
    RunningRemote = SERVICE_STATES.RUNNING_REMOTE
    SomeError = SERVICE_STATES.ERROR
End Enum

Public Module modXPEAPIServiceClient

    ''' <summary>The client of the API services; Nothing until CreateOrUpdateXPEAPIServiceClient has made one.</summary>
    Public g_cXPEAPIServiceClient As cXPEAPIServiceClient = Nothing

    ''' <summary>Set by the start-up switch "servicesuccess".</summary>
    Public g_bServiceSuccess As Boolean = False

    ''' <summary>
    ''' Makes the client of the services on sMachineName, replacing the one before. The service's
    ''' certificate is checked only when bValidateCertificate; sCertificateIdentity is the DNS name
    ''' it must carry. With bTestConnection, a call must reach the services, else False with sErr.
    ''' </summary>
    Public Function CreateOrUpdateXPEAPIServiceClient(ByVal sMachineName As String, ByVal sUserName As String, ByVal sPassword As String,
                                                      ByVal bValidateCertificate As Boolean, ByVal sCertificateIdentity As String,
                                                      ByRef sErr As String, ByVal bTestConnection As Boolean) As Boolean
        Try
            If g_cXPEAPIServiceClient IsNot Nothing Then g_cXPEAPIServiceClient.Close()
            g_cXPEAPIServiceClient = Nothing
            Dim binding As NetTcpBinding = NewXPEAPIServiceBinding()
            Dim uri As New Uri("net.tcp://" & sMachineName & ":" & XPE_API_SERVICE_PORT & "/XPressEntryAPIService")
            Dim address As EndpointAddress = If(sCertificateIdentity = "", New EndpointAddress(uri),
                                                New EndpointAddress(uri, EndpointIdentity.CreateDnsIdentity(sCertificateIdentity)))
            Dim factory As New ChannelFactory(Of IXPEAPIService)(binding, address)
            If sUserName <> "" Then
                factory.Credentials.UserName.UserName = sUserName
                factory.Credentials.UserName.Password = sPassword
            End If
            If Not bValidateCertificate Then factory.Credentials.ServiceCertificate.Authentication.CertificateValidationMode = X509CertificateValidationMode.None
            Dim client As New cXPEAPIServiceClient(factory)
            If bTestConnection AndAlso Not client.CallService(Sub(s) s.GetAlarmsCount(), sErr) Then
                client.Close()
                Return False
            End If
            g_cXPEAPIServiceClient = client
            Return True
        Catch ex As Exception
            sErr = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Connects to the services that the settings name (serviceserver: this machine, remoteserver=:
    ''' another one); with SynchronizerMethod 1 the services are started here first, on this
    ''' program's database. SomeError, with sResultMessage, when they cannot be started or reached.
    ''' </summary>
    Public Function StartupOrConnectToXPEServices(ByRef sResultMessage As String) As APIServicesState
        If My.Settings.SynchronizerMethod = 1 AndAlso Not StartXPEServices(sResultMessage) Then Return APIServicesState.SomeError
        If Not CreateOrUpdateXPEAPIServiceClient(My.Settings.SynchronizerMachineName, "", "", My.Settings.ValidateServiceCertificate,
                                                 My.Settings.ServiceCertificateIdentity, sResultMessage, True) Then
            Return APIServicesState.SomeError
        End If
        Return If(My.Settings.SynchronizerMethod = 2, APIServicesState.RunningRemote, APIServicesState.RunningLocal)
    End Function

    ''' <summary>
    ''' Runs a call of the services; a failure is shown as the services' error state on the main
    ''' window's status bar.
    ''' </summary>
    Private Function CallXPEService(ByVal act As Action(Of IXPEAPIService), ByRef sError As String) As Boolean
        If g_cXPEAPIServiceClient Is Nothing Then
            sError = "Not connected to the XPressEntry services"
        ElseIf g_cXPEAPIServiceClient.CallService(act, sError) Then
            Return True
        End If
        If g_frmMainReference IsNot Nothing Then g_frmMainReference.DisplayServiceState(SERVICE_STATES.ERROR, sError)
        Return False
    End Function

    ''' <summary>Exits the user from every zone, as an exit at reader iReaderID.</summary>
    Public Function XPE_ExitUser(ByVal iUserID As Integer, ByVal iReaderID As Integer, ByVal sNotes As String, ByRef sError As String) As Boolean
        Dim bResult As Boolean = False, sServiceError As String = ""
        If Not CallXPEService(Sub(s) bResult = s.ExitUser(iUserID, iReaderID, sNotes, sServiceError), sError) Then Return False
        sError = sServiceError
        Return bResult
    End Function

    ''' <summary>Has the services read again the versions of the files that handhelds download.</summary>
    Public Sub XPE_UpdateCachedVersionsResponse()
        CallXPEService(Sub(s) s.UpdateCachedVersionsResponse(), "")
    End Sub

    Public Sub XPE_ShowfrmReaderStatus()
        CallXPEService(Sub(s) s.ShowfrmReaderStatus(), "")
    End Sub

    ''' <summary>Starts a sync of a data manager (Guid.Empty: all of them).</summary>
    Public Sub XPE_DataManagerFullSync(ByVal gDataManager As Guid)
        CallXPEService(Sub(s) s.DataManagerSync(gDataManager, modXPEModelDataTypes.SyncType.Full), "")
    End Sub

    Public Sub XPE_DataManagerPartialSync(ByVal gDataManager As Guid)
        CallXPEService(Sub(s) s.DataManagerSync(gDataManager, modXPEModelDataTypes.SyncType.Partial), "")
    End Sub

    Public Sub XPE_DataManagerOccupancySync(ByVal gDataManager As Guid)
        CallXPEService(Sub(s) s.DataManagerSync(gDataManager, modXPEModelDataTypes.SyncType.ZoneOccupancy), "")
    End Sub

    Public Sub XPE_DataManagerActivitySync(ByVal gDataManager As Guid)
        CallXPEService(Sub(s) s.DataManagerSync(gDataManager, modXPEModelDataTypes.SyncType.Activity), "")
    End Sub

End Module

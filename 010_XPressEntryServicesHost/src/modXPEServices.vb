Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports Ralvaria.DatabaseSync.modDatabase
Imports Ralvaria.Models
Imports Ralvaria.Utilities

''' <summary>
''' The XPressEntry services run on this machine: the API services (IXPEAPIService, net.tcp on
''' port 8733), the occupancy web page (IWebOccupancy, http on the ServerPort setting), the RFID
''' readers (cXPEServiceHost) and the data managers, all on the program's database.
''' </summary>
Public Module modXPEServices

    Public Const XPE_API_SERVICE_PORT As Integer = 8733

    ''' <summary>The running services' host; Nothing while they are stopped.</summary>
    Public g_cXPEServiceHost As cXPEServiceHost = Nothing

    Private m_apiServiceHost As ServiceHost = Nothing
    Private m_webOccupancyHost As WebServiceHost = Nothing

    ''' <summary>
    ''' The binding of the API services, the same on both sides. Mono's net.tcp serves no
    ''' transport security, so none is used.
    ''' </summary>
    Public Function NewXPEAPIServiceBinding() As NetTcpBinding
        Return New NetTcpBinding(SecurityMode.None)
    End Function

    ''' <summary>
    ''' Starts the services on the database of g_sConn, stopping those that ran before. False, with
    ''' sErr, when one of them cannot start; then none runs.
    ''' </summary>
    Public Function StartXPEServices(ByRef sErr As String) As Boolean
        StopXPEServices()
        Try
            g_cXPEServiceHost = New cXPEServiceHost(g_sConn, g_iConnType)
            ' Mono's WCF leaves an ambient transaction behind the opening of a host, which later
            ' database connections would join, so the one before is put back.
            Dim txBefore As Transactions.Transaction = Transactions.Transaction.Current
            Try
                m_apiServiceHost = New ServiceHost(New cXPEAPIService(g_cXPEServiceHost))
                m_apiServiceHost.AddServiceEndpoint(GetType(IXPEAPIService), NewXPEAPIServiceBinding(),
                                                    "net.tcp://localhost:" & XPE_API_SERVICE_PORT & "/XPressEntryAPIService")
                m_apiServiceHost.Open()
                m_webOccupancyHost = New WebServiceHost(New cWebOccupancy(), New Uri("http://localhost:" & g_Settings.ServerPort & "/"))
                m_webOccupancyHost.Open()
            Finally
                Transactions.Transaction.Current = txBefore
            End Try
            g_cXPEServiceHost.Start()
            StartDataManagers()
            Return True
        Catch ex As Exception
            sErr = ex.Message
            StopXPEServices()
            Return False
        End Try
    End Function

    ''' <summary>Stops the services that StartXPEServices started.</summary>
    Public Sub StopXPEServices()
        For Each host As ServiceHostBase In {m_apiServiceHost, m_webOccupancyHost}
            If host Is Nothing Then Continue For
            Try
                host.Close()
            Catch ex As Exception
                host.Abort()
            End Try
        Next
        m_apiServiceHost = Nothing
        m_webOccupancyHost = Nothing
        If g_cXPEServiceHost IsNot Nothing Then
            StopDataManagers()
            g_cXPEServiceHost.Stop()
            g_cXPEServiceHost = Nothing
        End If
    End Sub

    ''' <summary>The zones, but the deleted ones, each with the number of people in it.</summary>
    Public Function GetZonesWithOccupancy() As List(Of ZoneData)
        Dim lst As New List(Of ZoneData)
        Dim rows = GetDataRowsBySQL("SELECT id, external_id, name, description FROM zones WHERE deleted_at IS NULL ORDER BY name")
        If rows Is Nothing Then Return lst
        For Each dr As DataRow In rows
            Dim iZoneID = NullToInteger(dr("id"))
            lst.Add(New ZoneData With {.id = iZoneID, .external_id = NullToString(dr("external_id")), .name = NullToString(dr("name")),
                                       .description = NullToString(dr("description")), .zone_occupancy = GetZoneOccupancy(iZoneID)})
        Next
        Return lst
    End Function

End Module

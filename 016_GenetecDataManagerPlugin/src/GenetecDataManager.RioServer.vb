Imports System.Data.Common
Imports Genetec.Sdk
Imports Genetec.Sdk.Entities
Imports DataManagerBase
Imports Ralvaria.Utilities.Diagnostics
Imports Ralvaria.Utilities.ErrorLogs
Imports Ralvaria.Utilities
Imports Ralvaria.Utilities.Logging
Imports Ralvaria.Models
Imports RestSharp
Imports System.Xml
Imports XPressEntry
Imports System.Net.Mail
Imports Ralvaria.Forms
Imports System.Configuration

Partial Public Class GenetecDataManager
    Inherits cBaseDataManager


    ''' <summary>
    ''' Reports door status to a RIO server over HTTPS and registers doors with it, using RestSharp
    ''' requests with XML bodies. RIOGetAuth logs in first and keeps the session cookie in
    ''' m_sRioCookie; every later PUT or POST sends that cookie as ".AUTHENTICATION", so the other
    ''' calls depend on a successful login. SetRIODevicesOnline reads the configured door ids, loads
    ''' the matching doors, decides which are online from the XPE client's connected handhelds (or
    ''' treats all as online when forced), and posts a connected flag per door through
    ''' PostDeviceOnlineStatus. The other builders post keepalive durations and offline access
    ''' decisions to the same Update endpoint and return the raw response for the caller to check.
    ''' </summary>
    Private Sub SetRIODevicesOnline()
        Dim sErr As String = ""
        Try
            ' An empty configured door list makes the whole method do nothing, with no log entry.
            If m_sGenetecDoorList <> "" Then
                'This is to check relevant doors from tblAccess before eventually posting
                Dim doorList As List(Of String) = m_sGenetecDoorList.Split(",").ToList()
                Dim filter As String = ""
                ' Only entries that parse as integers reach the query filter, each rewritten from
                ' the parsed value. For example "3, 7,abc" gives "id in (3,7)", because TryParse
                ' accepts the surrounding whitespace in " 7" and rejects "abc". doorList itself
                ' still keeps the raw strings.
                If doorList IsNot Nothing AndAlso doorList.Count > 0 Then
                    Dim safeIds As New List(Of String)
                    For Each sId As String In doorList
                        Dim iId As Integer
                        If Integer.TryParse(sId, iId) Then safeIds.Add(CStr(iId))
                    Next
                    filter = "id in (" & String.Join(",", safeIds) & ")"
                End If
                ' Posting is driven by the doors returned here, not by the raw config list, so
                ' configured ids with no matching door record are never posted.
                Dim filteredDoors As List(Of DoorData) = GetXPEDoors(filter, sErr)
                If filteredDoors IsNot Nothing AndAlso filteredDoors.Count > 0 Then
                    Dim onlineDoorList As New List(Of String) ' We are only setting doors we know are online to Online.
                    Dim allDoors As Boolean = m_sAllDoorsOnline
                    If allDoors Then
                        ' This points onlineDoorList at the same list as doorList, so every
                        ' returned door whose id is in the config is posted as online and the
                        ' handheld check below is skipped.
                        onlineDoorList = doorList ' Just set everything configured online and stop here if configured to force all doors regardless.
                    End If
                    Dim offlineDoorList As New List(Of String) 'We are only setting doors we confirm without a reader checked in to offline.
                    If Not allDoors Then 'If we are not forcing all doors online
                        ' Without an XPE client no reader data can be fetched, so the method
                        ' returns before posting any status.
                        If m_cXPEClient Is Nothing Then
                            RaiseLoggedEvent("Error updating Door status. Please add XPE Client Login in Data Manager Settings")
                            Return
                        End If
                        Dim handhelds As List(Of ReaderData) = m_cXPEClient.GetAllHandhelds(sErr)
                        Dim connectedReaders As List(Of ReaderData) = m_cXPEClient.GetConnectedReaderStreams()
                        ' A handheld counts as online only when a connected reader stream has the
                        ' same id. Each match then adds the handheld's door id, if that door is
                        ' configured.
                        For Each handheld As ReaderData In handhelds
                            Dim results = From u As ReaderData In connectedReaders Where u.id = handheld.id
                            If results IsNot Nothing Then
                                For Each result As ReaderData In results
                                    ' A handheld with no door id maps to -1, which is added only
                                    ' if -1 appears in the configured list.
                                    Dim doorIds As Integer = NullToInteger(handheld.door_id, -1)
                                    If (doorList.Contains(doorIds)) Then
                                        onlineDoorList.Add(doorIds)
                                    End If
                                Next
                            End If
                        Next
                        'all in doorList but not in onlineDoorList means we set it to offline
                        For Each door As String In doorList
                            If Not onlineDoorList.Contains(door) Then
                                offlineDoorList.Add(door)
                            End If
                        Next
                    End If
                    ' Each door gets exactly one post: True if its id was collected as online
                    ' above, otherwise False. The door name, not the id, is what the RIO server
                    ' uses to identify the interface.
                    For Each door As DoorData In filteredDoors
                        Dim response As IRestResponse = Nothing
                        Dim responseString As String = ""
                        If onlineDoorList.Contains(door.id) Then
                            response = PostDeviceOnlineStatus(True, door.name)
                            responseString = response.Content
                        Else
                            response = PostDeviceOnlineStatus(False, door.name)
                            responseString = response.Content
                        End If
                        ' The RIO server answers a plain-text "OK" on success. Anything else,
                        ' including an empty body from a failed connection, is logged with the
                        ' status code and the RestSharp error message.
                        If responseString <> "OK" Then
                            RaiseLoggedEvent("Error in setting door " & door.name & " online with response: " & CStr((response.StatusCode)) & " " & response.ErrorMessage)
                        End If
                    Next
                Else
                    RaiseLoggedEvent("Failed to get doors to update rio status: " & sErr)
                End If
            End If
        Catch ex As Exception
            ' All failures in this method, including a failed GetAllHandhelds call or a null
            ' response, end here as a log entry; nothing is rethrown.
            RaiseLoggedEvent("Exception in set RIO devices online: " & GetExceptionText(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the request completes and the body is exactly "Login successful". On
    ''' any failure sErr gets a message and the error is logged. bLogSuccess suppresses only the
    ''' success log entry.
    ''' </summary>
    Public Function RIOGetAuth(Optional ByRef sErr As String = "", Optional ByVal bLogSuccess As Boolean = True) As Boolean

        Try

            Dim sIP As String = "https://" & m_sRIOServerIP

            ' ServicePointManager's callback applies to the whole process. Once installed here, it
            ' also covers the later PUT and POST requests in this class, and it stays in place
            ' after the method returns.
            If m_bAcceptUntrustedCert Then
                System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf AcceptAllCertifications)
            End If

            Dim client = New RestClient(sIP)

            Dim request As RestRequest = New RestRequest("/Login", Method.POST)
            ' The credentials are sent as a form-style body under a text/plain content type and
            ' are concatenated without encoding.
            request.AddParameter("text/plain", "username=" + m_sRIOLogin + "&password=" + m_sRIOPassword, ParameterType.RequestBody)

            Dim response As IRestResponse = client.Execute(request)

            If response.ResponseStatus = ResponseStatus.Completed Then

                If response.Content = "Login successful" Then

                    ' Only the first cookie of the response is kept. If the response carries no
                    ' cookie, this index throws and the Catch returns False.
                    m_sRioCookie = response.Cookies(0).Value

                    If bLogSuccess Then RaiseLoggedEvent("RIO Auth Successful", LOG_TYPE.SUCCESS)
                    Return True

                Else

                    RaiseLoggedEvent("RIO Auth Failed", LOG_TYPE.ERROR)
                    RaiseLoggedEvent("Couldn't Connect to RIO Server: " & response.Content.ToString, LOG_TYPE.ERROR)
                    sErr = "RIO Auth Failed"
                    Return False

                End If

            Else

                ' A request that does not complete (DNS, TLS or socket failure) ends here, with
                ' RestSharp's error message as the reason.
                RaiseLoggedEvent("Couldn't Connect to RIO Server: " & response.ErrorMessage.ToString, LOG_TYPE.ERROR)
                sErr = "Couldn't Connect to RIO Server: " & response.ErrorMessage.ToString
                Return False

            End If

        Catch ex As Exception

            RaiseLoggedEvent("Couldn't Connect to RIO Server: " & GetExceptionText(ex), LOG_TYPE.ERROR)
            sErr = "Couldn't Connect to RIO Server: " & GetExceptionText(ex)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Builds one Interface per door under Request/RioBus/Interfaces and PUTs the whole set in a
    ''' single request. The response is returned unchecked, so the caller must inspect the status
    ''' and content.
    ''' </summary>
    Public Function SetupRIOSettingsFromDoors(ByVal doorList As List(Of String)) As IRestResponse

        Dim oXmlDoc As XmlDocument = New XmlDocument()

        Dim docRoot As XmlElement = oXmlDoc.CreateElement("Request")

        Dim rioBus As XmlElement = oXmlDoc.CreateElement("RioBus")
        Dim interfaces As XmlElement = oXmlDoc.CreateElement("Interfaces")

        For Each door As String In doorList

            Dim docInterface As XmlElement = oXmlDoc.CreateElement("Interface")
            Dim customInterface As XmlElement = oXmlDoc.CreateElement("CustomInterface")
            Dim address As XmlElement = oXmlDoc.CreateElement("Address")
            ' Each door string becomes the interface address as it is, with no parsing or
            ' validation.
            address.InnerText = door

            Dim template As XmlElement = oXmlDoc.CreateElement("Template")

            Dim templateManufacturer As XmlElement = oXmlDoc.CreateElement("Manufacturer")
            templateManufacturer.InnerText = "Ralvaria Inc."

            Dim templateModelName As XmlElement = oXmlDoc.CreateElement("ModelName")
            templateModelName.InnerText = "XPE Device"

            Dim templateDescription As XmlElement = oXmlDoc.CreateElement("Description")

            Dim templateInputs As XmlElement = oXmlDoc.CreateElement("InputLabels")

            Dim templateOutputs As XmlElement = oXmlDoc.CreateElement("OutputLabels")

            ' Each door gets two reader labels; for door "12" these are "12-IN" and
            ' "12-OUT/Muster".
            Dim templateReaders As XmlElement = oXmlDoc.CreateElement("ReaderLabels")
            Dim reader1 As XmlElement = oXmlDoc.CreateElement("String")
            Dim reader2 As XmlElement = oXmlDoc.CreateElement("String")

            reader1.InnerText = door & "-IN"
            reader2.InnerText = door & "-OUT/Muster"

            ' The Description, InputLabels and OutputLabels elements are appended empty, so the
            ' template always carries all five child elements.
            template.AppendChild(templateManufacturer)
            template.AppendChild(templateModelName)
            template.AppendChild(templateDescription)
            template.AppendChild(templateInputs)
            template.AppendChild(templateOutputs)
            templateReaders.AppendChild(reader1)
            templateReaders.AppendChild(reader2)
            template.AppendChild(templateReaders)

            customInterface.AppendChild(address)
            customInterface.AppendChild(template)

            docInterface.AppendChild(customInterface)

            interfaces.AppendChild(docInterface)

        Next

        rioBus.AppendChild(interfaces)

        docRoot.AppendChild(rioBus)

        oXmlDoc.AppendChild(docRoot)

        Dim sDoorsXML As String = oXmlDoc.OuterXml

        Dim byDoorsXML As Byte() = System.Text.Encoding.Default.GetBytes(oXmlDoc.OuterXml)

        Dim sIP As String = "https://" & m_sRIOServerIP


        Dim rclient = New RestClient(sIP)

        Dim request As RestRequest = New RestRequest("/ExternalIntegrations/xpressentry", Method.PUT)

        ' With redirects disabled, a redirect response is returned to the caller as it is rather
        ' than followed.
        rclient.FollowRedirects = False

        request.AddHeader("Content-Type", "application/xml")

        request.AddHeader("Accept", "text/plain")

        ' The document has no XML declaration, so InnerXml here gives the same text as OuterXml.
        request.AddParameter("application/xml", oXmlDoc.InnerXml, ParameterType.RequestBody)

        request.AddCookie(".AUTHENTICATION", m_sRioCookie)

        Dim response As IRestResponse = rclient.Execute(request)

        Return response

    End Function

    ''' <summary>
    ''' Sends Request/BusUpdate/SetConnected with the interface name and an IsConnected value of
    ''' "True" or "False". SetRIODevicesOnline reads the returned response's Content without a null
    ''' check, and that read depends on RestSharp returning a response object rather than throwing.
    ''' </summary>
    Private Function PostDeviceOnlineStatus(bOnline As Boolean, sDoorName As String) As IRestResponse


        Dim oXmlDoc As XmlDocument = New XmlDocument()

        Dim docRoot As XmlElement = oXmlDoc.CreateElement("Request")

        oXmlDoc.AppendChild(docRoot)

        Dim busUpdate As XmlElement = oXmlDoc.CreateElement("BusUpdate")

        docRoot.AppendChild(busUpdate)

        Dim isConnected As XmlElement = oXmlDoc.CreateElement("SetConnected")

        Dim doorInterface As XmlElement = oXmlDoc.CreateElement("Interface")
        doorInterface.InnerText = sDoorName
        isConnected.AppendChild(doorInterface)


        Dim setStatus As XmlElement = oXmlDoc.CreateElement("IsConnected")
        If bOnline Then setStatus.InnerText = "True" Else setStatus.InnerText = "False"
        isConnected.AppendChild(setStatus)

        busUpdate.AppendChild(isConnected)

        Dim sOnlineXML As String = oXmlDoc.OuterXml

        Dim byOnlineXML As Byte() = System.Text.Encoding.Default.GetBytes(oXmlDoc.OuterXml)

        Dim sIP As String = "https://" & m_sRIOServerIP

        Dim rclient = New RestClient(sIP)

        Dim request As RestRequest = New RestRequest("/ExternalIntegrations/xpressentry/Update", Method.POST)

        rclient.FollowRedirects = False

        request.AddHeader("Content-Type", "application/xml")

        request.AddHeader("Accept", "text/plain")

        request.AddParameter("application/xml", oXmlDoc.InnerXml, ParameterType.RequestBody)

        request.AddCookie(".AUTHENTICATION", m_sRioCookie)

        Dim response As IRestResponse = rclient.Execute(request)

        Return response

    End Function

    ''' <summary>
    ''' Returns Nothing when the timeout is zero or negative, so callers must check for Nothing
    ''' before reading the response.
    ''' </summary>
    Private Function PostRIODropOfflineTimer() As IRestResponse 'Needed when reader is dropped offline that before data manager comms goes down. Will update Exit Reader status so that offline events show up.

        If m_iRIOReaderTimeout <= 0 Then
            Return Nothing
        End If

        Dim oXmlDoc As XmlDocument = New XmlDocument()

        Dim docRoot As XmlElement = oXmlDoc.CreateElement("Request")

        oXmlDoc.AppendChild(docRoot)

        Dim busUpdate As XmlElement = oXmlDoc.CreateElement("BusUpdate")

        docRoot.AppendChild(busUpdate)

        Dim keepAlive As XmlElement = oXmlDoc.CreateElement("StatusKeepalive")

        Dim duration As XmlElement = oXmlDoc.CreateElement("Duration")
        ' The minutes value is padded to two digits to form an hh:mm:ss duration: 5 gives
        ' "00:05:00" and 15 gives "00:15:00".
        Dim sTime As String = CStr(m_iRIOReaderTimeout)
        If sTime.Length = 1 Then sTime = "0" & sTime
        duration.InnerText = "00:" & sTime & ":00"
        keepAlive.AppendChild(duration)

        busUpdate.AppendChild(keepAlive)

        Dim sXML As String = oXmlDoc.OuterXml

        Dim byXML As Byte() = System.Text.Encoding.Default.GetBytes(oXmlDoc.OuterXml)

        Dim sIP As String = "https://" & m_sRIOServerIP

        Dim rclient = New RestClient(sIP)

        Dim request As RestRequest = New RestRequest("/ExternalIntegrations/xpressentry/Update", Method.POST)

        rclient.FollowRedirects = False

        request.AddHeader("Content-Type", "application/xml")

        request.AddHeader("Accept", "text/plain")

        request.AddParameter("application/xml", oXmlDoc.InnerXml, ParameterType.RequestBody)

        request.AddCookie(".AUTHENTICATION", m_sRioCookie)

        Dim response As IRestResponse = rclient.Execute(request)

        Return response

    End Function

    ''' <summary>
    ''' Reports one access decision as Request/BusUpdate/OfflineDecision. It carries the interface
    ''' name, the reader direction, the timestamp, the card (bit count plus code) and whether access
    ''' was granted. Every value is inserted as the caller formatted it.
    ''' </summary>
    Private Function PostRIOActivity(sDoorNameOnly As String, sEntryExitDirection As String, sTimestamp As String, sWiegandLengthDec As String, sRawBadgeWithoutLength As String, bEntryGranted As Boolean, ByRef sErr As String) As IRestResponse

        Dim oXmlDoc As XmlDocument = New XmlDocument()

        Dim docRoot As XmlElement = oXmlDoc.CreateElement("Request")

        oXmlDoc.AppendChild(docRoot)

        Dim busUpdate As XmlElement = oXmlDoc.CreateElement("BusUpdate")

        docRoot.AppendChild(busUpdate)

        Dim offlineDec As XmlElement = oXmlDoc.CreateElement("OfflineDecision")

        busUpdate.AppendChild(offlineDec)

        Dim doorInterface As XmlElement = oXmlDoc.CreateElement("Interface")
        doorInterface.InnerText = sDoorNameOnly
        offlineDec.AppendChild(doorInterface)

        Dim readerXML As XmlElement = oXmlDoc.CreateElement("Reader")
        readerXML.InnerText = sEntryExitDirection
        offlineDec.AppendChild(readerXML)

        Dim timeStamp As XmlElement = oXmlDoc.CreateElement("Timestamp")
        timeStamp.InnerText = sTimestamp
        offlineDec.AppendChild(timeStamp)

        Dim cardXML As XmlElement = oXmlDoc.CreateElement("Card")
        Dim someXML As XmlElement = oXmlDoc.CreateElement("Some")
        Dim bitCountXML As XmlElement = oXmlDoc.CreateElement("BitCount")
        bitCountXML.InnerText = sWiegandLengthDec
        Dim cardCodeXML As XmlElement = oXmlDoc.CreateElement("CardCode")
        cardCodeXML.InnerText = sRawBadgeWithoutLength
        ' BitCount must come before CardCode inside the Some element, because element order
        ' follows the AppendChild order here.
        someXML.AppendChild(bitCountXML)
        someXML.AppendChild(cardCodeXML)
        cardXML.AppendChild(someXML)
        offlineDec.AppendChild(cardXML)

        Dim grantedXML As XmlElement = oXmlDoc.CreateElement("Granted")
        If bEntryGranted Then grantedXML.InnerText = "True" Else grantedXML.InnerText = "False"

        offlineDec.AppendChild(grantedXML)

        Dim sDebug As String = oXmlDoc.OuterXml

        ' The full request body, including the card code, is written to the debug log before it is
        ' sent.
        RaiseLoggedEvent("RIO POST DATA: " & sDebug, LOG_TYPE.Debug)

        Dim byXML As Byte() = System.Text.Encoding.Default.GetBytes(oXmlDoc.OuterXml)

        Dim sIP As String = "https://" & m_sRIOServerIP

        Dim rclient = New RestClient(sIP)

        Dim request As RestRequest = New RestRequest("/ExternalIntegrations/xpressentry/Update", Method.POST)

        rclient.FollowRedirects = False

        request.AddHeader("Content-Type", "application/xml")

        request.AddHeader("Accept", "text/plain")

        request.AddParameter("application/xml", oXmlDoc.InnerXml, ParameterType.RequestBody)

        request.AddCookie(".AUTHENTICATION", m_sRioCookie)

        Dim response As IRestResponse = rclient.Execute(request)

        Return response

    End Function


    ''' <summary>
    ''' Returns True for every certificate, so while it is installed as the ServicePointManager
    ''' callback, no certificate validation error stops an HTTPS request.
    ''' </summary>
    Private Function AcceptAllCertifications(ByVal sender As Object, ByVal certification As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean

        Return True

    End Function

    Private Function RejectUnsignedCertifications(ByVal sender As Object, ByVal certification As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean

        Return False

    End Function

End Class

Imports System.Collections.Concurrent
Imports System.Threading
Imports Ralvaria.Utilities.Logging
Imports Ralvaria.RFID.modXPEXPTSharedRFID

Public Module modRFIDManager

    ''' <summary>
    ''' Runs the RFID readers of the server: one driver (a subclass of cBaseRFIDClass) per reader
    ''' row, turning the tags a driver reports into RecentActivity items per antenna. A reader's
    ''' driver is the class in the loaded assemblies that inherits cBaseRFIDClass and is named
    ''' after its type (GetReaderTypeName, e.g. "UHF_AWID").
    ''' </summary>
    Public Class cRFIDManager
        Implements IDisposable

        ''' <summary>Tags seen at antennas that are not processed as trends.</summary>
        Public Event TagsScanned(lRa As List(Of RecentActivity))
        ''' <summary>Tags seen at antennas that process them as trends (entry through a door).</summary>
        Public Event TagScannedThroughDoor(lRa As List(Of RecentActivity))
        ''' <summary>The manager needs the badge holders to send to the readers (NotifyReaderThreadsToUpdatePersonel).</summary>
        Public Event SetPersonelToMatch()
        ''' <summary>
        ''' Every raise in this class passes an empty sTag; driver messages arrive with the reader's
        ''' address and port appended in parentheses.
        ''' </summary>
        Public Event RFIDMessage(sMsg As String, lvl As LOG_TYPE, sTag As String)

        ''' <summary>
        ''' Seconds between SetPersonelToMatch raises; a value below 1 is treated as 1 whenever the
        ''' timer is set.
        ''' </summary>
        Private m_iDownloadIntervalSeconds As Integer
        ''' <summary>
        ''' Running drivers keyed by iRFIDReaderID, one per reader; the timer thread and driver
        ''' events can touch it while readers are added or removed.
        ''' </summary>
        Private ReadOnly m_cdReaders As New ConcurrentDictionary(Of Integer, cBaseRFIDClass)
        ''' <summary>
        ''' The settings row of each running reader, under the same keys as m_cdReaders;
        ''' OnTagsScanned builds activities from its antennas and drops tags of a reader that has no
        ''' entry here.
        ''' </summary>
        Private ReadOnly m_cdReaderInfo As New ConcurrentDictionary(Of Integer, RFIDReaderInfo)
        ''' <summary>
        ''' A System.Threading.Timer, so its callback runs on a thread-pool thread; Nothing until
        ''' Start.
        ''' </summary>
        Private m_tPersonel As Timer

        ''' <summary>
        ''' Only the download interval is kept; no request is made until Start creates the timer.
        ''' </summary>
        Public Sub New(db As Ralvaria.Utilities.cDb, iDownloadIntervalSeconds As Integer, filterMode As modSharedRFIDEnums.RFID_FILTER_MODE, saveMemory As SaveMemoryEvent,
                       iTrendIntervalMS As Integer, dTrendPercentageThreshold As Double, iTrendThresholdMinScans As Integer, iNullValuesToAverage As Integer,
                       dSmoothingCoefficient As Double, iEvaluationIntervalMS As Integer, bRequireActivityFromEntryAndExit As Boolean, iNullValuesToTrim As Integer,
                       iEvaluationMethod As Integer, bDebug As Boolean)
            m_iDownloadIntervalSeconds = iDownloadIntervalSeconds
        End Sub

        ''' <summary>Asks for the badge holders now and then every download interval.</summary>
        Public Sub Start()
            ' For example 30 gives 30000 ms, and 0 or a negative interval gives 1000 ms.
            Dim iMS = Math.Max(1, m_iDownloadIntervalSeconds) * 1000
            ' Due time 0 raises the first request at once, then every iMS.
            m_tPersonel = New Timer(Sub(o) RaiseEvent SetPersonelToMatch(), Nothing, 0, iMS)
        End Sub

        Public Sub UpdateSettings(iDownloadIntervalSeconds As Integer, iTrendIntervalMS As Integer, dTrendPercentageThreshold As Double, iTrendThresholdMinScans As Integer,
                                  bRequireActivityFromEntryAndExit As Boolean, iEvaluationIntervalMS As Integer, dSmoothingCoefficient As Double, bDebug As Boolean,
                                  iNullValuesToAverage As Integer, iNullValuesToTrim As Integer, iReserved1 As Integer, iEvaluationMethod As Integer, dReserved As Decimal, iReserved2 As Integer)
            m_iDownloadIntervalSeconds = iDownloadIntervalSeconds
            ' Due time 0 raises a request right away; before Start the timer is Nothing, nothing
            ' happens, and Start later uses the new interval.
            m_tPersonel?.Change(0, Math.Max(1, iDownloadIntervalSeconds) * 1000)
        End Sub

        Public Function GetRFIDReaderList() As ConcurrentDictionary(Of Integer, cBaseRFIDClass)
            ' The live dictionary, so the caller sees readers added and removed afterwards.
            Return m_cdReaders
        End Function

        ''' <summary>1 connected, 0 not connected, -1 no such reader; sIPAddress gets its address.</summary>
        Public Function GetReaderState(iReaderID As Integer, ByRef sIPAddress As String) As Integer
            Dim reader As cBaseRFIDClass = Nothing
            ' sIPAddress is left unchanged for an unknown reader.
            If Not m_cdReaders.TryGetValue(iReaderID, reader) Then Return -1
            sIPAddress = reader.IPAddress
            Return If(reader.Connected, 1, 0)
        End Function

        ''' <summary>
        ''' Starts a driver for each enabled reader and stops those of disabled ones; a reader that
        ''' runs already is restarted with its new settings. Without bSingleReader, readers that
        ''' the list lacks are stopped too. Returns the drivers started.
        ''' </summary>
        Public Function UpdateOrCreateReaderThreadsFromDatabase(lstInfo As List(Of RFIDReaderInfo), bSingleReader As Boolean) As List(Of cBaseRFIDClass)
            Dim lstStarted As New List(Of cBaseRFIDClass)
            If Not bSingleReader Then
                ' The keys are copied first because NotifyReadersRemoval removes from the
                ' dictionary; with readers 1, 2 and 3 running and a list of 2 and 4, readers 1 and
                ' 3 are stopped.
                For Each iID In m_cdReaders.Keys.Where(Function(k) Not lstInfo.Exists(Function(i) i.iRFIDReaderID = k)).ToList()
                    NotifyReadersRemoval(iID)
                Next
            End If
            For Each info In lstInfo
                ' Each listed reader is stopped first, so a running one is replaced by a new
                ' driver instance and a disabled one just stays stopped.
                NotifyReadersRemoval(info.iRFIDReaderID)
                If Not info.bEnabled Then Continue For
                ' Nothing when no loaded class matches the type name; the reader is then logged
                ' and left stopped.
                Dim reader = CreateDriver(info.iTypeId)
                If reader Is Nothing Then
                    RaiseEvent RFIDMessage("No driver for reader type " & modRFIDHelpers.GetReaderTypeName(info.iTypeId) & " of reader " & info.sReaderName, LOG_TYPE.ERR, "")
                    Continue For
                End If
                reader.LocalId = info.iRFIDReaderID
                reader.RFIDType = CType(info.iTypeId, modRFIDHelpers.RFID_READER_TYPES)
                reader.IPAddress = info.sIPAddress
                reader.TCPPort = info.iTCPPort
                reader.ConnectionType = info.iConnectionType
                reader.ComPort = info.iComPort
                ' A baud rate of 0 or less keeps the driver's own default.
                If info.iBaudRate > 0 Then reader.BaudRate = info.iBaudRate
                reader.UserName = info.sUsername
                reader.Password = info.sPassword
                reader.SingleTagMode = info.bSingleTagMode
                reader.TagCollectionIntervalMS = info.iTagCollectionInterval
                reader.WaitToSendAlertMS = info.iWaitToSendAlertMS
                ' The driver gets only port and reader id of each antenna; trend and location
                ' settings stay in m_cdReaderInfo for OnTagsScanned.
                reader.AntennaInfo = info.lAntennaInfo.Select(Function(a) New modRFIDHelpers.RFIDAntenna With {.iPort = a.AntennaPort, .iReaderID = a.ReaderID}).ToList()
                AddHandler reader.TagsScanned, AddressOf OnTagsScanned
                AddHandler reader.RFIDMessage, AddressOf OnReaderMessage
                reader.InitializeBaseClass()
                ' Info and driver are stored only after InitializeBaseClass returns; before that,
                ' OnTagsScanned finds no info and drops the tags.
                m_cdReaderInfo(info.iRFIDReaderID) = info
                m_cdReaders(info.iRFIDReaderID) = reader
                lstStarted.Add(reader)
            Next
            Return lstStarted
        End Function

        Private Shared Function CreateDriver(iType As Integer) As cBaseRFIDClass
            ' For example type 2 gives "UHF_AWID"; a number outside the enum gives its digits,
            ' which no class name matches.
            Dim sName = modRFIDHelpers.GetReaderTypeName(iType)
            For Each asm In AppDomain.CurrentDomain.GetAssemblies()
                Dim types As Type()
                Try
                    ' A partly loadable assembly throws here; its types that did load are still
                    ' searched.
                    types = asm.GetTypes()
                Catch ex As Reflection.ReflectionTypeLoadException
                    types = ex.Types.Where(Function(x) x IsNot Nothing).ToArray()
                End Try
                ' The first non-abstract match by simple name, in assembly load order, wins;
                ' Activator needs a public parameterless constructor.
                Dim t = types.FirstOrDefault(Function(x) x.Name = sName AndAlso GetType(cBaseRFIDClass).IsAssignableFrom(x) AndAlso Not x.IsAbstract)
                If t IsNot Nothing Then Return CType(Activator.CreateInstance(t), cBaseRFIDClass)
            Next
            Return Nothing
        End Function

        Private Sub OnReaderMessage(lt As LOG_TYPE, sMsg As String, sIPAndPort As String, iRFIDType As Integer, iReaderID As Integer)
            ' The reader's type and id are not passed on.
            RaiseEvent RFIDMessage(sMsg & " (" & sIPAndPort & ")", lt, "")
        End Sub

        ''' <summary>One RecentActivity per tag and antenna of the reader; trend antennas go to TagScannedThroughDoor.</summary>
        Private Sub OnTagsScanned(lTags As List(Of clsRFIDTag), iRFIDID As Integer)
            Dim info As RFIDReaderInfo = Nothing
            ' Tags of a reader without stored info are ignored.
            If Not m_cdReaderInfo.TryGetValue(iRFIDID, info) Then Return
            Dim lstNow As New List(Of RecentActivity), lstTrend As New List(Of RecentActivity)
            For Each tag In lTags
                For Each ant In info.lAntennaInfo
                    ' Every tag gives one activity per antenna: 2 tags on a reader with 3
                    ' antennas, one of them a trend antenna, give 4 activities for TagsScanned and
                    ' 2 for TagScannedThroughDoor. MillisecondsFromDavesPrime is the timestamp's
                    ' ticks divided by 10000, rounded down, i.e. milliseconds since
                    ' DateTime.MinValue.
                    Dim ra As New RecentActivity With {.TagNo = tag.TagNo, .TimeStamp = tag.TimeStamp, .iReaderID = ant.ReaderID, .LocationID = ant.LocationID,
                        .ReaderType = CType(ant.ReaderType, modRFIDHelpers.RFID_READER_TYPES), .MillisecondsFromDavesPrime = tag.TimeStamp.Ticks \ TimeSpan.TicksPerMillisecond,
                        .bProcessOnlyKnownTags = ant.bOnlyKnownTags, .bProcessActivitiesTwice = ant.bProcessActivitiesTwice, .bSingleTagModeScan = ant.bSingleTagMode}
                    If ant.bProcessAsTrend Then lstTrend.Add(ra) Else lstNow.Add(ra)
                Next
            Next
            ' Empty lists raise nothing; non-trend activities are raised before trend ones.
            If lstNow.Count > 0 Then RaiseEvent TagsScanned(lstNow)
            If lstTrend.Count > 0 Then RaiseEvent TagScannedThroughDoor(lstTrend)
        End Sub

        ''' <summary>Stops and forgets one reader.</summary>
        Public Sub NotifyReadersRemoval(iReaderID As Integer)
            Dim reader As cBaseRFIDClass = Nothing
            If m_cdReaders.TryRemove(iReaderID, reader) Then
                ' Handlers are removed before Close so nothing the driver raises while closing
                ' reaches the manager.
                RemoveHandler reader.TagsScanned, AddressOf OnTagsScanned
                RemoveHandler reader.RFIDMessage, AddressOf OnReaderMessage
                reader.Close()
            End If
            ' Runs even when no driver was found, so an unknown id just leaves both dictionaries
            ' unchanged.
            m_cdReaderInfo.TryRemove(iReaderID, Nothing)
        End Sub

        Public Sub NotifyReadersDisconnect(iReaderID As Integer)
            Dim reader As cBaseRFIDClass = Nothing
            ' The driver stays registered with its handlers attached; GetReaderState then reports
            ' it by its Connected flag.
            If m_cdReaders.TryGetValue(iReaderID, reader) Then reader.Close()
        End Sub

        ''' <summary>Hands the badge holders to each reader and flags it to update.</summary>
        Public Sub NotifyReaderThreadsToUpdatePersonel(lstPersonel As List(Of modRFIDHelpers.RFIDUserInfo))
            For Each kv In m_cdReaders
                ' Each driver gets only the holders whose iRFIDReaderId is its key, possibly an
                ' empty list; a driver without UpdatePersonel logs a warning but is still told to
                ' update.
                CallDriver(kv.Value, "UpdatePersonel", lstPersonel.Where(Function(p) p.iRFIDReaderId = kv.Key).ToList())
                kv.Value.NotifyReaderToUpdate()
            Next
        End Sub

        Public Sub NotifyReadersToUpdatePersonel(lsBadges As List(Of Ralvaria.Models.BadgeData), lsBadgesToDelete As List(Of String))
            ' Both lists are ignored; the host answers SetPersonelToMatch by passing the full list
            ' to NotifyReaderThreadsToUpdatePersonel.
            RaiseEvent SetPersonelToMatch()
        End Sub

        Public Sub NotifyReaderToActuateRelay(bOpen As Boolean, iReaderID As Integer, iAntennaPort As Integer, iSeconds As Integer)
            Dim reader As cBaseRFIDClass = Nothing
            ' An unknown reader id is ignored without a message.
            If m_cdReaders.TryGetValue(iReaderID, reader) Then CallDriver(reader, "ActuateRelay", bOpen, iAntennaPort, iSeconds)
        End Sub

        Public Sub NotifyReadersToDeleteActivities(iReaderID As Integer)
            Dim reader As cBaseRFIDClass = Nothing
            If m_cdReaders.TryGetValue(iReaderID, reader) Then CallDriver(reader, "DeleteActivities")
        End Sub

        Public Sub NotifyReaderToRestoreFactoryDefaults(iReaderID As Integer)
            Dim reader As cBaseRFIDClass = Nothing
            If m_cdReaders.TryGetValue(iReaderID, reader) Then CallDriver(reader, "RestoreFactoryDefaults")
        End Sub

        ''' <summary>Runs a command of the driver; a driver without it is reported through RFIDMessage.</summary>
        Private Sub CallDriver(reader As cBaseRFIDClass, sMethod As String, ParamArray args As Object())
            ' Found by name among public methods; the driver's parameters must match args in
            ' number and type, and an exception inside the method comes out of Invoke wrapped in a
            ' TargetInvocationException.
            Dim mi = reader.GetType().GetMethod(sMethod)
            If mi Is Nothing Then
                RaiseEvent RFIDMessage(reader.RFIDType.ToString() & " reader " & reader.LocalId & " does not support " & sMethod, LOG_TYPE.WARN, "")
                Return
            End If
            mi.Invoke(reader, args)
        End Sub

        Public Sub CloseReaderThreads()
            ' Keys are copied because each removal changes the dictionary.
            For Each iID In m_cdReaders.Keys.ToList()
                NotifyReadersRemoval(iID)
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The timer goes first so no new personnel request starts while the readers are
            ' closed.
            m_tPersonel?.Dispose()
            m_tPersonel = Nothing
            CloseReaderThreads()
        End Sub
    End Class

End Module

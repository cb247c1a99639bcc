Imports Ralvaria.RFID
Imports Ralvaria.RFID.modRFIDManager
Imports Ralvaria.RFID.modXPEXPTSharedRFID
Imports Ralvaria.Utilities.Logging
Imports Xunit

Public Class RFIDTests

    ''' <summary>
    ''' Builds a manager with no database or logger passed and all numeric limits zero apart from
    ''' the 60.
    ''' </summary>
    Private Shared Function NewManager() As cRFIDManager
        Return New cRFIDManager(Nothing, 60, modSharedRFIDEnums.RFID_FILTER_MODE.ACTIVITY_FILTER, Nothing, 0, 0, 0, 0, 0, 0, False, 0, 0, False)
    End Function

    ''' <summary>
    ''' Builds an enabled reader named "R" plus its id, owning the given antennas.
    ''' </summary>
    Private Shared Function Reader(iID As Integer, iType As modRFIDHelpers.RFID_READER_TYPES, ParamArray antennas As RFIDAntennaInfo()) As RFIDReaderInfo
        Return New RFIDReaderInfo With {.iRFIDReaderID = iID, .iTypeId = iType, .bEnabled = True, .sReaderName = "R" & iID, .lAntennaInfo = antennas.ToList()}
    End Function

    <Fact>
    Public Sub Manager_RoutesTagsByAntennaAndReportsAReaderWithoutDriver()
        Dim driverType = GetType(RFIDReaderDrivers.UHF_AWID)
        Using manager = NewManager()
            Dim lstNow As New List(Of RecentActivity), lstTrend As New List(Of RecentActivity), lstMsg As New List(Of String)
            AddHandler manager.TagsScanned, Sub(l) lstNow.AddRange(l)
            AddHandler manager.TagScannedThroughDoor, Sub(l) lstTrend.AddRange(l)
            AddHandler manager.RFIDMessage, Sub(s, lt, t) lstMsg.Add(s)
            ' Only reader 7 comes back as started. Reader 8's type has no driver, which is
            ' reported as a message instead of an exception.
            Dim started = manager.UpdateOrCreateReaderThreadsFromDatabase(New List(Of RFIDReaderInfo) From {
                Reader(7, modRFIDHelpers.RFID_READER_TYPES.UHF_AWID,
                       New RFIDAntennaInfo With {.ReaderID = 11, .LocationID = 3, .ReaderType = modRFIDHelpers.RFID_READER_TYPES.UHF_AWID},
                       New RFIDAntennaInfo With {.ReaderID = 12, .LocationID = 4, .bProcessAsTrend = True}),
                Reader(8, modRFIDHelpers.RFID_READER_TYPES.UHF_PRS)}, False)
            Assert.Equal(7, started.Single().LocalId)
            Assert.Contains("No driver for reader type UHF_PRS of reader R8", lstMsg)
            ' One scan on the driver is routed per antenna. Antenna 11 reports through TagsScanned
            ' with its location 3. Antenna 12, marked to process as trend, reports only through
            ' TagScannedThroughDoor, so each list holds exactly one entry.
            CType(started.Single(), RFIDReaderDrivers.UHF_AWID).ScanTags("A1")
            Assert.Equal((11, 3, "A1"), (lstNow.Single().iReaderID, lstNow.Single().LocationID, lstNow.Single().TagNo))
            Assert.Equal(12, lstTrend.Single().iReaderID)
            Dim sIP As String = ""
            ' The state is 1 while the reader's driver is registered and -1 once its removal has
            ' been notified.
            Assert.Equal(1, manager.GetReaderState(7, sIP))
            manager.NotifyReadersRemoval(7)
            Assert.Equal(-1, manager.GetReaderState(7, sIP))
        End Using
    End Sub

End Class

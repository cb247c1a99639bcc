' Stores employee pictures, turns badge numbers into raw Wiegand hex, derives per-reader encrypted
' keys, and prints badges on a background thread, alongside shared enums and constants.
' StoreImageInDB and getFormatFromBadgeType work through the database helpers, either on a
' connection and transaction the caller passes or on a connection they open themselves.
' CalculateRawBadgeData reads the module-level Wiegand format list and loads it from settings the
' first time it is needed. The badge printer's constructor starts its thread right away; RunPrint
' queues SQL queries under a lock, the thread takes them one at a time in order, and Close stops
' the loop once the current pass is done.
Imports System.Data.Common
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Encryption
Imports Ralvaria.Forms
Imports Ralvaria.Utilities

Partial Public Module modXpressEntry
    ''' <summary>
    ''' Looks up the picture row linked to the user through users.picture_id and updates it, or
    ''' inserts a new row when there is none, then points the user at that row. The full picture,
    ''' thumbnail and tiny image are written in one statement. The picture id is returned through
    ''' iPictureID, and the function returns True only when the final users update succeeds.
    ''' </summary>
    Public Function StoreImageInDB(bImageData As Byte(), iEmpID As Integer, ByRef iPictureID As Integer, Optional bIgnoreSize As Boolean = False, Optional ByRef sErr As String = "", Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing) As Boolean
        Const METHOD_NAME = NameOf(StoreImageInDB)
        ' True when the caller supplied a connection; in that case the Finally block leaves the
        ' connection open for the caller.
        Dim bCallersConn As Boolean = conn IsNot Nothing
        Dim da As DbDataAdapter = Nothing
        Dim cmdInsert As DbCommand = Nothing
        Dim bReturn As Boolean = False
        Try
            ' Without a caller connection, a private one is opened from g_sConn and closed in
            ' Finally.
            If Not bCallersConn Then conn = NewDBConnection(g_sConn) : conn.Open()
            Dim sQuery As String = "SELECT pictures.id, picture, thumbnail, tiny, users.id as user_id FROM pictures JOIN users on users.picture_id = pictures.id WHERE users.id=" & iEmpID
            Dim sQueryCheck As String = "SELECT pictures.id FROM pictures JOIN users on users.picture_id = pictures.id WHERE users.id=" & iEmpID

            ' Whether this returns a row decides between UPDATE and INSERT.
            Dim dtPictures = GetDataRowsBySQL(sQueryCheck, conn, trans)
            cmdInsert = NewDbCommand("", conn)
            ' Joining the caller's transaction keeps the picture write and the users update in the
            ' same unit of work.
            If trans IsNot Nothing Then cmdInsert.Transaction = trans
            If dtPictures IsNot Nothing AndAlso dtPictures.Count > 0 Then
                cmdInsert.CommandText = "UPDATE pictures SET thumbnails_created=1,picture = @picture, thumbnail = @thumbnail,tiny = @tiny, user_id = @user_id WHERE id = @lookup_id"
                cmdInsert.Parameters.Add(NewDbParameter("@lookup_id", DbType.Int32))
                ' On the update path the existing id replaces whatever the caller passed in.
                iPictureID = dtPictures(0)("id")
                cmdInsert.Parameters("@lookup_id").Value = iPictureID
            Else
                cmdInsert.CommandText = "INSERT INTO pictures (picture, thumbnail, tiny, thumbnails_created, user_id) VALUES (@picture, @thumbnail, @tiny,1, @user_id)"
            End If
            Dim bIsIDCardPhoto = False

            cmdInsert.Parameters.Add(NewDbParameter("@picture", DbType.Binary))
            cmdInsert.Parameters.Add(NewDbParameter("@thumbnail", DbType.Binary))
            cmdInsert.Parameters.Add(NewDbParameter("@tiny", DbType.Binary))
            cmdInsert.Parameters.Add(NewDbParameter("@user_id", DbType.Int32))
            Dim encoderParams As EncoderParameters
            Dim iCodecInfo As ImageCodecInfo
            ' Pictures over 1,000,000 bytes are re-encoded at 1024 and quality 85 unless
            ' bIgnoreSize is set, so a 2,500,000-byte photo is reduced before it is stored. The
            ' thumbnail and tiny versions below are built from this reduced data.
            If Not bIgnoreSize AndAlso bImageData.Length > 1000000 Then bImageData = modImageProcessing.ConvertPictureToThumbnail(bImageData, 1024, 85, False, encoderParams, iCodecInfo)
            cmdInsert.Parameters("@picture").Value = bImageData
            ' The thumbnail size and quality come from settings; the tiny image uses fixed values
            ' of 50 and 80.
            cmdInsert.Parameters("@thumbnail").Value = modImageProcessing.ConvertPictureToThumbnail(bImageData, g_Settings.ThumbnailSize, g_Settings.ThumbnailQuality, False, encoderParams, iCodecInfo)
            cmdInsert.Parameters("@tiny").Value = modImageProcessing.ConvertPictureToThumbnail(bImageData, 50, 80, True, encoderParams, iCodecInfo)
            cmdInsert.Parameters("@user_id").Value = iEmpID
            cmdInsert.ExecuteNonQuery()
            ' The new identity is read only when iPictureID is still -1, which on an insert means
            ' the caller passed -1. It has to be read on the same connection and transaction as
            ' the INSERT.
            If iPictureID = -1 Then iPictureID = ExecuteScalarQuery(SQL_LAST_INSERTED_IDENTITY(conn),,conn,trans,sErr)
            sQuery = $"update users set updated_at = NOW(), picture_id={iPictureID} WHERE id={iEmpID}"
            ' Any count of zero or more from the helper, including zero rows, counts as success.
            bReturn = (ExecuteNonQuery(sQuery,sErr,conn,trans) >= 0)
        Catch ex As Exception
            bReturn = False
            sErr = $"Error saving image to database: {ex.Message}"
            AddToAppSpecificDatabaseLog(GetExceptionText(ex))
        Finally
            ' A caller-owned connection stays open, so only the command is disposed.
            If Not bCallersConn Then
                CloseCmdAndConn(cmdInsert, conn)
            ElseIf cmdInsert IsNot Nothing Then
                cmdInsert.Dispose()
            End If
            If da IsNot Nothing Then da.Dispose() : da = Nothing
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' Returns the Wiegand format name of a badge type that has not been deleted, or an empty
    ''' string when there is no row, the query fails or the column is null.
    ''' </summary>
    Public Function getFormatFromBadgeType(iBadgeTypeId As Integer, Optional conn As DbConnection = Nothing, Optional trans As DbTransaction = Nothing, Optional ByRef sErr As String = "") As String
        Dim sFormatName As String = ""
        Dim dtFormat As DataTable = GetDataTableBySQL("SELECT wiegand_format_name FROM badge_types WHERE id = " & iBadgeTypeId & " AND deleted_at IS NULL", conn, trans, sErr)
        If dtFormat IsNot Nothing AndAlso dtFormat.Rows.Count > 0 Then
            sFormatName = NullToString(dtFormat.Rows(0)("wiegand_format_name"), "")
        End If
        Return sFormatName
    End Function

    ''' <summary>
    ''' Builds the binary bit string for a badge number and facility code in the named Wiegand
    ''' format and returns it as hex, optionally with a leading 1 bit. It returns an empty string
    ''' when the format name is empty, the badge number is not positive or any step throws.
    ''' </summary>
    Public Function CalculateRawBadgeData(sBadgeNo As String, iFacilityCode As Integer, sWiegandFormatName As String, Optional bAddLeadingOne As Boolean = True) As String
        If String.IsNullOrEmpty(sWiegandFormatName) Then Return ""
        Dim sBinary As String = ""
        Dim sHex As String = ""
        ' The format list is loaded lazily from settings; any read error is ignored, and the
        ' function then returns an empty string when the list is still Nothing.
        If modWiegandFormats.g_aWF Is Nothing Then
            Dim sReadError As String = ""
            modWiegandFormats.ReadWiegandFormats(g_Settings.WiegandFormatData, sReadError)
        End If
        If modWiegandFormats.g_aWF IsNot Nothing Then
            Dim wfFormat As modWiegandFormats.WIEGAND_FORMAT = Nothing
            ' The first format whose name matches exactly is used. When none matches, wfFormat
            ' stays Nothing, the field loop below throws inside the Try, and the result is empty.
            For i As Integer = 0 To modWiegandFormats.g_aWF.Length - 1
                If modWiegandFormats.g_aWF(i) IsNot Nothing AndAlso modWiegandFormats.g_aWF(i).Format_Name = sWiegandFormatName Then
                    wfFormat = modWiegandFormats.g_aWF(i)
                    Exit For
                End If
            Next
            ' The reader input is built as a 26-bit manual source, while the bits themselves come
            ' from the format.
            Dim iBitCount As Integer = 26
            Dim wbInput As New cWiegandBadgeInput(cWiegandBadgeInput.DATA_SOURCE.MANUAL, iBitCount, 1, modWiegandFormats.g_aWF)
            Try
                ' A negative facility code is replaced with 1.
                If iFacilityCode < 0 Then iFacilityCode = 1
                Dim lBadgeNo As Long = -1
                ' TryParse leaves 0 on failure, and a 0 is rejected below.
                Long.TryParse(sBadgeNo, lBadgeNo)
                For Each wfField As modWiegandFormats.WIEGAND_FIELD In wfFormat.Fields
                    ' Formats that read the employee number as HEX get the badge number parsed in
                    ' base 16, so "1A2B" becomes 6699. Text that is not valid hex throws and gives
                    ' an empty result.
                    If wfField.Field_Name.Contains("Employee No") AndAlso wfField.Read_Conversion = modWiegandFormats.WIEGAND_READ_CONVERSIONS.HEX Then
                        lBadgeNo = Convert.ToInt64(sBadgeNo, 16)
                        Exit For
                    End If
                Next
                If lBadgeNo > 0 Then
                    sBinary = wbInput.CreateBinaryFromFormat(lBadgeNo, iFacilityCode, wfFormat)
                Else
                    Return ""
                End If
            Catch ex As Exception
                Return ""
            End Try
            ' The extra marker bit makes a 26-bit result 27 bits long.
            If bAddLeadingOne Then sBinary = "1" & sBinary
            sHex = modBaseConversions.Conversions.BinToHex(sBinary)
            ' This always pads at least one bit. For 27 bits, 27 Mod 8 = 3 gives 5 pad bits and 4
            ' bytes, or 8 hex characters. An exact multiple such as 32 bits gets 8 pad bits and
            ' therefore 5 bytes.
            Dim iPadBits As Integer = 8 - sBinary.Length Mod 8
            Dim iByteCount As Integer = CInt((sBinary.Length + iPadBits) / 8)
            Dim iHexLength As Integer = sHex.Length
            ' The hex is left-padded with "00" pairs up to the byte count. For example, an
            ' expected 8 characters against 6 returned gives (8-6)/2-1 = 0, so the loop runs once
            ' and yields 8 characters.
            If iHexLength < iByteCount * 2 Then
                For j As Integer = 0 To CInt((iByteCount * 2 - iHexLength) / 2 - 1)
                    sHex = "00" & sHex
                Next
            End If
        End If
        Return sHex
    End Function

    ''' <summary>
    ''' Derives a reader-specific key by encrypting the reader's credential with its guid, decoding
    ''' that Base64 result and hex-encoding the bytes, then encrypts the given key with it. It
    ''' returns an empty string if the reader, the key, the credential or the guid is missing. The
    ''' Static cipher is created once and reused across calls.
    ''' </summary>
    Private Function EncryptMifareKey(readerObj As Ralvaria.Models.ReaderData, sUnEncryptedKey As String) As String
        If readerObj Is Nothing OrElse String.IsNullOrEmpty(sUnEncryptedKey) OrElse String.IsNullOrEmpty(readerObj.credential) OrElse String.IsNullOrEmpty(readerObj.guid) Then Return ""
        Static _aesCipher As New cAES256
        Dim sReaderKey As String = modByteFunctions.BytesToHexString(Convert.FromBase64String(_aesCipher.Encrypt(readerObj.credential, readerObj.guid))).ToString()
        Return _aesCipher.Encrypt(sUnEncryptedKey, sReaderKey)
    End Function

    ''' <summary>
    ''' NONE is -1 and READER_NOT_DETECTED is 0; the rest count up from 1, so PCSC_READER is 1 and
    ''' MIFARE_ANDROID is 8.
    ''' </summary>
    Public Enum SMARTCARD_READER_TYPE
        NONE = -1
        READER_NOT_DETECTED = 0
        PCSC_READER
        ICLASS_READER
        GAO_READER
        AT_HF_READER_360
        XPRESS_PROX
        AT_HF_READER_346
        ICLASS_SE_READER
        MIFARE_ANDROID
    End Enum

    Public Enum CredentialResponse
        [INVALID] = 0
        [VALID] = 1
        SERVER_BUSY = 2
        BAD_REQUEST = 3
    End Enum

    ''' <summary>
    ''' Prints badges on its own thread. The layout is parsed once at startup, and each queued SQL
    ''' query is rendered to a bitmap with the first row of its result and then sent to the
    ''' configured printer.
    ''' </summary>
    Private Class XPEBadgePrinter
        Private m_dvBadgePrinting As XPressBadge.Controls.DrawingViewer = Nothing
        Public sPrintSettings As System.Drawing.Printing.PageSettings
        Private m_tThreadedPrint As Thread = Nothing
        Public bRunning As Boolean = False
        Private bExit As Boolean = False
        Private m_sBadgeLayout As String = ""
        Private m_bmpToPrint As Bitmap = Nothing
        Private m_sConnString As String = ""
        Private m_sConnType As String = ""
        ''' <summary>
        ''' The loop checks bExit only after finishing a pass, so a job in progress completes before
        ''' the thread ends.
        ''' </summary>
        Public Sub Close()
            bExit = True
            Finalize()
            If m_dvBadgePrinting IsNot Nothing Then m_dvBadgePrinting = Nothing
        End Sub
        Public Delegate Sub ToPrinterDelegate(sProvider As String, sConnString As String, sQuery As String, settings As System.Drawing.Printing.PageSettings)
        ''' <summary>
        ''' Draws the prepared bitmap at the page origin and raises the flag that the print loop
        ''' polls.
        ''' </summary>
        Private Sub PrintThisPage(o As Object, e As System.Drawing.Printing.PrintPageEventArgs)
            e.Graphics.DrawImage(m_bmpToPrint, New PointF(0, 0))
            m_bHasPrinted = True
        End Sub
        ''' <summary>
        ''' A FIFO of badge queries shared by callers and the print thread, always accessed under
        ''' SyncLock on the list itself.
        ''' </summary>
        Private lstPrintJobs As New List(Of String)
        ''' <summary>
        ''' The DrawingViewer is created on this thread, so the thread is set to STA before it
        ''' starts.
        ''' </summary>
        Sub New(sConnString As String, sConnType As String, l As Logging.WriteLogDelegate, sBadgeLayout As String, ps As System.Drawing.Printing.PageSettings)
            sPrintSettings = ps
            m_sBadgeLayout = sBadgeLayout
            m_sConnString = sConnString
            m_sConnType = sConnType
            m_tThreadedPrint = New Thread(AddressOf RunPrintLoop)
            m_tThreadedPrint.SetApartmentState(ApartmentState.STA)
            m_tThreadedPrint.Name = "Print Badges Thread"
            m_tThreadedPrint.Start()
        End Sub
        Public ReadOnly Property BadgeLayout As String
            Get
                Return m_sBadgeLayout
            End Get
        End Property
        Public Sub SetLayout()
            AddToAppSpecificDatabaseLog("Setting Badge Layout", Logging.LOG_TYPE.INFO, Logging.LOG_SOURCE.PRINTER)
        End Sub
        ''' <summary>
        ''' Only queues the query; printing happens later on the print thread.
        ''' </summary>
        Public Sub RunPrint(sBadgeQuery As String)
            SyncLock lstPrintJobs
                lstPrintJobs.Add(sBadgeQuery)
            End SyncLock
            AddToAppSpecificDatabaseLog("Running Print on DataRow", Logging.LOG_TYPE.INFO, Logging.LOG_SOURCE.PRINTER)
        End Sub
        ''' <summary>
        ''' Marks the printer as running, waits 300 ms, then creates and parses the layout once. A
        ''' parse failure or exception ends the thread with bRunning False, and jobs queued
        ''' afterwards are never printed.
        ''' </summary>
        Private Sub RunPrintLoop(o As Object)
            Const METHOD_NAME As String = "RunPrintLoop"
            Dim sMsg As String = ""
            Dim bSuccess As Boolean = False
            AddToAppSpecificDatabaseLog("Starting Badge Printing Loop",, Logging.LOG_SOURCE.PRINTER)
            bRunning = True
            Thread.Sleep(300)
            Try
                If m_dvBadgePrinting Is Nothing Then m_dvBadgePrinting = New XPressBadge.Controls.DrawingViewer : m_dvBadgePrinting.InitializeComponent()
                m_dvBadgePrinting.ClearBadge()
                bSuccess = m_dvBadgePrinting.Parse(m_sBadgeLayout, sMsg)
                If bSuccess = False Then AddToAppSpecificDatabaseLog("Error Parsing Badge Data: " & sMsg,, Logging.LOG_SOURCE.PRINTER) : bRunning = False : Exit Sub
            Catch ex As Exception
                AddToAppSpecificDatabaseLog("Error Initializing DrawingViewer: " & vbCrLf & GetExceptionText(ex),, Logging.LOG_SOURCE.PRINTER)
                bRunning = False : Exit Sub
            End Try
            Do While True
                Dim sBadgeQuery As String = ""
                Dim bHaveJob As Boolean = False
                SyncLock lstPrintJobs
                    ' Takes only the oldest job and releases the lock before printing, so RunPrint
                    ' is never blocked by a print in progress.
                    If lstPrintJobs.Count > 0 Then
                        sBadgeQuery = lstPrintJobs(0)
                        lstPrintJobs.RemoveAt(0)
                        bHaveJob = True
                    End If
                End SyncLock
                If bHaveJob Then
                    ' Up to three attempts, numbered 0 to 2. Only an exception sets bError and
                    ' causes a retry; an empty or failed query is logged and not retried.
                    For iTries As Integer = 0 To 2
                        Dim bError As Boolean = False
                        AddToAppSpecificDatabaseLog(sPrintSettings.PrinterSettings.PrinterName & " Printing badge (Attempt " & iTries & ") for Query: " & sBadgeQuery, , Logging.LOG_SOURCE.PRINTER)
                        If Not String.IsNullOrEmpty(sBadgeQuery) Then

                            Try

                                ' get the current badge information
                                Dim iUserTable = GetDataTableBySQL(sBadgeQuery, Nothing, Nothing, sMsg)
                                If iUserTable IsNot Nothing Then
                                    If iUserTable.Rows.Count > 0 Then
                                        Dim dvData As New XPressBadge.VM.DataTableSelect(iUserTable)

                                        ' Only the first row of the result is printed.
                                        Dim drData As XPressBadge.VM.DataRowSelect = dvData.DefaultView(0).Row
                                        ' The previous bitmap is disposed before it is replaced,
                                        ' so only one is held at a time.
                                        If m_bmpToPrint IsNot Nothing Then m_bmpToPrint.Dispose()
                                        m_bmpToPrint = m_dvBadgePrinting.ToBitmap(drData, True, g_Settings.BadgePrintResolution)
                                        Dim pdDoc As New Printing.PrintDocument
                                        AddHandler pdDoc.PrintPage, AddressOf PrintThisPage
                                        pdDoc.PrinterSettings = sPrintSettings.PrinterSettings
                                        pdDoc.DefaultPageSettings = sPrintSettings
                                        pdDoc.Print()
                                        ' Waits for PrintThisPage in 250 ms steps. On the fifth
                                        ' tick iTicks is 5, which is over 4, so about 1.25 s pass
                                        ' before the attempt is failed. The throw below then
                                        ' triggers a retry.
                                        Dim iTicks As Integer = 0
                                        bSuccess = True
                                        Do While m_bHasPrinted = False
                                            Thread.Sleep(250)
                                            iTicks += 1
                                            If iTicks > 4 Then
                                                bSuccess = False
                                                Exit Do
                                            End If
                                        Loop


                                        If bSuccess = False Then
                                            Throw New Exception("No Badge was sent to printer in time allotted.  Did we spit out a blank Badge?")
                                        Else
                                            bSuccess = True
                                        End If
                                        AddToAppSpecificDatabaseLog("Ran through print.  Exiting loop.", , Logging.LOG_SOURCE.PRINTER)
                                        Exit For
                                    Else
                                        AddToAppSpecificDatabaseLog("No Rows Returned from Query: " & sBadgeQuery, , Logging.LOG_SOURCE.PRINTER)
                                    End If
                                Else
                                    AddToAppSpecificDatabaseLog("Query execution failed: " & sBadgeQuery, , Logging.LOG_SOURCE.PRINTER)
                                End If

                            Catch ex As Exception
                                bError = True
                                Dim sError = GetExceptionText(ex)
                                If ex.InnerException IsNot Nothing Then
                                    sError &= vbCrLf & GetExceptionText(ex.InnerException)
                                End If

                                AddToAppSpecificDatabaseLog("Error Retrieving Spitting out badge data. " & vbCrLf &
                                                           m_sConnType & vbCrLf &
                                                           "Query:" & sBadgeQuery & vbCrLf &
                                                           "Error: " & sError, , Logging.LOG_SOURCE.PRINTER)

                            End Try
                        End If
                        If bError = False Then
                            Exit For
                        Else
                            If iTries = 2 Then
                                AddToAppSpecificDatabaseLog("We tried Printing and got errors 3 times")
                            End If
                        End If
                    Next
                End If
                ' Waits 300 ms between passes when continuing, so an empty queue is polled about
                ' three times a second.
                If bExit Then Exit Do
                Thread.Sleep(300)
            Loop
            bRunning = False
        End Sub
        Dim m_bHasPrinted As Boolean = False
    End Class


    Public Enum LIST_LOAD
        LL_NO_ACTIVITIES_EXIST = -100
        LL_ACTIVITIES_EXIST = 1
    End Enum

    Public Enum RECENT_FILTER_TIME
        FIVEMINS
        FIFTEENMINS
        ONEHOUR
        FOURHOURS
        TWELVEHOURS
        ONEDAY
        SEVENDAYS

    End Enum

    Public Enum CBO_FILTER
        CF_OCCUPANTS
        CF_ACTIVITY
    End Enum

    Public Enum TREEVIEW_NODE
        ZONE
        DOOR
        READER
        USER
        GROUP
    End Enum
    ''' <summary>
    ''' Sequential layout keeps the fields in declared order for marshaling to native code.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure SHITEMID
        Public cb As Long
        Public abID As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Structure ITEMIDLIST
        Public mkid As SHITEMID
    End Structure

    ''' <summary>
    ''' The values equal the HTTP status codes of the same name.
    ''' </summary>
    Public Enum ResponseCodes
        HTTP_OK = 200
        HTTP_NOTFOUND = 404
        HTTP_SERVERERROR = 500
    End Enum

End Module

Public Module modXPressEntryConstants
    Public Const APP_FUNCTIONS_ENTRY_EXIT = "Entry / Exit"
    Public Const APP_FUNCTIONS_MUSTER = "Muster"
    Public Const APP_FUNCTIONS_EVENTS = "Events"
    Public Const APP_FUNCTIONS_QUESTIONNAIRE = "Questionnaire"
    Public Const APP_FUNCTIONS_ALARMS = "Alarms"

    ''' <summary>
    ''' Reads WF.INI from the executable path on every call; the read error is discarded.
    ''' </summary>
    Public Function DEFAULT_WIEGAND() As String
        Dim sWiegandFile = GetApplicationExecutablePath() & "WF.INI"
        Dim sError As String = ""
        Return GetFileContents(sWiegandFile, sError)
    End Function
    ''' <summary>
    ''' Highlight colours are stored as ARGB integers with alpha 255.
    ''' </summary>
    Public OCCUPANT_HIGHLIGHT_1 As Integer = System.Drawing.Color.FromArgb(255, 255, 153).ToArgb
    Public OCCUPANT_HIGHLIGHT_2 As Integer = System.Drawing.Color.FromArgb(255, 215, 118).ToArgb
    Public OCCUPANT_HIGHLIGHT_3 As Integer = System.Drawing.Color.FromArgb(255, 99, 99).ToArgb

    ''' <summary>
    ''' The numbers differ from EntryMode (for example MUSTER is 6 here and 3 there) and skip some
    ''' values, so the two enums cannot be converted by value.
    ''' </summary>
    Public Enum StartupMode
        MODE_EXIT = 0
        MODE_ENTRY = 1
        MODE_AUTO_ENTRY_EXIT = 2
        MODE_SETTINGS = 3
        MODE_ENROLLMENT = 4
        MODE_MUSTER = 6
        MODE_VERIFICATION = 7
        MODE_EVENTS = 8
        MODE_FREEDOM_ENTRY = 9
        MODE_FREEDOM_EXIT = 10
        MODE_MULTI_USER = 12
        MODE_ENTRY_EXIT_ITEM = 13
        MODE_LIVE_VALIDATION = 14
    End Enum

    Public Enum EntryMode
        MODE_NOTSET = -1
        MODE_EXIT = 0
        MODE_ENTRY = 1
        MODE_LOGIN = 2
        MODE_MUSTER = 3
        MODE_MUSTER_ONLY = 4
        MODE_SETTINGS = 5
        MODE_ENROLLMENT = 6
        MODE_CERTIFICATES = 7
        MODE_VERIFICATION = 8
        MODE_FREEDOM_ENTRY = 9
        MODE_FREEDOM_EXIT = 10
        MODE_AUTO_ENTRY_EXIT = 12
        MODE_DOOR_CHANGE = 13
        MODE_ZONE_CHANGE = 14
    End Enum

    ''' <summary>
    ''' Numbers the kinds of table a polymorphic reference can point at.
    ''' </summary>
    Public Enum PolyTable
        DOOR = 1
        READER = 2
        ZONE = 3
    End Enum

End Module

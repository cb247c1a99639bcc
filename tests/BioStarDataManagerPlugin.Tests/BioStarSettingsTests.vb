Imports System.Web.Script.Serialization
Imports System.Windows.Forms
Imports BioStarREST
Imports DataManagerBase.modDataManagerEnums
Imports Ralvaria.Forms
Imports Ralvaria.Utilities
Imports Xunit

''' <summary>
''' The BioStar plug-in loaded from DataManagers\BioStar Plugin\ and its settings dialog, opened
''' through ShowSettingsForm, on the BioStar REST stand-in and a SQLite database.
''' </summary>
Public Class BioStarSettingsTests
    Implements IDisposable

    Private ReadOnly m_bs As New BioStarServer("xpe", "secret")
    ''' <summary>One database for the class: the database tool makes its tables once a process.</summary>
    Private Shared ReadOnly m_db As cDb = NewDatabase()
    Private m_lstMessages As List(Of String)

    Public Sub New()
        m_bs.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_bs.Dispose()
    End Sub

    Private Sub Put(sPath As String, sID As String, sName As String)
        Api("http://" & m_bs.Address & "/api/" & sPath, "PUT", New JavaScriptSerializer().Serialize(New With {.id = sID, .name = sName}))
    End Sub

    Private Function Settings(ParamArray extra As Object()) As Hashtable
        Dim ht As New Hashtable From {{"data_manager_type", CInt(DATAMANAGER_TYPE.BIOSTAR)}, {"dm_guid", Guid.NewGuid()}, {"enable_data_manager", True},
            {"server", "http://127.0.0.1"}, {"port", CStr(m_bs.Port)}, {"userid", "xpe"}, {"password", "secret"}}
        ' The extras are key, value pairs that overwrite the base, e.g. Settings("port", "1")
        ' replaces the port; an odd count makes extra(i + 1) throw IndexOutOfRangeException.
        For i = 0 To extra.Length - 1 Step 2
            ht(extra(i)) = extra(i + 1)
        Next
        Return ht
    End Function

    Private Shared Function Status(f As Form) As String
        ' The tests match only the end or a part of this text, after the " : " that follows its
        ' start.
        Return Ctl(Of Label)(f, "lblStatus").Text
    End Function

    <Fact>
    Public Sub SettingsDialog_LoadsTheSettingsItIsHanded_AndOKSavesThemIntoTheDataManagersSettings()
        Put("device_types", "1", "BioStation 2")
        Put("device_types", "27", "XPressEntry Handheld")
        Put("device_types", "30", "FaceStation F2")
        ' The dialog must show stored codes by name: template_type 3 appears as "ISO 19794-2" and
        ' selected_devicetype "27" as the type seeded under id 27.
        Dim ht = Settings("template_type", 3, "concurrent_threads", 4, "dbuser", "bio", "download_pictures", False, "selected_devicetype", "27")
        Dim dm = LoadPlugin(DATAMANAGER_TYPE.BIOSTAR, ht, m_db)
        Dim sLoaded = ""
        Dim rc = ShowSettings(dm, m_lstMessages,
            Sub(f)
                ' Read while the dialog is open and before OK, so this is what it loaded, not what
                ' it saved.
                sLoaded = Ctl(Of TextBox)(f, "txtServerURL").Text & "|" & Ctl(Of ComboBox)(f, "cboTemplateType").Text & "|" & Ctl(Of NumericUpDown)(f, "nudConcurrentThreads").Value &
                          "|" & Ctl(Of TextBox)(f, "txtDbUser").Text & "|" & Ctl(Of TextBox)(f, "txtDbPassword").Text & "|" & Ctl(Of CheckBox)(f, "chkDownloadPictures").Checked &
                          "|" & Ctl(Of ComboBox)(f, "cboDeviceType").Text
                Ctl(Of TextBox)(f, "txtDBName").Text = "biostar2_ac"
                Click(f, "btnOK")
            End Sub)
        Assert.Equal("http://127.0.0.1|ISO 19794-2|4|bio|admin123|False|XPressEntry Handheld", sLoaded)
        Assert.Equal(DialogResult.OK, rc)
        ' OK writes into the same Hashtable it was handed: the edited name arrives, and untouched
        ' values such as 3 and 27 stay as they were.
        Assert.Equal("biostar2_ac", ht("dbname"))
        Assert.Equal("3|27", ht("template_type") & "|" & ht("selected_devicetype"))
        Assert.Equal(CInt(DATAMANAGER_TYPE.BIOSTAR), ht("data_manager_type"))
    End Sub

    <Fact>
    Public Sub TestConnect_LogsInToTheAPI_ConnectsToTheDatabaseWhenAsked_AndRefusesAWrongPasswordOfEach()
        ' Each test that needs a database starts its own server, which the Using stops and deletes
        ' afterwards.
        Using mariaDb As New MariaDbServer()
            Dim dm = LoadPlugin(DATAMANAGER_TYPE.BIOSTAR, Settings("dbserver", "127.0.0.1", "dbport", CStr(mariaDb.Port), "dbname", "biostar2_ac", "dbuser", "bio", "dbpassword", "biopw"), m_db)
            Dim lst As New List(Of String)
            ShowSettings(dm, m_lstMessages,
                Sub(f)
                    ' Four clicks in order: API only, then API and database, then a wrong database
                    ' password, then a wrong API password as well; the status is read straight
                    ' after each click.
                    Click(f, "btnTestConnect")
                    lst.Add(Status(f))
                    Ctl(Of CheckBox)(f, "chkTestDBConn").Checked = True
                    Click(f, "btnTestConnect")
                    lst.Add(Status(f))
                    Ctl(Of TextBox)(f, "txtDbPassword").Text = "wrong"
                    Click(f, "btnTestConnect")
                    lst.Add(Status(f))
                    Ctl(Of TextBox)(f, "txtPassword").Text = "wrong"
                    Click(f, "btnTestConnect")
                    lst.Add(Status(f))
                End Sub)
            Assert.EndsWith(" : Connection Success!", lst(0))
            Assert.EndsWith(" : Connection Success! Database Success!", lst(1))
            ' Contains, because the server's error text goes on after the user's name.
            Assert.Contains(" : Connection Success! Database Failure! " & vbCrLf & "Access denied for user 'bio'", lst(2))
            ' The database password is still wrong from the step before, so both parts fail here.
            Assert.EndsWith(" : Connection Failure! Database Failure! " & vbCrLf & "Login failed: wrong login id or password", lst(3))
        End Using
    End Sub

    <Fact>
    Public Sub CreateDevice_PostsTheChosenHandheld_WhichTheStandInThenLists_AndAnEmptyNameIsRefused()
        Put("device_types", "1", "BioStation 2")
        Put("device_types", "27", "XPressEntry Handheld")
        Put("device_groups", "3", "Gates")
        Put("device_groups", "1", "All Devices")
        ' m_db is shared by the class, so this reader row stays in the database for the tests that
        ' run after this one.
        m_db.ExecuteScalarQuery("INSERT INTO readers (name, last_ip_address) VALUES ('HH1', '10.0.0.7')")
        Dim iReader = CInt(m_db.ExecuteScalarQuery("SELECT id FROM readers WHERE name = 'HH1'"))
        Dim dm = LoadPlugin(DATAMANAGER_TYPE.BIOSTAR, Settings(), m_db)
        Dim lstTypes As New List(Of String), lstGroups As New List(Of String), lstStatus As New List(Of String), sFilled = ""
        ShowSettings(dm, m_lstMessages,
            Sub(f)
                ' Groups were seeded as 3 then 1 but are expected as "All Devices" then "Gates",
                ' so the list does not keep seeding order.
                lstTypes.AddRange(Ctl(Of ComboBox)(f, "cboDeviceType").Items.Cast(Of Object)().Select(Function(o) o.ToString()))
                lstGroups.AddRange(Ctl(Of ComboBox)(f, "cboDeviceGroup").Items.Cast(Of Object)().Select(Function(o) o.ToString()))
                ItemWithID.SetComboEntry(Ctl(Of ComboBox)(f, "cboDeviceType"), "27", False)
                ItemWithID.SetComboEntry(Ctl(Of ComboBox)(f, "cboDeviceGroup"), "3", False)
                ' With no prefix and no handheld chosen, the name is empty and creation must fail
                ' with nothing after the last " : ".
                Ctl(Of TextBox)(f, "txtPrefix").Text = ""
                Ctl(Of TextBox)(f, "txtDeviceID").Text = "77"
                Click(f, "btnCreateDevice")
                lstStatus.Add(Status(f))
                Ctl(Of TextBox)(f, "txtPrefix").Text = "XPressEntry"
                ' Choosing the handheld fills its last IP address and a device id of 1000 plus the
                ' reader's id, e.g. reader 5 gives 1005.
                ItemWithID.SetComboEntry(Ctl(Of ComboBox)(f, "cboHandheld"), "HH1", True)
                sFilled = Ctl(Of TextBox)(f, "txtIPAddress").Text & "|" & Ctl(Of TextBox)(f, "txtDeviceID").Text
                Click(f, "btnCreateDevice")
                lstStatus.Add(Status(f))
            End Sub)
        Assert.Equal({"BioStation 2", "XPressEntry Handheld"}, lstTypes.ToArray())
        Assert.Equal({"All Devices", "Gates"}, lstGroups.ToArray())
        Assert.EndsWith(" : Device creation failed : ", lstStatus(0))
        Assert.Equal("10.0.0.7|" & (1000 + iReader), sFilled)
        Assert.EndsWith(" : Device created successfully : HH1", lstStatus(1))

        Dim js As New JavaScriptSerializer()
        Dim sSession As String
        Using wc As New Net.WebClient()
            wc.UploadString("http://" & m_bs.Address & "/api/login", "POST", "{""User"":{""login_id"":""xpe"",""password"":""secret""}}")
            sSession = wc.ResponseHeaders("bs-session-id")
        End Using
        Dim rows = CType(js.Deserialize(Of Dictionary(Of String, Object))(Api("http://" & m_bs.Address & "/api/devices", "GET", Nothing, "bs-session-id", sSession))("DeviceCollection"), Dictionary(Of String, Object))("rows")
        ' Single proves that the failed first attempt created no device.
        Dim dev = CType(CType(rows, ArrayList).Cast(Of Object)().Single(), Dictionary(Of String, Object))
        ' The name is the prefix, "_" and the handheld's name; the type and group are the ids
        ' chosen in the combos.
        Assert.Equal("XPressEntry_HH1|" & (1000 + iReader) & "|27|3|10.0.0.7", dev("name") & "|" & dev("id") & "|" & CType(dev("device_type_id"), Dictionary(Of String, Object))("id") & "|" &
                     CType(dev("device_group_id"), Dictionary(Of String, Object))("id") & "|" & CType(dev("lan"), Dictionary(Of String, Object))("ip"))
    End Sub

End Class

''' <summary>
''' A MariaDB server of the test's own (Debian's mariadb-server) in a new data folder, on 127.0.0.1 and
''' a free port, with an invented BioStar database biostar2_ac that user bio (password biopw) may use.
''' </summary>
Public NotInheritable Class MariaDbServer
    Implements IDisposable

    ''' <summary>
    ''' A new temporary folder for each server holds its data, socket, pid file, log and init file;
    ''' Dispose deletes it.
    ''' </summary>
    Private ReadOnly m_sDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "mariadb_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_proc As Process
    Public ReadOnly Port As Integer

    Public Sub New()
        IO.Directory.CreateDirectory(m_sDir)
        ' Output is read to the end before WaitForExit, since a full redirected pipe would block
        ' the child and the wait.
        Using install = Process.Start(New ProcessStartInfo("mariadb-install-db", $"--no-defaults --datadir=""{m_sDir}/data"" --auth-root-authentication-method=normal --skip-test-db --user={Environment.UserName}") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            install.StandardOutput.ReadToEnd()
            install.WaitForExit()
        End Using
        ' The server runs its init file one statement a line.
        IO.File.WriteAllLines(IO.Path.Combine(m_sDir, "init.sql"), {"CREATE DATABASE biostar2_ac;", "CREATE TABLE biostar2_ac.t_usr (USRUID INT PRIMARY KEY, NM VARCHAR(48));",
                                                               "CREATE USER 'bio'@'%' IDENTIFIED BY 'biopw';", "GRANT ALL ON biostar2_ac.* TO 'bio'@'%';"})
        ' Binding to port 0 makes the OS pick a free port, which is freed again for the server to
        ' take.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        m_proc = Process.Start(New ProcessStartInfo("mariadbd", $"--no-defaults --datadir=""{m_sDir}/data"" --socket=""{m_sDir}/sock"" --pid-file=""{m_sDir}/pid"" --log-error=""{m_sDir}/err.log"" " &
                                                                $"--init-file=""{m_sDir}/init.sql"" --skip-log-bin --bind-address=127.0.0.1 --port={Port} --user={Environment.UserName}") With {.UseShellExecute = False})
        ' Polls every 100 ms until the port accepts; after 30 seconds, or once the server has
        ' exited, the filter stops catching and the SocketException leaves the constructor.
        Dim sw = Stopwatch.StartNew()
        Do
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", Port)
                    Return
                End Using
            Catch ex As Net.Sockets.SocketException When sw.Elapsed.TotalSeconds < 30 AndAlso Not m_proc.HasExited
                Threading.Thread.Sleep(100)
            End Try
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' It waits for the exit before deleting the folder, because the server's open files are in
        ' it.
        m_proc.Kill()
        m_proc.WaitForExit(5000)
        IO.Directory.Delete(m_sDir, True)
    End Sub
End Class

''' <summary>
''' Checks Form2's other screens and the start-up helpers on the same Readers fixture: About,
''' Konfiguracja, the service registry entry, old-log removal and pobierz_ini's reading of keys.
''' Most tests pass extra Config.ini [Main] lines to Start through settings, then click a Form2
''' button and take the opened dialog from Opened. The registry test writes under
''' HKEY_LOCAL_MACHINE, so it needs rights there.
''' </summary>
Public Class ScreensTests
    Implements IClassFixture(Of Readers)

    Private ReadOnly readers As Readers

    Public Sub New(ByVal readers As Readers)
        Me.readers = readers
    End Sub

    ''' <summary>
    ''' Pumps pending messages once, so that a form opened by a click is listed; Single throws if no
    ''' form of that type is open, or more than one.
    ''' </summary>
    Private Function Opened(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    <Fact>
    Public Sub AboutShowsTheProgramsName()
        readers.Start({{"1001", "Jan Kowalski", "2099-12-31"}}, settings:="name=Brama testowa" & vbCrLf)
        readers.Form.Button1.PerformClick()
        Dim about As About = Opened(Of About)()
        Assert.Equal("Brama testowa", about.Label1.Text)
        about.Button1.PerformClick()
        Assert.Empty(Application.OpenForms.OfType(Of About)())
    End Sub

    <Fact>
    Public Sub KonfiguracjaSavesEachSettingWherePobierzIniReadsIt()
        readers.Start({{"1001", "Jan Kowalski", "2099-12-31"}})
        readers.Form.Button3.PerformClick()
        Dim konfig As Konfiguracja = Opened(Of Konfiguracja)()
        ' The text boxes are named by INI key, so Controls(key) finds them; 9600 comes from the
        ' Config.ini that Start wrote.
        Assert.Equal("9600", konfig.Controls("baudrate").Text)
        Dim values As New Dictionary(Of String, String) From {
            {"comm_we", "3"}, {"comm_wy", "4"}, {"baudrate", "19200"}, {"kill_log", "YES"},
            {"provider", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=.\Inna.mdb"}, {"door", "0"}, {"save", "0"}}
        For Each pair In values
            konfig.Controls(pair.Key).Text = pair.Value
        Next
        konfig.Button1.PerformClick()

        Dim config As String = File.ReadAllText(Path.Combine(readers.Folder, "Config.ini"))
        Dim service As String = File.ReadAllText(Path.Combine(readers.Folder, "Service.ini"))
        For Each key As String In {"comm_we", "comm_wy", "baudrate", "kill_log", "provider"}
            Assert.Contains(key & "=" & values(key), config)
        Next
        Assert.Contains("door=0", service)
        Assert.Contains("save=0", service)
        ' Zapisz re-reads the files through pobierz_ini, so the globals must now hold the typed
        ' values; CStr turns comm_we and comm_wy into strings so that all seven compare as
        ' strings.
        Assert.Equal({"3", "4", "19200", "YES", values("provider"), "0", "0"},
            {CStr(comm_we), CStr(comm_wy), baudrate, kill_log, provider, door, save})
        Dim appLog As String = Path.Combine(readers.Folder, "Log", "AppLog" & week_no_str & ".log")
        ' The week's AppLog is deleted first, so only the line that koniec_programu writes can
        ' satisfy the check.
        File.Delete(appLog)
        koniec_programu()
        Assert.Contains("Application Closed", File.ReadAllText(appLog))
    End Sub

    <Fact>
    Public Sub CreateServiceWritesTheServiceParameters()
        ' The service key must exist first; check names it and srv_name names the exe. The
        ' Parameters values are polled for five seconds, since they appear while events run.
        Dim service As RegistryKey = Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Services\RfidTestService")
        service.Close()
        readers.Start({{"1001", "Jan Kowalski", "2099-12-31"}}, settings:="check=RfidTestService" & vbCrLf & "srv_name=Usluga.exe" & vbCrLf)
        Dim parameters As RegistryKey = Nothing
        readers.Wait(5, Function()
                    parameters = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\RfidTestService\Parameters")
                    Return parameters IsNot Nothing AndAlso parameters.GetValue("Application") IsNot Nothing
                End Function)
        Assert.Equal(Application.StartupPath, parameters.GetValue("AppDirectory"))
        Assert.Equal(Application.StartupPath & "\Usluga.exe", parameters.GetValue("Application"))
        Registry.LocalMachine.DeleteSubKeyTree("SYSTEM\CurrentControlSet\Services\RfidTestService")
    End Sub

    <Fact>
    Public Sub KillLogsRemovesOldAppLogsAndKeepsRecentOnesAndErrorLog()
        readers.Start({{"1001", "Jan Kowalski", "2099-12-31"}}, settings:="kill_log=YES" & vbCrLf)
        ' get_week_no in Start has set week_no_str; a file three weeks back must go, so in week 20
        ' AppLog17.log is removed.
        Dim week As Integer = CInt(week_no_str)
        Dim logs As String = Path.Combine(readers.Folder, "Log")
        Dim old As String = Path.Combine(logs, "AppLog" & (week - 3) & ".log")
        ' The current week's AppLog and Error.log are written too, to show that removal spares
        ' them.
        For Each name As String In {old, Path.Combine(logs, "AppLog" & week & ".log"), Path.Combine(logs, "Error.log")}
            File.WriteAllText(name, "")
        Next
        ' In the first weeks of a year no AppLog is two weeks older than the current week.
        readers.Wait(15, Function() week < 3 Or Not File.Exists(old))
        Assert.Equal(week < 3, File.Exists(old))
        Assert.True(File.Exists(Path.Combine(logs, "AppLog" & week & ".log")))
        Assert.True(File.Exists(Path.Combine(logs, "Error.log")))
    End Sub

    <Fact>
    Public Sub PobierzIniReadsVisibleFromItsOwnKey()
        ' Config.ini is left over from the previous test, so only Service.ini supplies visible
        ' here; pobierz_ini must upper-case it to NO.
        File.WriteAllText(Path.Combine(readers.Folder, "Service.ini"), "[Main]" & vbCrLf & "log_path=.\Log" & vbCrLf & "visible=no" & vbCrLf)
        pobierz_ini()
        Assert.Equal("NO", visible)
    End Sub

End Class

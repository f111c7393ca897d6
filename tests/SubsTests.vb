''' <summary>
''' Tests the module-level start-up and licence routines by calling them directly, with no form and
''' no serial lines. They cover the reading of settings, the week number, the Log and Result
''' folders, the licence code and the date checksum. The tests share the exe folder and the global
''' variables, so each one writes the files and globals it relies on before calling.
''' </summary>
Public Class SubsTests

    <Fact>
    Public Sub StartSequenceReadsSettingsMakesFoldersAndLogsTheStart()
        Dim folder As String = Application.StartupPath
        For Each name As String In {"Log", "Result"}
            If Directory.Exists(Path.Combine(folder, name)) Then Directory.Delete(Path.Combine(folder, name), True)
        Next
        File.WriteAllText(Path.Combine(folder, "Config.ini"), "[Main]" & vbCrLf & "name=Brama testowa" & vbCrLf)
        ' With no Service.ini, pobierz_ini must still take name_str from Config.ini.
        File.Delete(Path.Combine(folder, "Service.ini"))

        pobierz_ini()
        get_week_no()
        make_directory()
        make_directory_result()
        ' The order matters: get_week_no sets week_no_str for the AppLog name, and make_directory
        ' makes Log before start_programu writes to it.
        start_programu()

        Assert.Equal("Brama testowa", name_str)
        Assert.True(Directory.Exists(Path.Combine(folder, "Result")))
        Assert.Contains("Application Started", File.ReadAllText(Path.Combine(folder, "Log", "AppLog" & week_no_str & ".log")))
    End Sub

    <Fact>
    Public Sub MakeDirectoryKeepsAConfiguredLogFolderAndMakesTheDefaultBesideTheExe()
        Dim folder As String = Application.StartupPath
        Dim elsewhere As String = Path.Combine(Path.GetTempPath(), "rfid-elsewhere")
        If Directory.Exists(elsewhere) Then Directory.Delete(elsewhere, True)
        Directory.CreateDirectory(Path.Combine(elsewhere, "Log"))
        File.WriteAllText(Path.Combine(folder, "Config.ini"), "[Main]" & vbCrLf & "log_path=" & Path.Combine(elsewhere, "Log") & vbCrLf)
        pobierz_ini()
        get_week_no()
        make_directory()
        ' make_directory must leave a configured log_path unchanged in Config.ini and write
        ' Log<week>.log there.
        Assert.Contains("log_path=" & Path.Combine(elsewhere, "Log"), File.ReadAllText(Path.Combine(folder, "Config.ini")))
        Assert.True(File.Exists(Path.Combine(elsewhere, "Log", "Log" & week_no_str & ".log")))

        ' Started from another working folder, with the default log_path.
        Directory.Delete(Path.Combine(folder, "Log"), True)
        File.WriteAllText(Path.Combine(folder, "Config.ini"), "")
        ' Moving the working folder means a relative default log path would resolve elsewhere, yet
        ' the log must still appear beside the exe.
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(elsewhere, "start")).FullName
        pobierz_ini()
        make_directory()
        Environment.CurrentDirectory = folder
        Assert.Contains("Directory LOG created", File.ReadAllText(Path.Combine(folder, "Log", "Log" & week_no_str & ".log")))
    End Sub

    <Fact>
    Public Sub MakeDirectoryReturnsWhenTheLogFolderCannotBeUsed()
        Dim logs As String = Path.Combine(Application.StartupPath, "Log")
        If Directory.Exists(logs) Then Directory.Delete(logs, True)
        ' A file named Log stands where the folder should be, so the folder cannot be made;
        ' make_directory must return within five seconds rather than hang.
        File.WriteAllText(logs, "")
        log_path_str = logs
        Dim returned As Boolean = Threading.Tasks.Task.Run(AddressOf make_directory).Wait(5000)
        File.Delete(logs)
        Directory.CreateDirectory(logs)
        Assert.True(returned)
    End Sub

    <Theory>
    <InlineData("TRIAL", "TRIALC214-612")>
    <InlineData("DORLATIA", "DORLATIAC214-904")>
    Public Sub LicenceCodeFollowsTheCommentsExample(ByVal kind As String, ByVal expected As String)
        ' Only the prefix differs between the cases: with code A0 and a zero check digit, the part
        ' after C214- changes from 612 to 904.
        prefix = kind
        code = "A0"
        check_digit = 0
        sn = ""
        sprawdz_kod_licencji()
        Assert.Equal(expected, sn)
    End Sub

    ' The digits of 20260101000000000 sum to 12, so the checksum after "$" must be 137.
    <Theory>
    <InlineData("20260101000000000$137", 1)>
    <InlineData("20260101000000000$138", 0)>
    <InlineData("20260101000000000", 7)>
    Public Sub DateChecksumDecidesTheStatus(ByVal text As String, ByVal expected As Integer)
        date_check = text
        temp_check = 0
        ' date_status starts at 7, so text with no $ must leave it unchanged.
        date_status = 7
        sprawdz_date()
        Assert.Equal(expected, date_status)
    End Sub

    <Fact>
    Public Sub WeekNumberCountsTheSundaysSinceNewYear()
        Dim today As Date = Now
        get_week_no()
        ' The expected value is the days since 1 January plus the weekday of 1 January (Sunday 0),
        ' divided by 7: day 10 of a year that starts on a Wednesday gives (9 + 3) \ 7 = 1.
        Assert.Equal(CStr((today.DayOfYear - 1 + New Date(today.Year, 1, 1).DayOfWeek) \ 7), week_no_str)
    End Sub

End Class

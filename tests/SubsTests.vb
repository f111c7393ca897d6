Public Class SubsTests

    <Fact>
    Public Sub StartSequenceReadsSettingsMakesFoldersAndLogsTheStart()
        Dim folder As String = Application.StartupPath
        For Each name As String In {"Log", "Result"}
            If Directory.Exists(Path.Combine(folder, name)) Then Directory.Delete(Path.Combine(folder, name), True)
        Next
        File.WriteAllText(Path.Combine(folder, "Config.ini"), "[Main]" & vbCrLf & "name=Brama testowa" & vbCrLf)
        File.Delete(Path.Combine(folder, "Service.ini"))

        pobierz_ini()
        get_week_no()
        make_directory()
        make_directory_result()
        start_programu()

        Assert.Equal("Brama testowa", name_str)
        Assert.True(Directory.Exists(Path.Combine(folder, "Result")))
        Assert.Contains("Application Started", File.ReadAllText(Path.Combine(folder, "Log", "AppLog" & week_no_str & ".log")))
    End Sub

    <Theory>
    <InlineData("TRIAL", "TRIALC214-612")>
    <InlineData("DORLATIA", "DORLATIAC214-904")>
    Public Sub LicenceCodeFollowsTheCommentsExample(ByVal kind As String, ByVal expected As String)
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
        date_status = 7
        sprawdz_date()
        Assert.Equal(expected, date_status)
    End Sub

    <Fact>
    Public Sub WeekNumberCountsTheSundaysSinceNewYear()
        Dim today As Date = Now
        get_week_no()
        Assert.Equal(CStr((today.DayOfYear - 1 + New Date(today.Year, 1, 1).DayOfWeek) \ 7), week_no_str)
    End Sub

End Class

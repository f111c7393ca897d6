' Loads settings from two INI files beside the executable into shared module fields, prepares the
' log and result folders, writes timestamped log lines, and checks licence codes and dated licence
' strings. Main runs the steps in a fixed order: settings first, because the folder and log
' routines read log_path_str and result_path_str, then the week number, because every log file
' name includes it, then the folders, a start entry and finally the Form2 message loop. Every Sub
' takes no parameters and works only through the public module fields. The logging routines all
' use file number 1, opening and closing it within each call.
Option Strict Off
Option Explicit On
Imports System.Text
Module Subs
    Public strData As New StringBuilder(255)
    ' Settings that pobierz_ini reads from Config.ini and Service.ini
    Public ini_str, provider, srv_name, reg_name, name_str, log_path_str, admin_str, baudrate, kill_log As String
    ''' <summary>
    ''' cx and cy come from coordx and coordy; comm_we and comm_wy default to 1 when their keys are
    ''' absent.
    ''' </summary>
    Public cx, cy, comm_we, comm_wy As Integer
    Public result_path_str, visible, door, save As String
    ' Log files
    Public file_name_str, week_no_str, write_str As String
    ' Licence routines
    Public prefix, code, chr_str, sn, date_check, SearchChar, lic_data, temp_date, SearchString, data_check As String
    Public leng, x, int, check_digit, Mypos, z, y, v, temp_check, date_status As Integer
    ' Form2
    Public file_stat_int, zmienna_tymczasowa, timer_al, a, check As Integer
    Public dane, dane2, dane_rfid, dane_rfid2, rfid, rfid_check, imie, firma, data_waznosci, zdjecie As String

    '-------------------------------------------------------
    'START PROGRAMU
    '-------------------------------------------------------
    Public Sub Main()
        ' This order matters: make_directory needs log_path_str from pobierz_ini and week_no_str
        ' from get_week_no before its first write_to_log call.
        pobierz_ini()
        get_week_no()
        make_directory()
        make_directory_result()
        start_programu()
        ' Application.Run blocks here until Form2 closes, so nothing after startup runs in Main.
        Application.Run(New Form2)
    End Sub
    Public Sub pobierz_ini()
        ' GetProfileString returns "NULL" when the key or the file is missing, so each setting
        ' below tests for that text to choose its default.
        ini_str = GetProfileString("Database", "provider", Application.StartupPath & "\Config.ini")
        If ini_str = "NULL" Then
            provider = ".\Baza danych.mdb"
        Else
            provider = ini_str
        End If
        ini_str = GetProfileString("Main", "srv_name", Application.StartupPath & "\Config.ini")
        If ini_str = "NULL" Then
            srv_name = "Service.exe"
        Else
            srv_name = ini_str
        End If
        ini_str = GetProfileString("Main", "check", Application.StartupPath & "\Config.ini")
        If ini_str = "NULL" Then
            reg_name = "ZenbeRio"
        Else
            reg_name = ini_str
        End If
        ini_str = GetProfileString("Main", "coordx", Application.StartupPath & "\Config.ini")
        If ini_str = "NULL" Then
            cx = 0
        Else
            ' With Option Strict Off the text is converted implicitly, so a non-numeric coordx
            ' value throws InvalidCastException here.
            cx = ini_str
        End If
        ini_str = GetProfileString("Main", "coordy", Application.StartupPath & "\Config.ini")
        If ini_str = "NULL" Then
            cy = 0
        Else
            cy = ini_str
        End If
        ini_str = GetProfileString("Main", "name", Application.StartupPath & "\Config.ini")
        If ini_str = "NULL" Then
            name_str = "ZenbeRio www.zenberio.pl"
        Else
            name_str = ini_str
        End If
        ini_str = GetProfileString("Main", "log_path", Application.StartupPath & "\Config.ini")
        ' Only this key and the Service.ini keys also treat an empty value as missing; the other
        ' keys accept an empty string as it is.
        If ini_str = "NULL" Or ini_str = "" Then
            log_path_str = ".\Log"
        Else
            log_path_str = ini_str
        End If
        ini_str = GetProfileString("Main", "admin", Application.StartupPath & "\Config.ini")
        If ini_str = "NULL" Then
            admin_str = "NO"
        Else
            ' Upper-cased so that the value's case in the file does not matter later.
            admin_str = UCase(ini_str)
        End If
        ini_str = GetProfileString("Main", "baudrate", Application.StartupPath & "\Config.ini")
        If ini_str = "NULL" Then
            baudrate = "9600"
        Else
            baudrate = ini_str
        End If
        ini_str = GetProfileString("Main", "comm_we", Application.StartupPath & "\Config.ini")
        If ini_str = "NULL" Then
            comm_we = 1
        Else
            comm_we = ini_str
        End If
        ini_str = GetProfileString("Main", "comm_wy", Application.StartupPath & "\Config.ini")
        If ini_str = "NULL" Then
            comm_wy = 1
        Else
            comm_wy = ini_str
        End If
        ini_str = GetProfileString("Main", "kill_log", Application.StartupPath & "\Config.ini")
        If ini_str = "NULL" Then
            kill_log = "NO"
        Else
            kill_log = ini_str
        End If
        ' From here on the keys come from Service.ini, not Config.ini.
        ini_str = GetProfileString("Main", "result_path", Application.StartupPath & "\Service.ini")
        If ini_str = "NULL" Or ini_str = "" Then
            result_path_str = ".\Result"
        Else
            result_path_str = ini_str
        End If
        ini_str = GetProfileString("Main", "visible", Application.StartupPath & "\Service.ini")
        If ini_str = "NULL" Or ini_str = "" Then
            visible = "YES"
        Else
            visible = UCase(ini_str)
        End If
        ini_str = GetProfileString("Main", "door", Application.StartupPath & "\Service.ini")
        If ini_str = "NULL" Or ini_str = "" Then
            door = "1"
        Else
            door = UCase(ini_str)
        End If
        ini_str = GetProfileString("Main", "save", Application.StartupPath & "\Service.ini")
        If ini_str = "NULL" Or ini_str = "" Then
            save = "1"
        Else
            save = ini_str
        End If
    End Sub
    '-------------------------------------------------------
    'WYPISANIE BŁĘDU JEŻELI POJAWIŁ SIĘ BŁĄD :)
    '-------------------------------------------------------
    Public Sub error_sub()
        ' The file name is joined directly to log_path_str, so it lands inside the folder only
        ' after make_directory has added the trailing backslash.
        FileOpen(1, log_path_str & "Error.log", OpenMode.Append, OpenAccess.Default, OpenShare.Default)
        ' Inside a Catch block Err is filled from the caught exception, so the number, source and
        ' description describe that failure; the time follows the description with no separator.
        Print(1, Err.Number & " " & Err.Source & " " & Err.Description & Now() & vbCrLf)
        FileClose(1)
    End Sub

    Public Sub start_programu()
        ' AppLog files are kept apart from the Log files written by write_to_log, but both carry
        ' the same week number.
        file_name_str = log_path_str & "AppLog" & week_no_str & ".log"
        FileOpen(1, file_name_str, OpenMode.Append, OpenAccess.Default, OpenShare.Default)
        Print(1, Format(Now(), "yyyy-MM-dd HH:mm:ss.fff") & " Application Started " & vbCrLf)
        FileClose(1)
    End Sub

    Public Sub koniec_programu()
        file_name_str = log_path_str & "AppLog" & week_no_str & ".log"
        FileOpen(1, file_name_str, OpenMode.Append, OpenAccess.Default, OpenShare.Default)
        Print(1, Format(Now(), "yyyy-MM-dd HH:mm:ss.fff") & " Application Closed " & vbCrLf)
        FileClose(1)
    End Sub
    '----------------------------------------------------------------
    'POBIERANIE PARAMETROW Z PLIKU INI
    '----------------------------------------------------------------
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias _
    "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As String, _
    ByVal nSize As Integer, _
    ByVal lpFileName As String) As Integer

    Function GetProfileString(ByVal AppName As String, _
    ByVal KeyName As String, _
    ByVal FileName As String) As String

        Dim r As Integer
        Dim s As String = Space(255)
        ' The API returns the number of characters copied into the 255-space buffer, so Left trims
        ' the padding, and longer values come back cut short.
        r = GetPrivateProfileString(AppName, KeyName, _
        "NULL", s, 255, FileName)
        GetProfileString = Left(s, r)
    End Function

    Declare Auto Function WritePrivateProfileString Lib "kernel32" _
        (ByVal lpApplication As String, ByVal lpKeyName As String, _
        ByVal lpString As String, ByVal lpFileName As String) As Int32

    Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    ''' <summary>
    ''' Works exactly like GetProfileString, including the "NULL" default.
    ''' </summary>
    Function ReadProfileString(ByVal AppName As String, _
    ByVal KeyName As String, _
    ByVal FileName As String) As String

        Dim r As Integer
        Dim s As String = Space(255)
        r = GetPrivateProfileString(AppName, KeyName, _
        "NULL", s, 255, FileName)
        ReadProfileString = Left(s, r)
    End Function

    Function SetProfileString(ByVal AppName As String, _
    ByVal KeyName As String, ByVal StrValue As String, _
    ByVal FileName As String) As Integer

        SetProfileString = WritePrivateProfileString(AppName, KeyName, StrValue, FileName)
    End Function

    '----------------------------------------------------------------
    'TWORZENIE KATALOGU W KTORYM BEDA ZAPISYWANE PLIKI LOGOW
    '----------------------------------------------------------------
    Public Sub make_directory()
        Dim test_str As String
        Dim log_dir_str As String
        Dim retried As Boolean
' Retry point. If any step fails, the log path is reset to the Log folder under the startup path
' and the whole check runs once more.
retry_ID:
        Try
            test_str = Dir(log_path_str, vbDirectory)
            ' Dir returns only the last folder name. Any configured path whose folder is not named
            ' exactly "Log" makes this create the Log folder beside the exe and rewrite the setting.
            If test_str <> "Log" Then
                log_dir_str = System.Windows.Forms.Application.StartupPath & "\Log"
                ' If log_path_str pointed elsewhere while a Log folder already exists beside the
                ' exe, MkDir throws; the catch then resets the path, and the retry finds "Log" and
                ' takes the Else branch.
                MkDir(log_dir_str)
                WritePrivateProfileString("Main", "log_path", log_dir_str, System.Windows.Forms.Application.StartupPath & "\Config.ini")
                log_path_str = log_dir_str & "\"
                write_str = "Directory LOG created"
                write_to_log()
            Else
                WritePrivateProfileString("Main", "log_path", log_path_str, System.Windows.Forms.Application.StartupPath & "\Config.ini")
                ' Adds the trailing separator that error_sub and the AppLog routines rely on when
                ' they append file names.
                log_path_str = log_path_str & "\"
                write_str = "Directory LOG created"
                write_to_log()
            End If
        Catch ex As Exception
            log_path_str = System.Windows.Forms.Application.StartupPath & "\Log"
            If Not retried Then retried = True : GoTo retry_ID
        End Try
    End Sub
    '----------------------------------------------------------------
    'TWORZENIE KATALOGU W KTORYM BEDA ZAPISYWANE PLIKI WYNIKOW
    '----------------------------------------------------------------
    Public Sub make_directory_result()
        Dim test_str As String
        Try
            test_str = Dir(result_path_str, vbDirectory)
            If test_str <> "Result" Then
                ' The folder is created relative to the current directory, not the startup path,
                ' and a failure is only recorded through error_sub.
                MkDir(".\Result")
                WritePrivateProfileString("Main", "result_path", ".\Result", System.Windows.Forms.Application.StartupPath & "\Service.ini")
                result_path_str = ".\Result\"
                write_str = "Directory RESULT created"
                write_to_log()
            Else
                write_str = "Directory RESULT created"
                write_to_log()
            End If
        Catch ex As Exception
            error_sub()
        End Try
    End Sub
    '----------------------------------------------------------------
    'OKRESLENIE NUMERU TYGODNIA W ROKU DO DZIENNEJ NUMERACJI PLIKOW LOGOW
    '----------------------------------------------------------------
    Public Sub get_week_no()
        Dim rok_str As String
        Dim first_day_date As Date
        Dim first_day_str As String

        rok_str = Now.Year
        first_day_str = rok_str & "-01-01 00:00:00"
        first_day_date = CDate(first_day_str)
        ' DateDiff with WeekOfYear counts the Sundays passed since Jan 1, so the days before the
        ' first Sunday give "0"; if Jan 1 is a Wednesday, the following Monday gives "1", and the
        ' log file becomes Log1.log.
        week_no_str = DateDiff(DateInterval.WeekOfYear, first_day_date, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
    End Sub
    '----------------------------------------------------------------
    'ZAPISANIE PARAMETRU W PLIKU DZIENNEGO LOGU
    '----------------------------------------------------------------
    Public Sub write_to_log()
        ' An extra backslash is inserted here even when log_path_str already ends with one.
        file_name_str = log_path_str & "\" & "Log" & week_no_str & ".log"
        FileOpen(1, file_name_str, OpenMode.Append, OpenAccess.Default, OpenShare.Default)
        Print(1, Format(Now(), "yyyy-MM-dd HH:mm:ss.fff") & " " & write_str & " " & vbCrLf)
        FileClose(1)
    End Sub
    '----------------------------------------------------------------
    'SPRARWDZANIE KODU LICENCJI
    '----------------------------------------------------------------
    Public Sub sprawdz_kod_licencji()
        ' Expects prefix and code to be set first. sn and check_digit are added to and never
        ' cleared here, so they must start empty and zero for a fresh result.
        Select Case prefix
            Case "TRIAL"
                code = Replace(code, "-", "")
                leng = Len(code)
                For x = 1 To leng
                    chr_str = Mid(code, x, 1)
                    ' Each character must be a hex digit, or CInt throws; the dashes were removed
                    ' just above.
                    int = CInt("&H" & chr_str)
                    If int <> 0 Then
                        int = int + 2
                    Else
                        ' A zero digit is replaced by its 1-based position, while any other digit
                        ' is raised by 2, so F becomes 17 and adds two hex characters to sn.
                        int = int + x
                    End If
                    'Add to check digit
                    check_digit = check_digit + int
                    'Convert back to HEX notation and add to serial number
                    chr_str = Hex(int)
                    sn = sn & chr_str
                Next

                'Convert the int check digit to a string with a space in front and append to the serial number
                code = sn & Str(check_digit)
                code = Replace(code, " ", "")

                ' The character codes of the first four characters are added; for "C2519" they are
                ' 67+50+53+49=219, giving 238. Fewer than four characters makes Asc fail on an
                ' empty string.
                For x = 1 To 4
                    chr_str = Mid(code, x, 1)
                    int = Asc(chr_str)
                    check_digit = check_digit + int
                Next x

                check_digit = check_digit + 380
                sn = code & "-" & CStr(check_digit)
                ' With the TRIAL constant the example ends as 238+380=618, so sn is
                ' "TRIALC2519-618".
                sn = "TRIAL" & code & "-" & CStr(check_digit)
            Case "DORLATIA"
                code = Replace(code, "-", "")
                leng = Len(code)
                For x = 1 To leng
                    chr_str = Mid(code, x, 1)
                    int = CInt("&H" & chr_str)
                    If int <> 0 Then
                        int = int + 2
                    Else
                        int = int + x
                    End If
                    'Add to check digit
                    check_digit = check_digit + int
                    'Convert back to HEX notation and add to serial number
                    chr_str = Hex(int)
                    sn = sn & chr_str
                Next

                'Convert the int check digit to a string with a space in front and append to the serial number
                code = sn & Str(check_digit)
                code = Replace(code, " ", "")

                For x = 1 To 4
                    chr_str = Mid(code, x, 1)
                    int = Asc(chr_str)
                    check_digit = check_digit + int
                Next x

                ' Same steps as the TRIAL branch, with only this constant and the prefix
                ' different.
                check_digit = check_digit + 672
                sn = "DORLATIA" & code & "-" & CStr(check_digit)

        End Select
    End Sub
    Public Sub sprawdz_date()
        ' date_check is read as fixed-width digits, year(4), month, day, hour, minute, second (2
        ' each) and milliseconds (3), optionally followed by "$" and a checksum.
        SearchChar = Mid(date_check, 1, 4)
        lic_data = SearchChar & "-"
        SearchChar = Mid(date_check, 5, 2)
        lic_data = lic_data & SearchChar & "-"
        SearchChar = Mid(date_check, 7, 2)
        lic_data = lic_data & SearchChar & " "
        SearchChar = Mid(date_check, 9, 2)
        lic_data = lic_data & SearchChar & ":"
        SearchChar = Mid(date_check, 11, 2)
        lic_data = lic_data & SearchChar & ":"
        SearchChar = Mid(date_check, 13, 2)
        lic_data = lic_data & SearchChar
        temp_date = lic_data & "."
        SearchChar = Mid(date_check, 15, 3)
        temp_date = temp_date & SearchChar

        SearchString = date_check
        SearchChar = "$"
        Mypos = InStr(1, SearchString, SearchChar)
        ' Without a "$" nothing is compared, and date_status keeps whatever value it already had.
        If Mypos > 0 Then
            Mypos = Mypos + 1
            data_check = Mid(date_check, Mypos)

            ' Removing the separators leaves only the digits, so every character must convert with
            ' CInt.
            temp_date = Replace(temp_date, "-", "")
            temp_date = Replace(temp_date, " ", "")
            temp_date = Replace(temp_date, ":", "")
            temp_date = Replace(temp_date, ".", "")

            z = Len(temp_date)
            For y = 1 To z
                SearchChar = Mid(temp_date, y, 1)
                v = CInt(SearchChar)
                ' temp_check is not reset here, so it must be zero beforehand for the sum to
                ' match.
                temp_check = temp_check + v
            Next

            ' Example: for the digits 12345678901234567 the sum is 73, plus 125 gives 198, so a
            ' checksum of "198" after "$" sets date_status to 1.
            temp_check = temp_check + 125
            ' date_check is overwritten with the computed checksum, so the original input text is
            ' no longer held after this call.
            date_check = CStr(temp_check)
            If date_check <> data_check Then
                date_status = 0
            Else
                date_status = 1
            End If

        End If


    End Sub
End Module

' Runs the main window of a card reader station, where two serial ports receive badge numbers:
' COMM is logged as entry and COMM2 as exit. Each complete number, ended by a carriage return, is
' looked up in the Dane table by sprawdz_pracownika. That lookup shows the holder's details and
' photo and sets the shared check flag. The port handler then answers the reader with framed DOOR,
' COK or CNOK replies and, when save is "1", appends a row to Rejestr. Timers remove old log files
' and rewrite service parameters in the registry, and settings such as provider, door, save and
' the port numbers are read from shared variables.
Imports System.Data.OleDb
Imports System.Math

Public Class Form2
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Initial Load"

    ''' <summary>
    ''' At load, hidden Form1 and Licencja instances are built, then counters are reset, the link is
    ''' set up, log removal is switched on when kill_log is "YES", and both ports are opened at the
    ''' same baud rate. A failure on the input port shows a message box, while a failure on the
    ''' output port is ignored.
    ''' </summary>
    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim frm1 As Form1 = New Form1
            frm1.Visible = False
            Dim lic As New Licencja
            lic.Visible = False
        Catch ex As Exception

        End Try
#Region "Start Values"
        file_stat_int = 1
        zmienna_tymczasowa = 0
        timer_al = 0
#End Region

#Region "Link Setup"
        ' The first 19 characters of the label's text become the link, and its link data is the
        ' target that LinkLabel1_LinkClicked opens.
        LinkLabel1.Links.Add(0, 19, "www.zenberio.pl")
#End Region

#Region "Kill_logs"
        If kill_log = "YES" Then
            Kill_logs.Enabled = True
        End If
#End Region


        Try
            Try
                COMM.CommPort = comm_we
                ' The settings string gives the baud rate, no parity, eight data bits and one stop
                ' bit.
                COMM.Settings = baudrate & ",N,8,1"
                ' With RThreshold at 1, OnComm fires for every received character, so the handlers
                ' must buffer partial numbers. InputLen 0 makes Input return the whole receive
                ' buffer.
                COMM.RThreshold = 1
                COMM.RTSEnable = True
                COMM.InputLen = 0
                If COMM.PortOpen = False Then
                    COMM.PortOpen = True
                End If
            Catch ex As Exception
                MsgBox("Niewłaściwy numer portu wejścia.", MsgBoxStyle.Critical, name_str)
            End Try

            Try
                COMM2.CommPort = comm_wy
                COMM2.Settings = baudrate & ",N,8,1"
                COMM2.RThreshold = 1
                COMM2.RTSEnable = True
                COMM2.InputLen = 0
                If COMM2.PortOpen = False Then
                    COMM2.PortOpen = True
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try

        a = 1
    End Sub

#End Region

#Region "TIMER EVENTS"

    ''' <summary>
    ''' Deletes AppLog files whose embedded week number is more than two below the current week. It
    ''' also deletes every other entry in the log folder except Error.log.
    ''' </summary>
    Private Sub Kill_logs_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Kill_logs.Tick
#Region "DECLARATIONS"
        Dim date_txt, STR_LOG, file_date_str As String
        Dim POS_log, POS, week_len_int, file_date_int, date_int As Integer
        Dim date_begin_year As Date
        Dim date_begin_year_str As String
#End Region


#Region "Date Conversion"
        date_txt = Now.Year
        date_begin_year_str = date_txt & "-01-01 00:00:00"
        date_begin_year = date_begin_year_str
        ' Counts weeks since January 1 of the current year. In the first two weeks date_int is
        ' below zero, so no AppLog file qualifies.
        file_date_str = DateDiff(DateInterval.WeekOfYear, date_begin_year, Now)

#End Region
        file_date_int = CInt(file_date_str)
        date_int = file_date_int - 2

        ' Dir with a path returns the first entry. Each later Dir() call without arguments returns
        ' the next one, and an empty string marks the end.
        STR_LOG = Dir(log_path_str, vbDirectory)
        POS = InStr(1, STR_LOG, "AppLog")

        If POS > 0 Then
            POS_log = InStr(1, STR_LOG, ".log")

            ' Example: in "AppLog12.log", ".log" starts at 9, so week_len_int is 2 and Mid from 7
            ' yields "12". In week 20, date_int is 18 and the file is deleted.
            If POS_log > 0 And POS_log >= 8 Then
                week_len_int = POS_log - 7
                file_date_str = Mid(STR_LOG, 7, week_len_int)
                ' Val returns 0 for text that isn't numeric, so such names count as week 0 and are
                ' removed once date_int is above zero.
                file_date_int = Val(file_date_str)

                If file_date_int < date_int Then
                    Try
                        Kill(log_path_str & STR_LOG)
                    Catch ex As Exception
                    End Try
                End If

            Else
            End If

        Else
            ' Entries without "AppLog" are deleted, except Error.log. An empty string means the
            ' folder returned nothing.
            If STR_LOG = "Error.log" Or STR_LOG = "" Then
            Else
                Try
                    Kill(log_path_str & STR_LOG)
                Catch ex As Exception
                End Try
            End If
        End If

        ' The first entry was handled above. The loop fetches each next entry and applies the same
        ' tests, and the final empty result passes through the Error.log or empty check without a
        ' delete.
        Do Until STR_LOG = ""

            STR_LOG = Dir()
            POS = InStr(1, STR_LOG, "AppLog")

            If POS > 0 Then
                POS_log = InStr(1, STR_LOG, ".log")

                If POS_log > 0 And POS_log >= 8 Then
                    week_len_int = POS_log - 7
                    file_date_str = Mid(STR_LOG, 7, week_len_int)
                    file_date_int = Val(file_date_str)

                    If file_date_int < date_int Then
                        Try
                            Kill(log_path_str & STR_LOG)
                        Catch ex As Exception
                        End Try
                    Else
                    End If
                End If
            Else
                If STR_LOG = "Error.log" Or STR_LOG = "" Then
                Else
                    Try
                        Kill(log_path_str & STR_LOG)
                    Catch ex As Exception
                    End Try
                End If
            End If

        Loop

    End Sub

    Private Sub Curr_Time_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Curr_Time.Tick
    End Sub

#End Region

#Region "LABELS"
    ''' <summary>
    ''' Opens the link data with the shell's default handler, and any failure is ignored.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            System.Diagnostics.Process.Start(e.Link.LinkData.ToString)
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "BUTTONS"

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim about_form As About
        about_form = New About
        about_form.Visible = True
    End Sub

#End Region

#Region "FORM CLOSING"

    ''' <summary>
    ''' The closing message is logged before koniec_programu and End, because End stops the process
    ''' and nothing after it runs.
    ''' </summary>
    Private Sub Form2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        write_str = "Application Closed"
        write_to_log()
        koniec_programu()
        End
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        End
    End Sub

#End Region

#Region "Create Service"
    ''' <summary>
    ''' Creates a Parameters subkey under the service key named by reg_name. It stores the startup
    ''' folder as AppDirectory and the startup path plus srv_name as Application. If the service key
    ''' is absent, OpenSubKey returns Nothing and the resulting exception is swallowed.
    ''' </summary>
    Private Sub CreateService_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateService.Tick
        Try
            Dim reg_key As Microsoft.Win32.RegistryKey
            reg_key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\" & reg_name & "\", True)

            reg_key.CreateSubKey("Parameters")
            reg_key.Close()

            reg_key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\" & reg_name & "\Parameters", True)
            reg_key.SetValue("AppDirectory", System.Windows.Forms.Application.StartupPath)
            reg_key.SetValue("Application", System.Windows.Forms.Application.StartupPath & "\" & srv_name)
            reg_key.Close()
        Catch ex As Exception

        End Try

        ' Keeping the timer enabled means the values are written again on every tick.
        CreateService.Enabled = True
    End Sub

#End Region

#Region "Comm ON"

    ''' <summary>
    ''' Handles the entry port by collecting characters until a carriage return completes a badge
    ''' number.
    ''' </summary>
    Private Sub COMM_OnComm(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COMM.OnComm
#Region "Declarations"

        Dim pos As Integer

#End Region

        ' Only a receive event brings characters; any other event adds nothing to the badge.
        dane = ""
        Select Case COMM.CommEvent
            Case MSCommLib.OnCommConstants.comEvReceive
                dane = COMM.Input
        End Select
        dane_rfid = dane_rfid & dane
        ' Example: events bringing "123" and then "45" plus CR leave "12345CR" here. The CR is
        ' found, and stripping CR and LF gives "12345".
        pos = InStr(1, dane_rfid, vbCr)
        If pos > 0 Then
            dane_rfid = Replace(dane_rfid, vbCr, "")
            dane_rfid = Replace(dane_rfid, vbLf, "")
            rfid = dane_rfid
            rfid_check = dane_rfid
            ' check is cleared before the lookup, so a badge with no usable row is answered CNOK.
            check = 0
            sprawdz_pracownika()
            If check = 1 And door = "1" Then
                ' Frames are wrapped in Chr(2) and Chr(3). An accepted badge with door "1"
                ' receives DOOR first and then COK.
                COMM.Output = Chr(2) & "DOOR" & Chr(3)
            End If
            If check = 1 Then
                COMM.Output = Chr(2) & "COK" & Chr(3)
            Else
                COMM.Output = Chr(2) & "CNOK" & Chr(3)
            End If

            If save = "1" Then
                Dim data_status_date As String
                data_status_date = Format(Now, "yyyy-MM-dd HH:mm:ss")
                ' The timestamp goes in as a text literal, and the badge number as the positional
                ' ? parameter. OleDb binds parameters by position, so the parameter name is only a
                ' label.
                Dim SQL As String = "INSERT INTO Rejestr (Data,Numer_przepustki,Status) values ('" & data_status_date & "',?,'" & "Wejscie" & "')"
                Dim p_con As New OleDbConnection(provider)
                Dim p_cmd As New OleDbCommand(SQL, p_con)
                p_cmd.Parameters.AddWithValue("@Numer_przepustki", If(rfid_check, ""))
                Try
                    p_con.Open() : p_cmd.ExecuteNonQuery() : p_con.Close()
                Catch
                    error_sub()
                Finally
                    ' Finally closes again even after success, and closing an already closed
                    ' OleDbConnection raises no error.
                    p_con.Close()
                End Try
            End If
            ' The buffer is emptied only after a full number has been handled, so partial input
            ' carries over between events.
            dane_rfid = ""
        End If
    End Sub

    ''' <summary>
    ''' Uses the same protocol for the exit port, logs the status "Wyjscie", and unlike the entry
    ''' handler leaves rfid unchanged.
    ''' </summary>
    Private Sub COMM2_OnComm(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles COMM2.OnComm
        Dim pos As Integer

        dane2 = ""
        Select Case COMM2.CommEvent
            Case MSCommLib.OnCommConstants.comEvReceive
                dane2 = COMM2.Input

        End Select
        dane_rfid2 = dane_rfid2 & dane2
        pos = InStr(1, dane_rfid2, vbCr)
        If pos > 0 Then
            dane_rfid2 = Replace(dane_rfid2, vbCr, "")
            dane_rfid2 = Replace(dane_rfid2, vbLf, "")
            rfid_check = dane_rfid2
            check = 0
            sprawdz_pracownika()

            If check = 1 And door = "1" Then
                COMM2.Output = Chr(2) & "DOOR" & Chr(3)
            End If

            If check = 1 Then
                COMM2.Output = Chr(2) & "COK" & Chr(3)
            Else
                COMM2.Output = Chr(2) & "CNOK" & Chr(3)
            End If

            If save = "1" Then
                Dim data_status_date As String
                data_status_date = Format(Now, "yyyy-MM-dd HH:mm:ss")
                Dim SQL As String = "INSERT INTO Rejestr (Data,Numer_przepustki,Status) values ('" & data_status_date & "',?,'" & "Wyjscie" & "')"
                Dim p_con As New OleDbConnection(provider)
                Dim p_cmd As New OleDbCommand(SQL, p_con)
                p_cmd.Parameters.AddWithValue("@Numer_przepustki", If(rfid_check, ""))
                Try
                    p_con.Open() : p_cmd.ExecuteNonQuery() : p_con.Close()
                Catch
                    error_sub()
                Finally
                    p_con.Close()
                End Try
            End If
            dane_rfid2 = ""
        End If
    End Sub

#End Region

#Region "KONFIGURACJA"

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim konfig As New Konfiguracja
        konfig.Show()
    End Sub

#End Region

#Region "BAZA_DANYCH"
    ''' <summary>
    ''' Looks up rfid_check, sets check and fills the on-screen fields. Rows with an empty
    ''' imie_i_nazwisko are skipped, and with several rows the last usable one decides. If no row
    ''' matches, the screen stays as it was and check stays at the caller's value.
    ''' </summary>
    Private Sub sprawdz_pracownika()
        Dim SQL As String = "Select * from Dane where numer_przepustki=?"
        Dim p_con As New OleDbConnection(provider)
        Dim p_cmd As New OleDbCommand(SQL, p_con)
        p_cmd.Parameters.AddWithValue("@numer_przepustki", If(rfid_check, ""))
        Dim A_Read As OleDbDataReader
        Dim data_waznosci_d As DateTime
        Dim data_waznosci_int As Integer
        Try

            p_con.Open()
            A_Read = p_cmd.ExecuteReader
            While A_Read.Read

                If CStr(A_Read("imie_i_nazwisko")) = "" Then
                Else
                    imie = A_Read("imie_i_nazwisko")
                    firma = A_Read("firma")
                    data_waznosci = A_Read("data_waznosci")
                    zdjecie = A_Read("zdjecie")

                    Try
                        ' If the photo cannot be loaded, the previous image stays on screen.
                        ' Otherwise the previous one is disposed, which frees its file.
                        Dim poprzednie_zdjecie As Image = Photo.Image
                        Photo.Image = Bitmap.FromFile(zdjecie)
                        If poprzednie_zdjecie IsNot Nothing Then poprzednie_zdjecie.Dispose()
                    Catch ex As Exception

                    End Try

                    TextBox1.Text = rfid_check
                    TextBox2.Text = imie
                    TextBox3.Text = data_waznosci
                    TextBox4.Text = firma

                    ' An expiry of "INFT" grants entry with no date check.
                    If TextBox3.Text = "INFT" Then
                        PictureBox2.BackColor = Color.Lime
                        TextBox9.Text = "WSTĘP WOLNY"
                        TextBox10.Text = "WSTĘP WOLNY"
                        TextBox9.BackColor = Color.Lime
                        TextBox10.BackColor = Color.Lime
                        check = 1
                    Else
                        data_waznosci_d = data_waznosci
                        ' Counts days from now to expiry. An expiry several days ahead gives a
                        ' positive count and is allowed, while one in the past gives zero or less
                        ' and is refused.
                        data_waznosci_int = CInt(DateDiff(DateInterval.Day, Now, data_waznosci_d))

                        If data_waznosci_int > 0 Then
                            PictureBox2.BackColor = Color.Lime
                            TextBox9.Text = "WSTĘP WOLNY"
                            TextBox10.Text = "WSTĘP WOLNY"
                            TextBox9.BackColor = Color.Lime
                            TextBox10.BackColor = Color.Lime
                            check = 1
                        ElseIf data_waznosci_int <= 0 Then
                            PictureBox2.BackColor = Color.Red
                            TextBox9.Text = "WSTĘP WZBRONIONY"
                            TextBox10.Text = "WSTĘP WZBRONIONY"
                            TextBox9.BackColor = Color.Red
                            TextBox10.BackColor = Color.Red
                            check = 0
                        End If
                    End If
                End If
            End While
            A_Read.Close()
            p_con.Close()
        Catch
            ' Any failure, such as the connection, a null field or an expiry that isn't a date,
            ' shows the refusal and sets check to 0, so the port handler answers CNOK.
            error_sub()
            PictureBox2.BackColor = Color.Red
            TextBox9.Text = "WSTĘP WZBRONIONY"
            TextBox10.Text = "WSTĘP WZBRONIONY"
            TextBox9.BackColor = Color.Red
            TextBox10.BackColor = Color.Red
            check = 0
        Finally
            p_con.Close()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Ends the process directly with End.
    ''' </summary>
    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        End
    End Sub
End Class

''' <summary>
''' Shows the settings that Form2 acts on, as pobierz_ini holds them. Zapisz writes each one back
''' to the file and section pobierz_ini reads it from, then reads them all again.
''' </summary>
Public Class Konfiguracja
    Inherits System.Windows.Forms.Form

    ' One row a setting: its label, INI file, section and key. Each TextBox is named by its key.
    Private ReadOnly ustawienia(,) As String = {
        {"Port wejścia", "Config.ini", "Main", "comm_we"},
        {"Port wyjścia", "Config.ini", "Main", "comm_wy"},
        {"Prędkość transmisji", "Config.ini", "Main", "baudrate"},
        {"Usuwanie starych logów", "Config.ini", "Main", "kill_log"},
        {"Baza danych", "Config.ini", "Database", "provider"},
        {"Otwieranie drzwi", "Service.ini", "Main", "door"},
        {"Zapis do rejestru", "Service.ini", "Main", "save"}}

    Friend WithEvents Button1 As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Dim wartosci As String() = {comm_we, comm_wy, baudrate, kill_log, provider, door, save}
        For i As Integer = 0 To wartosci.Length - 1
            Me.Controls.Add(New System.Windows.Forms.Label With {.Text = ustawienia(i, 0),
                .Location = New System.Drawing.Point(16, 19 + 32 * i), .Size = New System.Drawing.Size(160, 20)})
            Me.Controls.Add(New System.Windows.Forms.TextBox With {.Name = ustawienia(i, 3), .Text = wartosci(i),
                .Location = New System.Drawing.Point(184, 16 + 32 * i), .Size = New System.Drawing.Size(360, 20)})
        Next
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button1.Location = New System.Drawing.Point(416, 248)
        Me.Button1.Size = New System.Drawing.Size(128, 24)
        Me.Button1.Text = "Zapisz"
        Me.Controls.Add(Me.Button1)
        Me.ClientSize = New System.Drawing.Size(560, 288)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Konfiguracja"
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        For i As Integer = 0 To ustawienia.GetLength(0) - 1
            SetProfileString(ustawienia(i, 2), ustawienia(i, 3), Me.Controls(ustawienia(i, 3)).Text,
                Application.StartupPath & "\" & ustawienia(i, 1))
        Next
        pobierz_ini()
        ' pobierz_ini reads log_path back without the separator that make_directory gives it.
        make_directory()
        Close()
    End Sub
End Class

''' <summary>
''' Form2 on two virtual reader lines, as the start script joins them: socat makes COM1 and COM2
''' in the output folder with reader ends, and the database is made from schema.sql. The lines
''' serve every test of a class; each test starts its own Form2.
''' </summary>
Public Class Readers
    Implements IDisposable

    Public ReadOnly Folder As String = Application.StartupPath
    Public Form As Form2
    Private ReadOnly lines As New List(Of Process)
    Private ReadOnly ends As New List(Of SerialPort)

    Public Sub New()
        For n As Integer = 1 To 2
            File.Delete(Path.Combine(Folder, "COM" & n))
            File.Delete(Path.Combine(Folder, "reader" & n))
            lines.Add(Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=COM" & n & " pty,raw,echo=0,link=reader" & n) With {
                .WorkingDirectory = Folder, .UseShellExecute = False}))
        Next
        Wait(5, Function() File.Exists(Path.Combine(Folder, "reader1")) And File.Exists(Path.Combine(Folder, "reader2")))
        For n As Integer = 1 To 2
            Dim reader As New SerialPort(Path.Combine(Folder, "reader" & n)) With {.Encoding = Text.Encoding.GetEncoding(28591)}
            reader.Open()
            ends.Add(reader)
        Next
    End Sub

    ''' <summary>
    ''' Writes the settings (more lines for Config.ini's [Main] in settings) and a database holding
    ''' these Dane rows, then starts Form2 as Sub Main does.
    ''' </summary>
    Public Sub Start(ByVal rows As String(,), Optional ByVal save As String = "1", Optional ByVal database As String = "Test.mdb",
                     Optional ByVal settings As String = "")
        If Form IsNot Nothing Then Form.Dispose()
        Dim file As String = Path.Combine(Folder, "Test.mdb")
        IO.File.Delete(file)
        Using connection As New SqliteConnection("Data Source=" & file)
            connection.Open()
            Using schema As New SqliteCommand(IO.File.ReadAllText(Path.Combine(Folder, "schema.sql")), connection)
                schema.ExecuteNonQuery()
            End Using
            For i As Integer = 0 To rows.GetLength(0) - 1
                Using insert As New SqliteCommand("INSERT INTO Dane VALUES (?, ?, 'ACME', ?, '')", connection)
                    For j As Integer = 0 To 2
                        insert.Parameters.Add(New SqliteParameter With {.Value = rows(i, j)})
                    Next
                    insert.ExecuteNonQuery()
                End Using
            Next
        End Using
        IO.File.WriteAllText(Path.Combine(Folder, "Config.ini"), "[Database]" & vbCrLf & "provider=Provider=Microsoft.Jet.OLEDB.4.0;Data Source=.\" & database & vbCrLf &
            "[Main]" & vbCrLf & "comm_we=1" & vbCrLf & "comm_wy=2" & vbCrLf & "baudrate=9600" & vbCrLf & settings)
        IO.File.WriteAllText(Path.Combine(Folder, "Service.ini"), "[Main]" & vbCrLf & "door=1" & vbCrLf & "save=" & save & vbCrLf)
        pobierz_ini()
        get_week_no()
        make_directory()
        Form = New Form2
        Form.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>Writes text on reader line n and gives back what the program answers within the time.</summary>
    Public Function Send(ByVal n As Integer, ByVal text As String, Optional ByVal seconds As Double = 5) As String
        Dim reader As SerialPort = ends(n - 1)
        reader.Write(text)
        Dim reply As String = ""
        Wait(seconds, Function()
                          If reader.BytesToRead > 0 Then reply &= reader.ReadExisting()
                          Return reply.EndsWith("OK" & Chr(3))
                      End Function)
        Return reply
    End Function

    ''' <summary>Runs the program's events until done gives True or the time is up.</summary>
    Public Sub Wait(ByVal seconds As Double, ByVal done As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(seconds)
        While Not done() And Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Public Function Register() As String
        Dim rows As New List(Of String)
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(Folder, "Test.mdb"))
            connection.Open()
            Using query As New SqliteCommand("SELECT Numer_przepustki, Status FROM Rejestr", connection)
                Using reader As SqliteDataReader = query.ExecuteReader()
                    While reader.Read()
                        rows.Add(reader.GetString(0) & " " & reader.GetString(1))
                    End While
                End Using
            End Using
        End Using
        Return String.Join(", ", rows)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Form IsNot Nothing Then Form.Dispose()
        For Each reader As SerialPort In ends
            reader.Dispose()
        Next
        For Each line As Process In lines
            line.Kill()
            line.WaitForExit()
        Next
    End Sub
End Class

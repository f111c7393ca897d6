Public Class ReadersTests
    Implements IClassFixture(Of Readers)

    ''' <summary>
    ''' Every reply is framed by STX (2) and ETX (3), so an accepted badge gives STX DOOR ETX STX
    ''' COK ETX.
    ''' </summary>
    Private Const Stx As Char = Chr(2), Etx As Char = Chr(3)
    Private ReadOnly readers As Readers

    Public Sub New(ByVal readers As Readers)
        Me.readers = readers
    End Sub

    <Fact>
    Public Sub EntryLetsAKnownBadgeInAndRegistersWejscie()
        readers.Start({{"1001", "Jan Kowalski", "2099-12-31"}})
        Assert.Equal(Stx & "DOOR" & Etx & Stx & "COK" & Etx, readers.Send(1, "1001" & vbCr))
        Assert.Equal({"1001", "Jan Kowalski", "2099-12-31", "ACME", "WSTĘP WOLNY"},
            {readers.Form.TextBox1.Text, readers.Form.TextBox2.Text, readers.Form.TextBox3.Text, readers.Form.TextBox4.Text, readers.Form.TextBox9.Text})
        Assert.Equal("1001 Wejscie", readers.Register())
    End Sub

    <Fact>
    Public Sub ExitLetsAKnownBadgeOutAndRegistersWyjscie()
        readers.Start({{"1001", "Jan Kowalski", "2099-12-31"}})
        Assert.Equal(Stx & "DOOR" & Etx & Stx & "COK" & Etx, readers.Send(2, "1001" & vbCr))
        Assert.Equal("Jan Kowalski", readers.Form.TextBox2.Text)
        Assert.Equal("1001 Wyjscie", readers.Register())
    End Sub

    <Fact>
    Public Sub VerdictFollowsTheBadgeAndThePass()
        readers.Start({{"1002", "Anna Nowak", "2020-01-01"}, {"1003", "Piotr Wiśniewski", "INFT"}})

        ' An unknown badge is refused and leaves the name box empty.
        Assert.Equal(Stx & "CNOK" & Etx, readers.Send(1, "9999" & vbCr))
        Assert.Equal("", readers.Form.TextBox2.Text)

        ' The pass date 2020-01-01 has passed, so the badge is refused and the verdict box says
        ' WSTĘP WZBRONIONY.
        Assert.Equal(Stx & "CNOK" & Etx, readers.Send(1, "1002" & vbCr))
        Assert.Equal("WSTĘP WZBRONIONY", readers.Form.TextBox9.Text)

        ' A pass column of INFT is let in.
        Assert.Equal(Stx & "DOOR" & Etx & Stx & "COK" & Etx, readers.Send(1, "1003" & vbCr))
        Assert.Equal("WSTĘP WOLNY", readers.Form.TextBox9.Text)
    End Sub

    <Fact>
    Public Sub BadgeSplitOverTwoWritesIsHandledOnceAfterCr()
        readers.Start({{"1001", "Jan Kowalski", "2099-12-31"}})
        ' With no CR yet, the program must send nothing, so Send comes back empty after its
        ' one-second wait; the next piece must be joined to this one to make 1001.
        Assert.Equal("", readers.Send(1, "10", 1))
        Assert.Equal(Stx & "DOOR" & Etx & Stx & "COK" & Etx, readers.Send(1, "01" & vbCr))
        Assert.Equal("1001 Wejscie", readers.Register())
    End Sub

    ' A line event (here comEvCD, carrier detect changed) raises OnComm with no new characters.
    <Theory>
    <InlineData(1, "1001 Wejscie")>
    <InlineData(2, "1001 Wyjscie")>
    Public Sub LineEventBetweenPiecesAddsNothingToTheBadge(ByVal n As Integer, ByVal registered As String)
        readers.Start({{"1001", "Jan Kowalski", "2099-12-31"}})
        Assert.Equal("", readers.Send(n, "10", 1))
        Dim comm As AxMSCommLib.AxMSComm = If(n = 1, readers.Form.COMM, readers.Form.COMM2)
        ' 5 is not comEvReceive (2), so a handler that reads input only on receive should ignore
        ' this event.
        comm.CommEvent = 5
        ' VB keeps an event's handlers in a private field named after the event plus Event, so
        ' reading that field lets the test call Form2's handler with no characters waiting.
        Dim onComm = GetType(AxMSCommLib.AxMSComm).GetField("OnCommEvent", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        CType(onComm.GetValue(comm), EventHandler).Invoke(comm, EventArgs.Empty)
        Assert.Equal(Stx & "DOOR" & Etx & Stx & "COK" & Etx, readers.Send(n, "01" & vbCr))
        Assert.Equal(registered, readers.Register())
    End Sub

    <Fact>
    Public Sub SaveZeroRegistersNothing()
        ' With save=0 in Service.ini the door still opens, but no row may reach Rejestr.
        readers.Start({{"1001", "Jan Kowalski", "2099-12-31"}}, save:="0")
        Assert.Equal(Stx & "DOOR" & Etx & Stx & "COK" & Etx, readers.Send(1, "1001" & vbCr))
        Assert.Equal("", readers.Register())
    End Sub

    <Fact>
    Public Sub DatabaseThatCannotBeOpenedRefusesAndLogsTheError()
        readers.Start({{"1001", "Jan Kowalski", "2099-12-31"}}, database:="Brak.mdb")
        Dim errors As String = Path.Combine(readers.Folder, "Log", "Error.log")
        ' Any earlier Error.log is removed, so the later check sees only what this badge wrote.
        If File.Exists(errors) Then File.Delete(errors)
        Assert.Equal(Stx & "CNOK" & Etx, readers.Send(1, "1001" & vbCr))
        Assert.NotEmpty(File.ReadAllText(errors))
    End Sub

End Class

Public Class ReadersTests
    Implements IClassFixture(Of Readers)

    Private Const Stx As Char = Chr(2), Etx As Char = Chr(3)
    Private ReadOnly door As Readers

    Public Sub New(ByVal door As Readers)
        Me.door = door
    End Sub

    <Fact>
    Public Sub EntryLetsAKnownBadgeInAndRegistersWejscie()
        door.Start({{"1001", "Jan Kowalski", "2099-12-31"}})
        Assert.Equal(Stx & "DOOR" & Etx & Stx & "COK" & Etx, door.Send(1, "1001" & vbCr))
        Assert.Equal({"1001", "Jan Kowalski", "2099-12-31", "ACME", "WSTĘP WOLNY"},
            {door.Form.TextBox1.Text, door.Form.TextBox2.Text, door.Form.TextBox3.Text, door.Form.TextBox4.Text, door.Form.TextBox9.Text})
        Assert.Equal("1001 Wejscie", door.Register())
    End Sub

    <Fact>
    Public Sub ExitLetsAKnownBadgeOutAndRegistersWyjscie()
        door.Start({{"1001", "Jan Kowalski", "2099-12-31"}})
        Assert.Equal(Stx & "DOOR" & Etx & Stx & "COK" & Etx, door.Send(2, "1001" & vbCr))
        Assert.Equal("Jan Kowalski", door.Form.TextBox2.Text)
        Assert.Equal("1001 Wyjscie", door.Register())
    End Sub

    <Fact>
    Public Sub VerdictFollowsTheBadgeAndThePass()
        door.Start({{"1002", "Anna Nowak", "2020-01-01"}, {"1003", "Piotr Wiśniewski", "INFT"}})

        Assert.Equal(Stx & "CNOK" & Etx, door.Send(1, "9999" & vbCr))
        Assert.Equal("", door.Form.TextBox2.Text)

        Assert.Equal(Stx & "CNOK" & Etx, door.Send(1, "1002" & vbCr))
        Assert.Equal("WSTĘP WZBRONIONY", door.Form.TextBox9.Text)

        Assert.Equal(Stx & "DOOR" & Etx & Stx & "COK" & Etx, door.Send(1, "1003" & vbCr))
        Assert.Equal("WSTĘP WOLNY", door.Form.TextBox9.Text)
    End Sub

    <Fact>
    Public Sub BadgeSplitOverTwoWritesIsHandledOnceAfterCr()
        door.Start({{"1001", "Jan Kowalski", "2099-12-31"}})
        Assert.Equal("", door.Send(1, "10", 1))
        Assert.Equal(Stx & "DOOR" & Etx & Stx & "COK" & Etx, door.Send(1, "01" & vbCr))
        Assert.Equal("1001 Wejscie", door.Register())
    End Sub

    <Fact>
    Public Sub SaveZeroRegistersNothing()
        door.Start({{"1001", "Jan Kowalski", "2099-12-31"}}, save:="0")
        Assert.Equal(Stx & "DOOR" & Etx & Stx & "COK" & Etx, door.Send(1, "1001" & vbCr))
        Assert.Equal("", door.Register())
    End Sub

    <Fact>
    Public Sub DatabaseThatCannotBeOpenedRefusesAndLogsTheError()
        door.Start({{"1001", "Jan Kowalski", "2099-12-31"}}, database:="Brak.mdb")
        Dim errors As String = Path.Combine(door.Folder, "Log", "Error.log")
        If File.Exists(errors) Then File.Delete(errors)
        Assert.Equal(Stx & "CNOK" & Etx, door.Send(1, "1001" & vbCr))
        Assert.NotEmpty(File.ReadAllText(errors))
    End Sub

End Class

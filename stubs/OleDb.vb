' Stand-in for System.Data.OleDb (OLE DB with Jet), which Mono does not have. It hands the
' program's SQL, unchanged, to SQLite through Mono.Data.Sqlite. The database file is the Data
' Source of the connection string; parameters bind by position, as OLE DB binds them.

Namespace System.Data.OleDb

    Public Class OleDbConnection
        Friend ReadOnly Sqlite As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Dim settings As New Common.DbConnectionStringBuilder With {.ConnectionString = connectionString}
            Dim source As Object = ""
            settings.TryGetValue("Data Source", source)
            ' Jet does not create a missing database file, and neither does this.
            Sqlite = New SqliteConnection(New SqliteConnectionStringBuilder With {
                .DataSource = CStr(source).Replace("\"c, "/"c), .FailIfMissing = True}.ConnectionString)
        End Sub

        Public Sub Open()
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly command As SqliteCommand
        Public ReadOnly Parameters As OleDbParameterCollection

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            command = New SqliteCommand(sql, connection.Sqlite)
            Parameters = New OleDbParameterCollection(command.Parameters)
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(command.ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return command.ExecuteNonQuery()
        End Function
    End Class

    Public Class OleDbParameterCollection
        Private ReadOnly parameters As SqliteParameterCollection

        Friend Sub New(ByVal parameters As SqliteParameterCollection)
            Me.parameters = parameters
        End Sub

        ' The name is not used: a "?" in the SQL takes the parameters in the order they are added.
        Public Sub AddWithValue(ByVal name As String, ByVal value As Object)
            parameters.Add(New SqliteParameter With {.Value = value})
        End Sub
    End Class

    Public Class OleDbDataReader
        Private ReadOnly reader As SqliteDataReader

        Friend Sub New(ByVal reader As SqliteDataReader)
            Me.reader = reader
        End Sub

        Public Function Read() As Boolean
            Return reader.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return reader(name)
            End Get
        End Property

        Public Sub Close()
            reader.Close()
        End Sub
    End Class

End Namespace

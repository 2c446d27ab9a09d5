' Stand-in plumbing, not the real providers: shared by OleDb.vb (for the ACE OLE DB provider) and
' SqlServerCe.vb (for SQL Server Compact). The file named by "Data Source=" is opened as a SQLite
' database through Mono.Data.Sqlite; a file that does not exist, or none named, is an error at Open,
' not a new database.
' The other keys of the connection string (Provider, Password, Encrypt Database, File Mode,
' Persist Security Info) are accepted and ignored: nothing is encrypted.

Friend Class LigacaoSqlite

    Friend Ligacao As Mono.Data.Sqlite.SqliteConnection

    Sub New(ConnectionString As String)
        Dim chaves As New Common.DbConnectionStringBuilder
        chaves.ConnectionString = ConnectionString
        Dim sqlite As New Mono.Data.Sqlite.SqliteConnectionStringBuilder
        If chaves.ContainsKey("Data Source") AndAlso CStr(chaves("Data Source")) <> "" Then sqlite.DataSource = CStr(chaves("Data Source"))
        sqlite.FailIfMissing = True
        Ligacao = New Mono.Data.Sqlite.SqliteConnection(sqlite.ConnectionString)
    End Sub

    Public Sub Open()
        Ligacao.Open()
    End Sub
    Public Sub Close()
        Ligacao.Close()
    End Sub

End Class

Friend Class ComandoSqlite

    Friend Comando As Mono.Data.Sqlite.SqliteCommand

    Sub New(Query As String, Ligacao As LigacaoSqlite)
        Comando = New Mono.Data.Sqlite.SqliteCommand(Query, Ligacao.Ligacao)
    End Sub

End Class

Friend Class AdaptadorSqlite

    Private Adaptador As Mono.Data.Sqlite.SqliteDataAdapter

    Sub New(Comando As ComandoSqlite)
        Adaptador = New Mono.Data.Sqlite.SqliteDataAdapter(Comando.Comando)
    End Sub

    Public Function Fill(Tabela As DataTable) As Integer
        Return Adaptador.Fill(Tabela)
    End Function

End Class

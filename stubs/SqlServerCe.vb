' Stand-in for SQL Server Compact (System.Data.SqlServerCe), which is native Windows code: the
' database file it opens is a SQLite database, and it does not encrypt (see Sqlite.vb). Only what
' SQLCMotor calls; parameters are bound by name (@nome in the query).
Namespace Global.System.Data.SqlServerCe

    Friend Class SqlCeConnection
        Inherits DataGate.LigacaoSqlite
        Sub New(ConnectionString As String)
            MyBase.New(ConnectionString)
        End Sub
        Public ReadOnly Property State As ConnectionState
            Get
                Return Ligacao.State
            End Get
        End Property
    End Class

    Friend Class SqlCeCommand
        Inherits DataGate.ComandoSqlite
        Sub New(Query As String, Ligacao As SqlCeConnection)
            MyBase.New(Query, Ligacao)
        End Sub
        Public ReadOnly Property Parameters As SqlCeParameterCollection
            Get
                Return New SqlCeParameterCollection(Comando)
            End Get
        End Property
    End Class

    Friend Class SqlCeParameterCollection
        Private Comando As Mono.Data.Sqlite.SqliteCommand
        Sub New(Comando As Mono.Data.Sqlite.SqliteCommand)
            Me.Comando = Comando
        End Sub
        Public Sub Add(Parametro As SqlCeParameter)
            Comando.Parameters.Add(New Mono.Data.Sqlite.SqliteParameter(Parametro.Nome, Parametro.Valor))
        End Sub
    End Class

    Friend Class SqlCeParameter
        Friend Nome As String
        Friend Valor As Object
        Sub New(Nome As String, Valor As Object)
            Me.Nome = Nome
            Me.Valor = Valor
        End Sub
    End Class

    Friend Class SqlCeDataAdapter
        Inherits DataGate.AdaptadorSqlite
        Sub New(Comando As SqlCeCommand)
            MyBase.New(Comando)
        End Sub
    End Class

End Namespace

' Stand-in for the ACE OLE DB provider (System.Data.OleDb), which runs on Windows only: the
' "Access" file it opens is a SQLite database (see Sqlite.vb). Only what ACCESSMotor calls.
Namespace Global.System.Data.OleDb

    Friend Class OleDbConnection
        Inherits DataGate.LigacaoSqlite
        Sub New(ConnectionString As String)
            MyBase.New(ConnectionString)
        End Sub
    End Class

    Friend Class OleDbCommand
        Inherits DataGate.ComandoSqlite
        Sub New(Query As String, Ligacao As OleDbConnection)
            MyBase.New(Query, Ligacao)
        End Sub
    End Class

    Friend Class OleDbDataAdapter
        Inherits DataGate.AdaptadorSqlite
        Sub New(Comando As OleDbCommand)
            MyBase.New(Comando)
        End Sub
    End Class

End Namespace

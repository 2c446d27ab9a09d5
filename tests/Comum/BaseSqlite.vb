' O DataGate guarda o seu estado em módulos (Prefs, L, ER): os testes não correm em paralelo.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Ficheiros SQLite para os testes, que os stand-ins do Access e do SQL Compact abrem.
''' </summary>
Public Module BaseSqlite

    Public Const Produtos As String = "CREATE TABLE produtos (id INTEGER, nome TEXT, categoria TEXT, preco REAL); " &
                                      "INSERT INTO produtos VALUES (1, 'caneta', 'a', 1.5), (2, 'lapis', 'b', 0.75), (3, 'borracha', 'b', NULL);"

    'cria um ficheiro novo com a tabela produtos e devolve o seu caminho
    Public Function Criar() As String
        Dim ficheiro As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName() & ".db")
        Using ligacao As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & ficheiro)
            ligacao.Open()
            Using comando As New Mono.Data.Sqlite.SqliteCommand(Produtos, ligacao)
                comando.ExecuteNonQuery()
            End Using
        End Using
        Return ficheiro
    End Function

End Module

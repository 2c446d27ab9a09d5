''' <summary>
''' Runs the same manager against a real SQL Server from the ServidorSql class fixture, which xUnit
''' shares across the tests of this class, through a connection named "Servidor" on the master
''' database with the fixture's user, password and data source. QueriesParametrosEProcedimentos
''' creates the products table from BaseSqlite.Produtos and checks that id comes back as Long and
''' preco as Double. It then checks a parameterised filter and a stored procedure called through
''' TipoQuery.StoredProcedure. PasswordErradaEQueryErrada shows that a wrong password makes Testar
''' fail and logs the login error. It also shows that with LancarExcepcoesAosErrosDaDB set, a bad
''' query throws with the connection name as message, and the ErroPersonalizado template, with
''' %%msg%% and %%ligacao%% filled in, is the inner message.
''' </summary>
Public Class SqlServerTestes
    Inherits TesteComGestor
    Implements IClassFixture(Of ServidorSql)

    Private Servidor As ServidorSql

    Sub New(Servidor As ServidorSql)
        Me.Servidor = Servidor
        Gestor.AdicionarLigacao(GestorLigacoes.LigTipo.MSSQL, "Servidor")
        Gestor.Configurar("Servidor", ServidorSql.Utilizador, ServidorSql.Password, Servidor.DataSource, "master")
    End Sub

    <Fact>
    Public Sub QueriesParametrosEProcedimentos()
        Assert.True(Gestor.Testar("Servidor"))
        Gestor.Executar("Servidor", BaseSqlite.Produtos)
        Dim todas = Gestor.Executar("Servidor", "SELECT id, nome, preco FROM produtos ORDER BY id")
        Assert.Equal(3, todas.Rows.Count)
        Assert.Equal(2L, todas.Rows(1)("id"))
        Assert.Equal("lapis", todas.Rows(1)("nome"))
        Assert.Equal(0.75, todas.Rows(1)("preco"))

        Gestor.AdicionarParametro("Servidor", "@categoria", "b")
        Assert.Equal(2, Gestor.Executar("Servidor", "SELECT nome FROM produtos WHERE categoria = @categoria").Rows.Count)

        Gestor.Executar("Servidor", "CREATE PROCEDURE produto @id int AS SELECT nome FROM produtos WHERE id = @id")
        Gestor.AdicionarParametro("Servidor", "@id", 3)
        Dim proc = Gestor.Executar("Servidor", "produto", GestorLigacoes.TipoQuery.StoredProcedure, 15)
        Assert.Equal("borracha", proc.Rows.Cast(Of DataRow).Single()("nome"))
        Assert.Empty(ErrosDB)
    End Sub

    <Fact>
    Public Sub PasswordErradaEQueryErrada()
        Gestor.Configurar("Servidor", ServidorSql.Utilizador, "errada", Servidor.DataSource, "master")
        Assert.False(Gestor.Testar("Servidor"))
        Assert.Contains("Login failed", ErrosDB.Single())

        Gestor.Configurar("Servidor", ServidorSql.Utilizador, ServidorSql.Password, Servidor.DataSource, "master")
        Gestor.ErroPersonalizado = "%%msg%% @ %%ligacao%%"
        Gestor.LancarExcepcoesAosErrosDaDB = True
        Dim ex = Assert.Throws(Of Exception)(Function() Gestor.Executar("Servidor", "SELECT * FROM nada", GestorLigacoes.TipoQuery.Texto, 15))
        Assert.Equal("Servidor", ex.Message)
        Assert.Contains("nada", ex.InnerException.Message)
        Assert.EndsWith(" @ Servidor", ex.InnerException.Message)
    End Sub

End Class

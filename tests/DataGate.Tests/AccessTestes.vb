''' <summary>
''' Each test starts with a fresh Gestor holding one Access connection, "Loja", pointed at a new
''' three-product SQLite file. The tests check queries and Testar (including a missing file), how a
''' failing query is reported as an event or thrown as an exception, and that this engine refuses
''' parameters.
''' </summary>
Public Class AccessTestes
    Inherits TesteComGestor

    Sub New()
        Gestor.AdicionarLigacao(GestorLigacoes.LigTipo.MSACCESS, "Loja")
        Gestor.Configurar("Loja", BaseSqlite.Criar())
    End Sub

    <Fact>
    Public Sub ExecutarETestar()
        Assert.True(Gestor.Testar("loja"))
        Dim tabela = Gestor.Executar("Loja", "SELECT nome, preco FROM produtos ORDER BY id")
        Assert.Equal(3, tabela.Rows.Count)
        Assert.Equal("lapis", tabela.Rows(1)("nome"))

        Gestor.Configurar("Loja", IO.Path.Combine(IO.Path.GetTempPath(), "nao-existe.accdb"))
        Assert.False(Gestor.Testar("Loja"))
        Assert.Single(ErrosDB)
    End Sub

    <Fact>
    Public Sub QueryErradaLevantaErroDBOuExcepcao()
        ' The handler appends " | Loja" to the formatted text, so the recorded error ends " @ Loja
        ' | Loja".
        Gestor.ErroPersonalizado = "%%msg%% @ %%ligacao%%"
        Assert.Equal(0, Gestor.Executar("Loja", "SELECT * FROM nada").Rows.Count)
        Assert.Contains("nada", ErrosDB.Single())
        Assert.EndsWith(" @ Loja | Loja", ErrosDB.Single())

        Gestor.LancarExcepcoesAosErrosDaDB = True
        Dim ex = Assert.Throws(Of Exception)(Function() Gestor.Executar("Loja", "SELECT * FROM nada"))
        Assert.Equal("Loja", ex.Message)
        Assert.EndsWith(" @ Loja", ex.InnerException.Message)
    End Sub

    <Fact>
    Public Sub ParametrosRecusados()
        Gestor.AdicionarParametro("Loja", "@id", 1)
        Assert.Equal({"Este motor de BD não suporta parâmetros"}, ErrosGestor)
    End Sub

End Class

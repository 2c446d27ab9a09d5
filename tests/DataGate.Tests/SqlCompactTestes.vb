''' <summary>
''' Exercises the connection manager against an SQL Compact connection named "Compacta", set up in
''' the constructor with the database file from BaseSqlite.Criar and a password. The tests pin down
''' that a parameter added with AdicionarParametro serves only the next Executar call, that adding
''' the same name twice keeps the first value and logs "Parâmetro existente" in ErrosGestor, and
''' that a failing query returns an empty table while logging one ErrosDB entry ending with the
''' connection name.
''' </summary>
Public Class SqlCompactTestes
    Inherits TesteComGestor

    Private Const PorCategoria As String = "SELECT nome FROM produtos WHERE categoria = @categoria ORDER BY id"

    Sub New()
        Gestor.AdicionarLigacao(GestorLigacoes.LigTipo.MSSQLC, "Compacta")
        Gestor.Configurar("Compacta", BaseSqlite.Criar(), "segredo")
    End Sub

    <Fact>
    Public Sub ParametroFiltraAsLinhasSoNessaChamada()
        Assert.True(Gestor.Testar("Compacta"))
        Gestor.AdicionarParametro("Compacta", "@categoria", "b")
        Dim tabela = Gestor.Executar("Compacta", PorCategoria)
        Assert.Equal({"lapis", "borracha"}, tabela.Rows.Cast(Of DataRow).Select(Function(r) r("nome")))
        Assert.Empty(ErrosDB)

        'o parâmetro já não existe: a query fica sem o seu valor
        Assert.Equal(0, Gestor.Executar("Compacta", PorCategoria).Rows.Count)
        Assert.Single(ErrosDB)

        Gestor.Configurar("Compacta", IO.Path.Combine(IO.Path.GetTempPath(), "nao-existe.sdf"), "")
        Assert.False(Gestor.Testar("Compacta"))
    End Sub

    <Fact>
    Public Sub ParametroRepetidoEQueryErrada()
        Gestor.AdicionarParametro("Compacta", "@categoria", "a")
        Gestor.AdicionarParametro("Compacta", "@categoria", "b")
        Assert.Equal({"Parâmetro existente"}, ErrosGestor)
        Assert.Equal("caneta", Gestor.Executar("Compacta", PorCategoria).Rows.Cast(Of DataRow).Single()("nome"))
        Assert.Empty(ErrosDB)

        Assert.Equal(0, Gestor.Executar("Compacta", "SELEC nome FROM produtos").Rows.Count)
        Assert.EndsWith(" | Compacta", ErrosDB.Single())
    End Sub

End Class

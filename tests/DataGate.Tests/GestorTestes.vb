''' <summary>
''' Cada teste começa com um GestorLigacoes novo, as preferências de origem e as listas dos erros
''' que ele levanta (ErroDB guarda "mensagem | ligação").
''' </summary>
Public MustInherit Class TesteComGestor

    Protected Gestor As New GestorLigacoes
    Protected ErrosGestor As New List(Of String)
    Protected ErrosDB As New List(Of String)

    ''' <summary>
    ''' Every preference is set here because GestorLigacoes keeps its state in modules shared by all
    ''' instances. Without this, a value changed by an earlier test would carry over.
    ''' </summary>
    Sub New()
        Gestor.ManterLog = True
        Gestor.ErrosParaLog = True
        Gestor.ErroPersonalizado = ""
        Gestor.LancarExcepcoesDoGestor = False
        Gestor.LancarExcepcoesAosErrosDaDB = False
        AddHandler Gestor.ErroGestor, Sub(Mensagem) ErrosGestor.Add(Mensagem)
        AddHandler Gestor.ErroDB, Sub(Mensagem, NomeLigacao) ErrosDB.Add(Mensagem & " | " & NomeLigacao)
    End Sub

End Class

Public Class GestorTestes
    Inherits TesteComGestor

    <Fact>
    Public Sub NomesSemCaixaRepetidosRecusadosERemocao()
        Assert.True(Gestor.AdicionarLigacao(GestorLigacoes.LigTipo.MSSQL, "Vendas"))
        Assert.False(Gestor.AdicionarLigacao(GestorLigacoes.LigTipo.MSACCESS, "VENDAS"))
        Assert.Equal({"Ligação já existe"}, ErrosGestor)
        Assert.Equal("SQL200X", Gestor.TipoDaLigacao("vendas"))

        Gestor.AdicionarLigacao(GestorLigacoes.LigTipo.MSSQLC, "Compacta")
        Assert.Equal("SQLCOMPACT", Gestor.TipoDaLigacao("Compacta"))
        Assert.True(Gestor.RemoverLigacao("vEnDaS"))
        Assert.Equal("", Gestor.TipoDaLigacao("Vendas"))
        Assert.False(Gestor.RemoverLigacao("Vendas"))
        ' The second error comes from TipoDaLigacao on the removed name, which also returns "".
        ' The third comes from removing it again.
        Assert.Equal({"Ligação já existe", "Ligação inexistente", "Ligação inexistente"}, ErrosGestor)
    End Sub

    <Fact>
    Public Sub LigacaoInexistenteLevantaErroGestorOuExcepcao()
        Assert.False(Gestor.Testar("nenhuma"))
        Assert.Equal({"Ligação inexistente"}, ErrosGestor)

        Gestor.ErroPersonalizado = "Falha: %%msg%% (%%ligacao%%)"
        Gestor.LancarExcepcoesDoGestor = True
        Dim ex = Assert.Throws(Of Exception)(Function() Gestor.Executar("nenhuma", "SELECT 1"))
        ' For a Gestor error, the exception message and the %%ligacao%% placeholder both give "Não
        ' fornecido", not the name that was asked for.
        Assert.Equal("Não fornecido", ex.Message)
        Assert.Equal("Falha: Ligação inexistente (Não fornecido)", ex.InnerException.Message)
        ' Only the first call raised ErroGestor. Once LancarExcepcoesDoGestor is set, the error is
        ' thrown instead of raised.
        Assert.Single(ErrosGestor)

        Gestor.ErroPersonalizado = Nothing
        ex = Assert.Throws(Of Exception)(Function() Gestor.Executar("nenhuma", "SELECT 1"))
        ' With no template, the inner message is the bare error text.
        Assert.Equal("Ligação inexistente", ex.InnerException.Message)
    End Sub

    <Fact>
    Public Sub LigacaoPorConfigurarLevantaErroDB()
        Gestor.AdicionarLigacao(GestorLigacoes.LigTipo.MSACCESS, "Loja")
        Gestor.AdicionarLigacao(GestorLigacoes.LigTipo.MSSQLC, "Compacta")
        Assert.False(Gestor.Testar("Loja"))
        Assert.False(Gestor.Testar("Compacta"))
        Assert.Equal(0, Gestor.Executar("Compacta", "SELECT 1").Rows.Count)
        ' A connection that was added but never configured fails as a DB error, not a Gestor
        ' error. Executar then returns an empty table, so the three errors name Loja once and
        ' Compacta twice.
        Assert.Equal({"Loja", "Compacta", "Compacta"}, ErrosDB.Select(Function(e) e.Split("|"c).Last().Trim()))
    End Sub

    <Fact>
    Public Sub RegrasDoLog()
        Gestor.LimparLog()
        ' After clearing, the log holds only the entry recording that clear.
        Assert.Contains("Entradas do log limpas", Gestor.DevolverUltimasEntradasDoLog().Single())

        Gestor.AdicionarLigacao(GestorLigacoes.LigTipo.MSACCESS, "primeira")
        Gestor.AdicionarLigacao(GestorLigacoes.LigTipo.MSSQL, "segunda")
        Dim ultimas = Gestor.DevolverUltimasEntradasDoLog(2)
        Assert.Equal(2, ultimas.Count)
        ' Entries come back newest first, so the later "segunda" connection is at index 0.
        Assert.Contains("SQL200X", ultimas(0))
        Assert.Contains("ACCESS", ultimas(1))

        Gestor.ManterLog = False
        Gestor.AdicionarLigacao(GestorLigacoes.LigTipo.MSSQLC, "terceira")
        ' With ManterLog off, adding "terceira" writes nothing, so the count stays at 3: the clear
        ' entry and the two additions.
        Assert.Equal(3, Gestor.DevolverUltimasEntradasDoLog().Count)
    End Sub

End Class

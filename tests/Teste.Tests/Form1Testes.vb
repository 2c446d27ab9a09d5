''' <summary>
''' Form1 como o utilizador o usa: os botões e as caixas de cada painel. Só os caminhos de sucesso,
''' porque um erro abre uma MsgBox.
''' </summary>
Public Class Form1Testes
    Implements IClassFixture(Of ServidorSql)
    Implements IDisposable

    Private Servidor As ServidorSql
    ''' <summary>
    ''' xUnit makes a new instance per test, so each test gets a fresh Form1, shown in the
    ''' constructor and disposed in Dispose.
    ''' </summary>
    Private Janela As New Global.Teste.Form1

    Sub New(Servidor As ServidorSql)
        Me.Servidor = Servidor
        Janela.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Janela.Dispose()
    End Sub

    ''' <summary>
    ''' Searches nested controls, so names inside panels are found; a missing name throws at (0)
    ''' instead of returning Nothing.
    ''' </summary>
    Private Function Controlo(Of T As Control)(Nome As String) As T
        Return CType(Janela.Controls.Find(Nome, True)(0), T)
    End Function
    Private Sub Escreve(Caixa As String, Texto As String)
        Controlo(Of TextBox)(Caixa).Text = Texto
    End Sub
    Private Sub Clica(Botao As String)
        Controlo(Of Button)(Botao).PerformClick()
    End Sub
    ''' <summary>
    ''' Leaves out the grid's blank new-row placeholder, so only rows from the query are counted.
    ''' </summary>
    Private Function Linhas(Grelha As String) As Integer
        Return Controlo(Of DataGridView)(Grelha).Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
    End Function

    <Fact>
    Public Sub ArrancaComTresLigacoesEMostraUmPainelDeCadaVez()
        Dim log = Controlo(Of ListBox)("LOG").Items.Cast(Of String).ToList
        ' Matched as a substring, so extra text around the message still passes.
        For Each entrada In {"Nova ligação ACCESS adicionada.", "Nova ligação SQL200X adicionada.", "Nova ligação SQL Compact adicionada."}
            Assert.Contains(log, Function(e) e.Contains(entrada))
        Next

        Dim paineis = {"PainelSQL", "PainelAccess", "PainelSQLCE"}
        ' Button1 to Button3 map in order to the panels: with i = 1, Button2 must leave only
        ' PainelAccess visible.
        For i As Integer = 0 To 2
            Clica("Button" & (i + 1))
            For Each painel In paineis
                Assert.Equal(painel = paineis(i), Controlo(Of Panel)(painel).Visible)
            Next
        Next
    End Sub

    <Fact>
    Public Sub PainelAccessMostraAsLinhas()
        Clica("Button2")
        Escreve("ACCESSDS", BaseSqlite.Criar())
        Clica("AccessConfigura")
        Escreve("ACCEESSQuery", "SELECT * FROM produtos")
        Clica("AccessExec")
        Assert.Equal(3, Linhas("AccessDGV"))
    End Sub

    <Fact>
    Public Sub PainelSQLCompactMostraAsLinhas()
        Clica("Button3")
        Escreve("SQLCDS", BaseSqlite.Criar())
        Clica("SQLCEConfigura")
        ' Category 'b' holds two of the three products.
        Escreve("SQLCEQuery", "SELECT * FROM produtos WHERE categoria = 'b'")
        Clica("SQLCExec")
        Assert.Equal(2, Linhas("SQLCEDGV"))
    End Sub

    <Fact>
    Public Sub PainelSQLMostraAsLinhas()
        Clica("Button1")
        Escreve("SQLDS", Servidor.DataSource)
        Escreve("SQLIC", "master")
        Escreve("SQLUN", ServidorSql.Utilizador)
        Escreve("SQLPWD", ServidorSql.Password)
        Clica("SQLConfigura")
        ' The creation script runs in the same batch before the SELECT, so the table exists when
        ' read and all 3 rows return.
        Escreve("SQLQuery", BaseSqlite.Produtos & " SELECT * FROM produtos")
        Clica("SQLExec")
        Assert.Equal(3, Linhas("SQLDGV"))
    End Sub

End Class

Imports System.Data.SqlClient
Imports System.Data.OleDb

Public Class Form1

    ''' <summary>
    ''' Declared WithEvents so that ErroDB and ErroGestor can be handled below with Handles.
    ''' </summary>
    Private WithEvents Dados As New DataGate.GestorLigacoes

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Cria as ligações
        Dados.AdicionarLigacao(DataGate.GestorLigacoes.LigTipo.MSACCESS, "Access")
        ' The names given here are the keys that the handlers below pass to Configurar and
        ' Executar, so renaming one means renaming every use.
        Dados.AdicionarLigacao(DataGate.GestorLigacoes.LigTipo.MSSQL, "SQL200X")
        Dados.AdicionarLigacao(DataGate.GestorLigacoes.LigTipo.MSSQLC, "SQLCompact")

        'Gera Log ?
        Dados.ErrosParaLog = True
        Dados.ManterLog = True

        'Porem mudança na mensagem de erro
        Dados.ErroPersonalizado = "Ocorreu um erro:" & vbCrLf & vbCrLf & _
                                  "%%msg%%" & vbCrLf & vbCrLf & _
                                  "O erro foi disparado a partir da ligação: %%ligacao%%"
        'Excepções
        Dados.LancarExcepcoesDoGestor = False
        Dados.LancarExcepcoesAosErrosDaDB = True

        'Actualiza Log
        ActualizaLog()

    End Sub

    Private Sub SQLConfigura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SQLConfigura.Click
        'Configura a ligação SQL200X
        If Not Dados.Configurar("SQL200X", SQLUN.Text, SQLPWD.Text, SQLDS.Text, SQLIC.Text) Then
            ' A False return is taken to mean that no connection is registered under "SQL200X";
            ' the name must match the one in Form1_Load.
            MsgBox("Ligação inexistente")
        End If

        'Actualiza Log
        ActualizaLog()

    End Sub
    Private Sub SQLExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SQLExec.Click
        'Executa uma instrução SQL
        Try
            ' Only this call passes a query type and the value 15; the Access and SQLCompact calls
            ' use the shorter form.
            SQLDGV.DataSource = Dados.Executar("SQL200X", SQLQuery.Text, DataGate.GestorLigacoes.TipoQuery.Texto, 15)
        Catch ex As Exception
            MsgBox(ex.InnerException.Message)
        End Try

        'Actualiza Log
        ActualizaLog()
    End Sub
    Private Sub AccessExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AccessExec.Click

        'Executa uma instrução SQL
        Try
            AccessDGV.DataSource = Dados.Executar("Access", ACCEESSQuery.Text)
        Catch ex As Exception
            MsgBox(ex.InnerException.Message)
        End Try

        'Actualiza Log
        ActualizaLog()
    End Sub
    Private Sub SQLCExec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SQLCExec.Click

        'Executa uma instrução SQL
        Try
            SQLCEDGV.DataSource = Dados.Executar("SQLCompact", SQLCEQuery.Text)
        Catch ex As Exception
            MsgBox(ex.InnerException.Message)
        End Try

        'Actualiza Log
        ActualizaLog()
    End Sub

    Private Sub AccessConfigura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AccessConfigura.Click

        'Configura a ligação Access
        Dados.Configurar("Access", ACCESSDS.Text)

        'Actualiza Log
        ActualizaLog()

    End Sub
    Private Sub SQLCEConfigura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SQLCEConfigura.Click

        'Configura a ligação SQLCompact
        Dados.Configurar("SQLCompact", SQLCDS.Text, SQLCPWD.Text)

        'Actualiza Log
        ActualizaLog()

    End Sub

    Private Sub SQLCDS_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SQLCDS.MouseDoubleClick

        'Abre a source para selecionar
        Dim OFD As New OpenFileDialog
        ' The dialog result is not checked; a cancel is recognised because FileName stays empty,
        ' and in VB an empty string equals Nothing.
        OFD.ShowDialog()

        'Cancelou a selecção
        If OFD.FileName = Nothing Then
            Exit Sub
        End If

        'Mete na caixa o ficheiro desejado
        SQLCDS.Text = OFD.FileName
    End Sub
    Private Sub ACCESSDS_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ACCESSDS.MouseDoubleClick

        'Abre a source para selecionar
        Dim OFD As New OpenFileDialog
        OFD.ShowDialog()

        'Cancelou a selecção
        If OFD.FileName = Nothing Then
            Exit Sub
        End If

        'Mete na caixa o ficheiro desejado
        ACCESSDS.Text = OFD.FileName
    End Sub

    ''' <summary>
    ''' The three panels share the same location and size, so each button shows one and hides the
    ''' other two; a new panel must be hidden in every button.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        PainelSQL.Visible = True
        PainelSQLCE.Visible = False
        PainelAccess.Visible = False
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        PainelSQL.Visible = False
        PainelSQLCE.Visible = False
        PainelAccess.Visible = True
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        PainelSQL.Visible = False
        PainelSQLCE.Visible = True
        PainelAccess.Visible = False
    End Sub

    Private Sub Dados_ErroDB(ByVal Mensagem As String, ByVal NomeLigacao As String) Handles Dados.ErroDB
        MsgBox(Mensagem)
    End Sub
    Private Sub Dados_ErroGestor(ByVal Mensagem As String) Handles Dados.ErroGestor
        MsgBox(Mensagem)
    End Sub

    ''' <summary>
    ''' Clears and refills the list from the whole log, so repeated calls never duplicate entries;
    ''' each handler calls it last.
    ''' </summary>
    Private Sub ActualizaLog()

        'Cria uma colecção de strings para guardar a lista
        Dim Entradas As New List(Of String)

        'Carrega a lista do log. O parâmetro "0" mostra todas as entradas. É possível definir um valor superior a 0, ficando apenas com mais recentes
        Entradas = Dados.DevolverUltimasEntradasDoLog(0)

        'Limpa a lista
        LOG.Items.Clear()

        'Atribui as entradas da colecção à lista
        For Each Entrada As String In Entradas
            LOG.Items.Add(Entrada)
        Next

    End Sub

End Class

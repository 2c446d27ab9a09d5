Imports System.Data.SqlClient

''' <summary>
''' Engine for SQL Server. The connection string is rebuilt from Configuracao and the parameter list
''' on every call, so changes apply to the next query or test.
''' </summary>
Friend Class SQLMotor

    'nome deste motor
    Private omeuNome As String
    Private parametros As Generic.List(Of String)

    'apenas o nome é fornecido ao motor
    Sub New(MeuNome As String)
        'dada a silly sintaxe de "Set" em vez da forma Java, o acesso às variáveis não é exposto
        'neste tipo de casos, em que tenho parâmetros para adicionar à connection string
        'e em que interessa à classe saber internamente se todos os parâmetros que eu adicionei podem
        'ser usados (por exemplo, na classe SQLC no dia em que o MS resolver assinar um username/password
        'na connectionstring, tenho de interceptar a inicialização da variável e acrescentar a validação
        'do user/pass)
        omeuNome = MeuNome
        parametros = New Generic.List(Of String)
    End Sub

    'configurações propriamente ditas
    Structure Conf
        Dim Username As String
        Dim DataSource As String
        Dim Password As String
        Dim NomeBD As String
    End Structure
    Public Configuracao As Conf

    'Método para adicionar parâmetros adicionais à Connectionstring
    Public Sub AdicionarParametro(param As String, valor As String)
        parametros.Add(param & "=" & valor)
    End Sub

    'métodos
    Public Enum QT
        ''' <summary>
        ''' Gestor converts its TipoQuery into QT by numeric value; here StoredProcedure is 0 and
        ''' Texto is 1.
        ''' </summary>
        StoredProcedure
        [Texto]
    End Enum
    Public Function Executar(Query As String, TipoQuery As QT, Timeout As Integer) As DataTable

        'constrói connectionstring
        Dim ConnectionString As String = ConstroiConnectionString()

        'cria connection, comando, dataadapter e datatable
        Dim connection As New SqlConnection(ConnectionString)
        Dim comando As New SqlCommand(Query, connection)
        ' Timeout is in seconds, and 0 means no limit. A negative value makes SqlCommand throw
        ' ArgumentException outside the Try below, so that exception reaches the caller.
        comando.CommandTimeout = Timeout

        Select Case TipoQuery
            Case QT.StoredProcedure
                comando.CommandType = CommandType.StoredProcedure
            Case QT.Texto
                comando.CommandType = CommandType.Text
        End Select

        Dim adapter As New SqlDataAdapter(comando)
        Dim tabela As New DataTable
        tabela.Locale = Globalization.CultureInfo.InvariantCulture

        'tenta obter o dado da base de dados
        Try
            connection.Open()
            adapter.Fill(tabela)
            connection.Close()
            Return tabela
        Catch ex As Exception
            ER.ReportarErro(ErrorReporting.NV.DB, ex.Message, Nome)
        End Try

        Return New DataTable

    End Function
    Public Function Testar() As Boolean

        'constrói connectionstring
        Dim ConnectionString As String = ConstroiConnectionString()

        'cria a connection
        Dim connection As New SqlConnection(ConnectionString)

        'tenta abrir e fechar a ligação
        Try
            ' Open alone checks server, credentials and database. Close returns the connection to
            ' the pool.
            connection.Open()
            connection.Close()
            Return True
        Catch ex As Exception
            ER.ReportarErro(ErrorReporting.NV.DB, ex.Message, Nome)
            Return False
        End Try

    End Function
    Private Function ConstroiConnectionString() As String

        'junção de todos os componentes
        Dim connectionstring As String = "user id=" & Configuracao.Username & ";" & _
                                         "data source=" & Configuracao.DataSource & ";" & _
                                         "password=" & Configuracao.Password & ";" & _
                                         "initial catalog=" & Configuracao.NomeBD & ";"

        ' Extra parameters follow the four base keys. For example, Username "u", DataSource "srv",
        ' Password "p", NomeBD "db" and the parameter ("Connect Timeout", "5") give "user
        ' id=u;data source=srv;password=p;initial catalog=db;Connect Timeout=5;". A repeated
        ' keyword takes its last value, so a parameter can override a base key.
        If parametros.Count > 0 Then
            For Each campo As String In parametros
                connectionstring += (campo & ";")
            Next
        End If

        'devolve connectionstring
        Return connectionstring

    End Function

    'propriedades
    Public ReadOnly Property Nome As String
        Get
            Return omeuNome
        End Get
    End Property
    Public ReadOnly Property Tipo As String
        Get
            Return "SQL Server 200X"
        End Get
    End Property

End Class

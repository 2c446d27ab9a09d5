Imports System.Data.SqlClient

''' <summary>
''' Engine for SQL Server. The connection string is rebuilt from Configuracao on every call, so
''' changes apply to the next query or test.
''' </summary>
Partial Friend Class SQLMotor

    'nome deste motor
    Private omeuNome As String

    'apenas o nome é fornecido ao motor
    Sub New(MeuNome As String)
        'dada a silly sintaxe de "Set" em vez da forma Java, o acesso às variáveis não é exposto
        'neste tipo de casos, em que tenho parâmetros para adicionar à connection string
        'e em que interessa à classe saber internamente se todos os parâmetros que eu adicionei podem
        'ser usados (por exemplo, na classe SQLC no dia em que o MS resolver assinar um username/password
        'na connectionstring, tenho de interceptar a inicialização da variável e acrescentar a validação
        'do user/pass)
        omeuNome = MeuNome
    End Sub

    'configurações propriamente ditas
    Structure Conf
        Dim Username As String
        Dim DataSource As String
        Dim Password As String
        Dim NomeBD As String
    End Structure
    Public Configuracao As Conf

    'métodos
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

    'propriedades
    Public ReadOnly Property Nome As String
        Get
            Return omeuNome
        End Get
    End Property

End Class

Imports System.Data.OleDb

''' <summary>
''' Engine for Access files through the ACE OLE DB provider. It supports no parameters, query type
''' or timeout.
''' </summary>
Friend Class ACCESSMotor

    'nome deste motor
    Private omeuNome As String

    'apenas o nome é fornecido ao motor
    Sub New(MeuNome As String)
        omeuNome = MeuNome
    End Sub

    'configurações propriamente ditas
    Structure Conf
        Dim DataSource As String
    End Structure
    Public Configuracao As Conf

    'métodos
    Public Function Executar(Query As String) As DataTable
        'constrói connectionstring
        Dim ConnectionString As String = ConstroiConnectionString()

        'cria connection, comando, dataadapter e datatable
        Dim connection As New OleDb.OleDbConnection(ConnectionString)
        Dim command As New OleDbCommand(Query, connection)

        Dim adapter As New OleDbDataAdapter(command)
        Dim dado As New DataTable
        ' Invariant culture keeps sorting, filtering and string comparison on the table
        ' independent of the machine's regional settings.
        dado.Locale = Globalization.CultureInfo.InvariantCulture

        'tenta obter o dado da base de dados
        Try
            connection.Open()
            adapter.Fill(dado)
            connection.Close()
            Return dado
        Catch ex As Exception
            connection.Close()
            ' The failure is reported under this connection's name and an empty table is returned.
            ' Callers can tell an error from an empty result only through ErroDB.
            ER.ReportarErro(ErrorReporting.NV.DB, ex.Message, Nome)
        End Try

        Return New DataTable

    End Function
    Public Function Testar() As Boolean

        'constrói connectionstring
        Dim ConnectionString As String = ConstroiConnectionString()

        'cria a connection
        Dim connection As New OleDb.OleDbConnection(ConnectionString)

        'tenta abrir e fechar a ligação
        Try
            ' True only if Open succeeds; the reason for a failure goes out through ErroDB.
            connection.Open()
            connection.Close()
            Return True
        Catch ex As Exception
            ER.ReportarErro(ErrorReporting.NV.DB, ex.Message, Nome)
            Return False
        End Try

    End Function
    Private Function ConstroiConnectionString() As String

        ' DataSource is the file path, quoted so that it may contain ';'.
        Return "Provider=Microsoft.ACE.OLEDB.12.0;" & _
               "Data Source=""" & Replace(Configuracao.DataSource, """", """""") & """;" & _
               "Persist Security Info=False;"

    End Function

    'propriedades
    Public ReadOnly Property Nome As String
        Get
            Return omeuNome
        End Get
    End Property
    Public ReadOnly Property Tipo As String
        Get
            Return "ACCESS"
        End Get
    End Property

End Class

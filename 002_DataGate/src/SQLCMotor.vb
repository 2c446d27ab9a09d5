#Region "documentação"
#End Region
''' <summary>
''' Engine for SQL Server Compact. Its Tipo text is what TipoDaLigacao returns for such connections.
''' </summary>
Friend Class SQLCMotor

    'nome deste motor
    Private omeuNome As String
    Private parametros As Generic.List(Of String)

    'apenas o nome é fornecido ao motor
    Sub New(MeuNome As String)
        omeuNome = MeuNome
        parametros = New Generic.List(Of String)
    End Sub

    'configurações propriamente ditas
    Structure Conf
        Dim DataSource As String
        Dim Password As String
    End Structure
    Public Configuracao As Conf

    'métodos
    Public Function Testar() As Boolean
    End Function
    Public Function Executar(Query As String) As DataTable
    End Function
    Public Sub AdicionarParametro(param As String, valor As String)
        ' Stored as "name=value". Repeated names are appended, never replaced.
        parametros.Add(param & "=" & valor)
    End Sub

    'propriedades
    Public ReadOnly Property Nome As String
        Get
            Return omeuNome
        End Get
    End Property
    Public ReadOnly Property Tipo As String
        Get
            Return "SQL Server Compact"
        End Get
    End Property

End Class

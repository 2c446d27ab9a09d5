#Region "documentação"
#End Region
''' <summary>
''' Engine for SQL Server Compact. Its Tipo text is what TipoDaLigacao returns for such connections.
''' </summary>
Partial Friend Class SQLCMotor

    'nome deste motor
    Private omeuNome As String

    'apenas o nome é fornecido ao motor
    Sub New(MeuNome As String)
        omeuNome = MeuNome
    End Sub

    'configurações propriamente ditas
    Structure Conf
        Dim DataSource As String
        Dim Password As String
    End Structure
    Public Configuracao As Conf

    'propriedades
    Public ReadOnly Property Nome As String
        Get
            Return omeuNome
        End Get
    End Property

End Class

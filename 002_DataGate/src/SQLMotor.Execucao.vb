''' <summary>
''' Representa uma connectionstring SQL, para SQL Server 2005/2008. Não suporta WinAuth à data
''' </summary>
Partial Friend Class SQLMotor

#Region "dados envolvidos na estrutura"

    ''' <summary>
    ''' Selects whether Executar treats Query as SQL text or as the name of a stored procedure.
    ''' </summary>
    Public Enum QT
        Texto
        StoredProcedure
    End Enum

    Public ReadOnly Property Tipo() As String
        Get
            Return "SQL200X"
        End Get
    End Property

    Private Parametros As New Dictionary(Of String, Object)

#End Region

#Region "métodos e vars"

    ''' <summary>
    ''' Timeout is the command timeout in seconds and defaults to 999. Parameters queued with
    ''' AdicionarParametro are sent with this call and cleared afterwards, whether it succeeds or
    ''' fails. A failure is reported under this connection's Nome, and the call then returns an
    ''' empty DataTable.
    ''' </summary>
    Public Function Executar(ByVal Query As String, Optional ByVal Tipo As QT = QT.Texto, Optional ByVal Timeout As Integer = 999) As DataTable

        Dim ConStr As String = ConstroiConnectionString()

        Dim cn As New SqlClient.SqlConnection(ConStr)
        Dim cm As New SqlClient.SqlCommand(Query, cn)

        Select Case Tipo
            Case QT.StoredProcedure
                cm.CommandType = CommandType.StoredProcedure
            Case QT.Texto
                cm.CommandType = CommandType.Text
        End Select

        cm.CommandTimeout = Timeout

        For Each par As KeyValuePair(Of String, Object) In Parametros
            cm.Parameters.Add(New SqlClient.SqlParameter(par.Key, par.Value))
        Next

        Try

            cn.Open()
            Dim ad As New SqlClient.SqlDataAdapter(cm)
            Dim r As New DataTable
            ' Invariant culture keeps sorting and filtering on the table independent of the
            ' machine's regional settings.
            r.Locale = Globalization.CultureInfo.InvariantCulture
            ad.Fill(r)
            cn.Close()
            Parametros.Clear()

            Return r

        Catch ex As Exception

            ' The failure may come from Fill after the connection opened, so it is closed before
            ' reporting.
            If Not cn.State = ConnectionState.Closed Then
                cn.Close()
            End If

            ER.ReportarErro(ErrorReporting.NV.DB, ex.Message, Me.Nome)
            Parametros.Clear()
            Return New DataTable
        End Try

    End Function


    ''' <summary>
    ''' A repeated name is reported as a manager-level error and the first value is kept. Values are
    ''' stored as strings, so SqlParameter infers a string type for each of them.
    ''' </summary>
    Public Sub AdicionarParametro(ByVal NomeParametro As String, ByVal ValorParametro As String)

        If Parametros.ContainsKey(NomeParametro) = True Then
            ER.ReportarErro(ErrorReporting.NV.Gestor, "Parâmetro existente", Me.Nome)
        Else
            Parametros.Add(NomeParametro, ValorParametro)
            L.RegistaLog("Parâmetro adicionado a " & Me.Nome, "Gestor")
        End If

    End Sub


    ''' <summary>
    ''' Uses a SQL Server login only. For DataSource "srv" and NomeBD "Vendas", the string starts
    ''' with Data Source="srv";Initial Catalog="Vendas"; each value is quoted, so it may contain ';'.
    ''' </summary>
    Private Function ConstroiConnectionString() As String

        Return "Data Source=""" & Replace(Configuracao.DataSource, """", """""") & """;Initial Catalog=""" & Replace(Configuracao.NomeBD, """", """""") & """;Persist Security Info=True;User ID=""" & Replace(Configuracao.Username, """", """""") & """;Password=""" & Replace(Configuracao.Password, """", """""") & """"

    End Function

#End Region
End Class

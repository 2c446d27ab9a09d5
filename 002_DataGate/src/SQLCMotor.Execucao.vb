' Runs queries against a SQL Server Compact database file described by Configuracao and returns
' the results as a DataTable. Parameters queued with AdicionarParametro are used by the next
' Executar call, which then clears them. Failures are reported at the DB level under this
' connection's Nome. After that, Executar returns an empty DataTable and Testar returns False.
Imports System
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Data.SqlServerCe


''' <summary>
''' Representa uma connectionstring SQL Compact Edition.
''' </summary>
Partial Friend Class SQLCMotor

#Region "dados envolvidos na estrutura"

    Public Enum QT
        Texto
        StoredProcedure
    End Enum

    Public ReadOnly Property Tipo() As String
        Get
            Return "SQLCOMPACT"
        End Get
    End Property

    ''' <summary>
    ''' Pending named parameters, keyed by name so that a repeated name is rejected instead of
    ''' overwritten.
    ''' </summary>
    Private Parametros As New Dictionary(Of String, Object)

#End Region

#Region "métodos e vars"

    Public Function Executar(ByVal Query As String) As DataTable

        Dim ConStr As String = ConstroiConnectionString()

        Dim cn As New SqlServerCe.SqlCeConnection(ConStr)
        Dim cm As New SqlServerCe.SqlCeCommand(Query, cn)

        For Each par As KeyValuePair(Of String, Object) In Parametros
            cm.Parameters.Add(New SqlServerCe.SqlCeParameter(par.Key, par.Value))
        Next

        Try

            cn.Open()
            Dim ad As New SqlServerCe.SqlCeDataAdapter(cm)
            Dim r As New DataTable
            ' Invariant culture keeps sorting and filtering on the returned table independent of
            ' the machine's regional settings.
            r.Locale = Globalization.CultureInfo.InvariantCulture
            ad.Fill(r)
            cn.Close()
            ' Parameters apply to one query only. The catch block also clears them after
            ' reporting.
            Parametros.Clear()

            Return r

        Catch ex As Exception

            ' Fill can fail after Open succeeded, so the connection is closed before the error is
            ' reported.
            If Not cn.State = ConnectionState.Closed Then
                cn.Close()
            End If

            ER.ReportarErro(ErrorReporting.NV.DB, ex.Message, Me.Nome)
            Parametros.Clear()
            Return New DataTable
        End Try

    End Function

    ''' <summary>
    ''' Testa a coneccao com o garantido na propriedade Configuracao e retorna True em caso de successo
    ''' </summary>
    Public Function Testar() As Boolean

        Dim ConStr As String = ConstroiConnectionString()

        Dim cn As New SqlServerCe.SqlCeConnection(ConStr)

        Try

            cn.Open()
            cn.Close()
            Return True

        Catch ex As Exception

            ER.ReportarErro(ErrorReporting.NV.DB, ex.Message, Me.Nome)
            Return False
        End Try


    End Function

    Public Sub AdicionarParametro(ByVal NomeParametro As String, ByVal ValorParametro As String)

        If Parametros.ContainsKey(NomeParametro) = True Then
            ER.ReportarErro(ErrorReporting.NV.Gestor, "Parâmetro existente", Me.Nome)
        Else
            Parametros.Add(NomeParametro, ValorParametro)
            L.RegistaLog("Parâmetro adicionado a " & Me.Nome, "Gestor")
        End If

    End Sub


    Private Function ConstroiConnectionString() As String

        If Not Configuracao.Password = "" Then
            ' With a password, the file is opened as an encrypted database in shared-read mode.
            ' Values are quoted with inner quotes doubled, so C:\a"b.sdf becomes "C:\a""b.sdf".
            Return "Data Source=""" & Replace(Configuracao.DataSource, """", """""") & """;Encrypt Database=True;Password=""" & Replace(Configuracao.Password, """", """""") & """;File Mode=shared read;Persist Security Info=False;"
        Else
            Return "Data Source=""" & Replace(Configuracao.DataSource, """", """""") & """"
        End If


    End Function

#End Region

End Class

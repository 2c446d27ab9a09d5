Friend Class Log

    Private Structure ElementoLog
        Public Mensagem As String
        Public Data As String
        Public Hora As String
        Public Ambito As String
    End Structure

#Region "métodos e vars"

    Private ListaLog As New List(Of ElementoLog)

    ''' <summary>
    ''' Nothing is stored while Prefs.EscreverLog is False. Entries stay until LimparLog is called.
    ''' </summary>
    Public Sub RegistaLog(ByVal Mensagem As String, ByVal Ambito As String)

        If Prefs.EscreverLog = False Then
            Return
        End If

        Dim el As New ElementoLog
        el.Mensagem = Mensagem
        ' Date and time are formatted as short strings in the current culture when the entry is
        ' written.
        el.Data = My.Computer.Clock.LocalTime.ToShortDateString
        el.Hora = My.Computer.Clock.LocalTime.ToShortTimeString
        el.Ambito = Ambito

        ListaLog.Add(el)

    End Sub


    ''' <summary>
    ''' Devolve uma lista de strings formatada com os N últimos registos do log. 
    ''' Se for maior que o tamanho da lista de erros, ou for omitido, devolve 
    ''' todos os elementos registados.
    ''' </summary>
    ''' <param name="NumeroDeEntradas">Número de entradas a retornar</param>
    Public Function DevolverUltimasEntradas(Optional ByVal NumeroDeEntradas As Integer = 0) As List(Of String)

        ' Zero, or a value above Count, returns everything. A negative value never reaches zero in
        ' the loop, so it also returns everything.
        If NumeroDeEntradas > ListaLog.Count Then
            NumeroDeEntradas = ListaLog.Count
        End If

        If NumeroDeEntradas = 0 Then
            NumeroDeEntradas = ListaLog.Count
        End If

        Dim Saída As New List(Of String)

        ' Walks backwards so the newest entry comes first. With 5 entries and 2 requested, indexes
        ' 4 and 3 are returned.
        For i As Integer = ListaLog.Count - 1 To 0 Step -1
            If NumeroDeEntradas = 0 Then Return Saída
            NumeroDeEntradas -= 1
            Dim el As ElementoLog = ListaLog(i)
            Saída.Add(el.Data & " - " & el.Hora & " - " & el.Mensagem & " - " & el.Ambito)
        Next

        Return Saída

    End Function


    Public Sub LimparLog()
        ListaLog.Clear()
    End Sub


#End Region

End Class

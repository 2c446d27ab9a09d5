' Routes error messages by severity. Each message may first be logged and wrapped in a custom
' template. It is then either raised as an event for the caller to handle or thrown as an
' exception, depending on its level and the preference flags.
Option Explicit On
Option Strict On
Friend Class ErrorReporting

    Public Enum NV
        Gestor
        DB
        Grave
    End Enum

    'códigos de erro angariados aqui
    Public Event ErroGestor(ByVal Mensagem As String)
    Public Event ErroDB(ByVal Mensagem As String, ByVal NomeLigacao As String)


    Public Sub ReportarErro(ByVal Nivel As NV, ByVal Mensagem As String, Optional NomeLigacao As String = "Não fornecido")

        'log
        If Prefs.EscreverErrosNoLog = True Then
            L.RegistaLog(Mensagem, NomeLigacao)
        End If

        'manipular string
        Dim msg As String = Mensagem
        If Not Prefs.ErroPers = "" Then
            'mensagem de erro personalizada
            msg = Replace(Prefs.ErroPers, "%%msg%%", Mensagem)
            msg = Replace(msg, "%%ligacao%%", NomeLigacao)
        End If

        'baseado no nível de erro, levar a cabo certos sub-processos (gerar exceções)
        Select Case Nivel

            Case NV.Gestor

                If Prefs.LancarEx = True Then
                    ' The thrown exception's Message holds the connection name, and the formatted
                    ' text travels as its InnerException.
                    Throw New Exception(NomeLigacao, New Exception(msg))
                Else
                    RaiseEvent ErroGestor(msg)
                End If

            Case NV.DB

                If Prefs.LancarExDB = True Then
                    Throw New Exception(NomeLigacao, New Exception(msg))
                Else
                    RaiseEvent ErroDB(msg, NomeLigacao)
                End If


            Case NV.Grave

                ' Grave errors ignore the preferences, so this level always ends in an exception.
                Throw New Exception(NomeLigacao, New Exception(msg))

        End Select


    End Sub

End Class

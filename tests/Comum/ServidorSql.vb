''' <summary>
''' Arranca o stand-in do SQL Server (SqlServer.exe, copiado para a pasta dos testes) numa porta
''' livre de loopback, com uma pasta de dados nova, e pára-o no fim.
''' </summary>
Public Class ServidorSql
    Implements IDisposable

    Public Const Utilizador As String = "sa"
    Public Const Password As String = "segredo"
    Public ReadOnly DataSource As String

    Private Processo As Process

    Sub New()
        'pede uma porta livre
        Dim livre As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        livre.Start()
        Dim porta As Integer = CType(livre.LocalEndpoint, Net.IPEndPoint).Port
        livre.Stop()
        DataSource = "localhost," & porta

        Dim exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServer.exe")
        Dim dados As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        Dim info As New ProcessStartInfo("mono", String.Format("""{0}"" --porta {1} --dados ""{2}"" --utilizador {3} --password {4}", exe, porta, dados, Utilizador, Password))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Processo = Process.Start(info)

        'espera pela linha "A escutar em ..."
        Processo.StandardOutput.ReadLine()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Processo.Kill()
    End Sub

End Class

''' <summary>
''' Keeps named database engines (ACCESSMotor, SQLMotor, SQLCMotor) in a dictionary keyed by the
''' lowercased connection name, and routes each public call to the engine stored under that name. A
''' caller first adds a connection with AdicionarLigacao, then sets its data source and credentials
''' with a Configurar overload, and only then tests it or runs queries with Testar or Executar. Each
''' routed method checks that the name exists, picks the engine type from the last dot-separated
''' part of the stored object's ToString text, casts the object to that type and calls it. Failures
''' go to the module-level ER object, whose two events this class re-raises, and activity is written
''' to the module-level log L. The preference properties read and write the shared Prefs module, so
''' a change affects every instance at once.
''' </summary>
Public Class GestorLigacoes

    ''' <summary>
    ''' The values follow declaration order: MSSQL is 0, MSSQLC 1 and MSACCESS 2. A number outside
    ''' these, passed in through a cast, matches no branch in AdicionarLigacao.
    ''' </summary>
    Public Enum LigTipo
        MSSQL
        MSSQLC
        MSACCESS
    End Enum
    ''' <summary>
    ''' Texto is 0 and StoredProcedure is 1. Executar converts these to SQLMotor.QT by number, so
    ''' reordering the members changes which query type SQL Server engines receive.
    ''' </summary>
    Public Enum TipoQuery
        Texto
        StoredProcedure
    End Enum

    'objecto onde guardo os meus motores
    Dim Ligacoes As New Generic.Dictionary(Of String, Object)

    'eventos a que outros se podem ligar
    Public Event ErroGestor(Mensagem As String)
    Public Event ErroDB(Mensagem As String, NomeLigacao As String)

    'quando é carregada a classe, ligo a um runtime dos erros
    'gerados pelos motores. Isto permite que os programas que usam
    'meu componente sejam alertados a propósito de erros provocados
    'pelos motores e seus ajustes.
    Sub New()
        ' ER is a single module-level object, so every GestorLigacoes instance subscribes to it.
        ' Each instance's handlers run whenever ER raises these events, whichever instance or
        ' engine caused the report.
        AddHandler ER.ErroGestor, AddressOf DisparaErroGestor
        AddHandler ER.ErroDB, AddressOf DisparaErroDB
        L.RegistaLog("Gestor de ligações inicializado!", "Gestor")
    End Sub
    ''' <summary>
    ''' Both handlers forward ER's arguments unchanged, so subscribers to this instance see exactly
    ''' the message and connection name that ER raised.
    ''' </summary>
    Private Sub DisparaErroGestor(Mensagem As String)
        RaiseEvent ErroGestor(Mensagem)
    End Sub
    Private Sub DisparaErroDB(Mensagem As String, nomeligacao As String)
        RaiseEvent ErroDB(Mensagem, nomeligacao)
    End Sub

    'prefs
    Public Property ManterLog As Boolean
        Get
            Return Prefs.EscreverLog
        End Get
        Set(value As Boolean)
            ' Unlike the other preference setters, this one writes no log entry for the change.
            Prefs.EscreverLog = value
        End Set
    End Property
    ''' <summary>
    ''' Like every preference property here, this stores its value in the Prefs module, so a change
    ''' made through one instance is seen by all the others.
    ''' </summary>
    Public Property ErrosParaLog As Boolean
        Get
            Return Prefs.EscreverErrosNoLog
        End Get
        Set(value As Boolean)
            Prefs.EscreverErrosNoLog = value
            L.RegistaLog("Alterada preferência para registar erros no log. Novo valor: " & value.ToString, "Gestor")
        End Set
    End Property
    Public Property ErroPersonalizado As String
        Get
            Return Prefs.ErroPers
        End Get
        Set(value As String)
            Prefs.ErroPers = value
            L.RegistaLog("Alterada preferência para usar um erro personalizado. Novo valor: " & value, "Gestor")
        End Set
    End Property
    Public Property LancarExcepcoesDoGestor As Boolean
        Get
            Return Prefs.LancarEx
        End Get
        Set(value As Boolean)
            Prefs.LancarEx = value
            L.RegistaLog("Alterada preferência para lançar excepções provenientes do gestor. Novo valor: " & value.ToString, "Gestor")
        End Set
    End Property
    Public Property LancarExcepcoesAosErrosDaDB As Boolean
        Get
            Return Prefs.LancarExDB
        End Get
        Set(value As Boolean)
            Prefs.LancarExDB = value
            L.RegistaLog("Alterada preferência para lançar excepções provenientes dos motores de BD. Novo valor: " & value.ToString, "Gestor")
        End Set
    End Property

    'métodos
    Public Function DevolverUltimasEntradasDoLog(Optional NumeroDeEntradas As Integer = 0) As Generic.List(Of String)
        Return L.DevolverUltimasEntradas(NumeroDeEntradas)
    End Function
    Public Sub LimparLog()
        ' The log is cleared before the new entry is written, so the record of the clearing comes
        ' after it and is kept.
        L.LimparLog()
        L.RegistaLog("Entradas do log limpas [" & Now.ToShortDateString & " - " & Now.ToShortTimeString & "]", "Gestor")
    End Sub
    Public Function TipoDaLigacao(NomeLigacao As String) As String

        'valida se a ligação existe
        If Not LigacaoExiste(LCase(NomeLigacao)) Then
            ' Manager-level errors pass the fixed text "Não fornecido" where engine errors pass
            ' the engine's own name.
            ER.ReportarErro(ErrorReporting.NV.Gestor, "Ligação inexistente", "Não fornecido")
            ' An unknown name yields an empty string. The caller can tell this apart from "Tipo
            ' desconhecido", which is returned when the name exists but its object matches no
            ' known engine.
            Return String.Empty
        End If

        'obtem a instância de nomeligação
        Dim classe As String = Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")(UBound(Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")))
        Select Case LCase(classe)
            Case "accessmotor"
                Dim tempMotor As ACCESSMotor = CType(Ligacoes(LCase(NomeLigacao)), ACCESSMotor)
                ' For ACCESS engines this is always the fixed text "ACCESS".
                Return tempMotor.Tipo
            Case "sqlmotor"
                Dim tempMotor As SQLMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLMotor)
                Return tempMotor.Tipo
            Case "sqlcmotor"
                Dim tempMotor As SQLCMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLCMotor)
                Return tempMotor.Tipo
            Case Else
                Return "Tipo desconhecido"
        End Select

    End Function
    ''' <summary>
    ''' A TipoLigacao value outside the three enum members matches no Case. The function then ends
    ''' returning False, the Boolean default, without adding anything.
    ''' </summary>
    Public Function AdicionarLigacao(TipoLigacao As LigTipo, NomeLigacao As String) As Boolean

        'verifica se já existe ligação com este nome
        If LigacaoExiste(LCase(NomeLigacao)) Then
            ER.ReportarErro(ErrorReporting.NV.Gestor, "Ligação já existe", "Não fornecido")
            Return False
        End If

        'sabe-se que não existe. decide o que fazer pelo tipo de ligação que pede para adicionar
        Select Case TipoLigacao
            Case LigTipo.MSACCESS
                ' The key is lowercased, but the engine receives the name in its original case;
                ' that becomes the engine's Nome, used in its own error reports.
                Ligacoes.Add(LCase(NomeLigacao), New ACCESSMotor(NomeLigacao))
                L.RegistaLog("Nova ligação ACCESS adicionada.", "Gestor")
                Return True
            Case LigTipo.MSSQL
                Ligacoes.Add(LCase(NomeLigacao), New SQLMotor(NomeLigacao))
                L.RegistaLog("Nova ligação SQL200X adicionada.", "Gestor")
                Return True
            Case LigTipo.MSSQLC
                Ligacoes.Add(LCase(NomeLigacao), New SQLCMotor(NomeLigacao))
                L.RegistaLog("Nova ligação SQL Compact adicionada.", "Gestor")
                Return True
        End Select

    End Function
    Public Function RemoverLigacao(NomeLigacao As String) As Boolean

        'valida se a ligação existe
        If Not LigacaoExiste(LCase(NomeLigacao)) Then
            ER.ReportarErro(ErrorReporting.NV.Gestor, "Ligação inexistente", "Não fornecido")
            Return False
        End If

        'obtem a instância de nomeligação
        Dim classe As String = Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")(UBound(Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")))
        Select Case LCase(classe)
            Case "accessmotor"
                ' Each branch removes by the same lowercased key used when adding, which frees the
                ' name for a later AdicionarLigacao.
                Ligacoes.Remove(LCase(NomeLigacao))
            Case "sqlmotor"
                Ligacoes.Remove(LCase(NomeLigacao))
            Case "sqlcmotor"
                Ligacoes.Remove(LCase(NomeLigacao))
        End Select

        'removida
        L.RegistaLog("Ligação " & NomeLigacao & " removida", "Gestor")
        Return True

    End Function
    ''' <summary>
    ''' ACCESS connections reject parameters. CStr uses the current culture, so a Double 1.5 may
    ''' become "1,5". A repeated name is refused, and the earlier value stays.
    ''' </summary>
    Public Sub AdicionarParametro(NomeLigacao As String, NomeParametro As String, ValorParametro As Object)

        'valida se a ligação existe
        If Not LigacaoExiste(LCase(NomeLigacao)) Then
            ER.ReportarErro(ErrorReporting.NV.Gestor, "Ligação inexistente", "Não fornecido")
            Exit Sub
        End If

        'obtem a instância de nomeligação
        Dim classe As String = Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")(UBound(Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")))
        Select Case LCase(classe)
            Case "accessmotor"
                ER.ReportarErro(ErrorReporting.NV.Gestor, "Este motor de BD não suporta parâmetros", "Não fornecido")
                Exit Sub
            Case "sqlmotor"
                Dim tempMotor As SQLMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLMotor)
                ' CStr turns Nothing into an empty string, so a null value reaches the engine as
                ' "". DBNull.Value makes CStr throw InvalidCastException instead.
                tempMotor.AdicionarParametro(NomeParametro, CStr(ValorParametro))
            Case "sqlcmotor"
                Dim tempMotor As SQLCMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLCMotor)
                tempMotor.AdicionarParametro(NomeParametro, CStr(ValorParametro))
        End Select

    End Sub
    Public Function Testar(NomeLigacao As String) As Boolean

        'valida se a ligação existe
        If Not LigacaoExiste(LCase(NomeLigacao)) Then
            ER.ReportarErro(ErrorReporting.NV.Gestor, "Ligação inexistente", "Não fornecido")
            Return False
        End If

        'obtem a instância de nomeligação
        Dim classe As String = Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")(UBound(Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")))
        Select Case LCase(classe)
            Case "accessmotor"
                Dim tempMotor As ACCESSMotor = CType(Ligacoes(LCase(NomeLigacao)), ACCESSMotor)
                ' Each branch logs the request before calling the engine, so the log shows the
                ' test even when the engine then fails and reports through ER.
                L.RegistaLog("Teste pedido a " & NomeLigacao, "Gestor")
                Return tempMotor.Testar
            Case "sqlmotor"
                Dim tempMotor As SQLMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLMotor)
                L.RegistaLog("Teste pedido a " & NomeLigacao, "Gestor")
                Return tempMotor.Testar
            Case "sqlcmotor"
                Dim tempMotor As SQLCMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLCMotor)
                L.RegistaLog("Teste pedido a " & NomeLigacao, "Gestor")
                Return tempMotor.Testar
            ' An object of no known type falls here, and the function returns False, the Boolean
            ' default.
            Case Else

        End Select

    End Function
    ''' <summary>
    ''' TipoQuery and Timeout reach only SQL Server engines. ACCESS and SQL Compact engines receive
    ''' the query text alone.
    ''' </summary>
    Public Function Executar(NomeLigacao As String, Query As String, TipoQuery As TipoQuery, Optional Timeout As Integer = 999) As DataTable

        'declaração e inicialização da tabela temporária
        Dim temp As New DataTable

        'valida se a ligação existe
        If Not LigacaoExiste(LCase(NomeLigacao)) Then
            ER.ReportarErro(ErrorReporting.NV.Gestor, "Ligação inexistente", "Não fornecido")
            ' An unknown name gets a fresh empty DataTable. Only the error reported to ER
            ' distinguishes this from a query that returned no rows.
            Return New DataTable
        End If

        'obtem a instância de nomeligação
        Dim classe As String = Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")(UBound(Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")))
        Select Case LCase(classe)
            Case "accessmotor"
                Dim tempMotor As ACCESSMotor = CType(Ligacoes(LCase(NomeLigacao)), ACCESSMotor)
                ' The full query text is logged before it runs.
                L.RegistaLog("Executada query à base de dados: " & Query, "Gestor")
                temp = tempMotor.Executar(Query)
            Case "sqlmotor"
                Dim tempMotor As SQLMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLMotor)
                L.RegistaLog("Executada query à base de dados: " & Query, "Gestor")
                ' CType between enums keeps the number (Texto 0, StoredProcedure 1), so this
                ' relies on SQLMotor.QT giving those numbers the same meanings.
                temp = tempMotor.Executar(Query, CType(TipoQuery, SQLMotor.QT), Timeout)
            Case "sqlcmotor"
                Dim tempMotor As SQLCMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLCMotor)
                L.RegistaLog("Executada query à base de dados: " & Query, "Gestor")
                temp = tempMotor.Executar(Query)
            ' For an unmatched type, temp is still the empty table created above, and that table
            ' is returned.
            Case Else

        End Select

        ' A DataTable variable is never DBNull.Value, so temp is returned as the engine gave it.
        ' ACCESSMotor already returns an empty table when its query fails.
        If IsDBNull(temp) Then
            Return New DataTable
        Else
            Return temp
        End If

    End Function
    ''' <summary>
    ''' Behaves like the overload above called with TipoQuery.Texto and a Timeout of 999.
    ''' </summary>
    Public Function Executar(NomeLigacao As String, Query As String) As DataTable

        'declaração e inicialização da tabela temporária
        Dim temp As New DataTable

        'valida se a ligação existe
        If Not LigacaoExiste(LCase(NomeLigacao)) Then
            ER.ReportarErro(ErrorReporting.NV.Gestor, "Ligação inexistente", "Não fornecido")
            Return New DataTable
        End If

        'obtem a instância de nomeligação
        Dim classe As String = Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")(UBound(Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")))
        Select Case LCase(classe)
            Case "accessmotor"
                Dim tempMotor As ACCESSMotor = CType(Ligacoes(LCase(NomeLigacao)), ACCESSMotor)
                L.RegistaLog("Executada query à base de dados: " & Query, "Gestor")
                temp = tempMotor.Executar(Query)
            Case "sqlmotor"
                Dim tempMotor As SQLMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLMotor)
                L.RegistaLog("Executada query à base de dados: " & Query, "Gestor")
                temp = tempMotor.Executar(Query, SQLMotor.QT.Texto, 999)
            Case "sqlcmotor"
                Dim tempMotor As SQLCMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLCMotor)
                L.RegistaLog("Executada query à base de dados: " & Query, "Gestor")
                temp = tempMotor.Executar(Query)
            Case Else

        End Select

        If IsDBNull(temp) Then
            Return New DataTable
        Else
            Return temp
        End If

    End Function
    ''' <summary>
    ''' Each engine takes only the fields it has. ACCESS keeps DataSource alone, SQL Compact keeps
    ''' DataSource and Password, and SQL Server keeps all four, so the unused arguments are ignored.
    ''' </summary>
    Public Function Configurar(NomeLigacao As String, Username As String, Password As String, DataSource As String, NomeBD As String) As Boolean

        'valida se a ligação existe
        If Not LigacaoExiste(LCase(NomeLigacao)) Then
            ER.ReportarErro(ErrorReporting.NV.Gestor, "Ligação inexistente", "Não fornecido")
            Return False
        End If

        'obtem a instância de nomeligação
        Dim classe As String = Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")(UBound(Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")))
        Select Case LCase(classe)
            Case "accessmotor"
                Dim tempMotor As ACCESSMotor = CType(Ligacoes(LCase(NomeLigacao)), ACCESSMotor)
                ' Configuracao is a public Structure field, so assigning its members through
                ' tempMotor changes the engine's own settings in place. If it became a property,
                ' these member assignments would no longer compile. ACCESSMotor rebuilds its
                ' connection string from this field on every call, so the new path applies to the
                ' next test or query.
                tempMotor.Configuracao.DataSource = DataSource
                L.RegistaLog("Ligação " & NomeLigacao & "configurada", "Gestor")
                Return True
            Case "sqlmotor"
                Dim tempMotor As SQLMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLMotor)
                tempMotor.Configuracao.Username = Username
                tempMotor.Configuracao.DataSource = DataSource
                tempMotor.Configuracao.Password = Password
                tempMotor.Configuracao.NomeBD = NomeBD
                L.RegistaLog("Ligação " & NomeLigacao & "configurada", "Gestor")
                Return True
            Case "sqlcmotor"
                Dim tempMotor As SQLCMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLCMotor)
                tempMotor.Configuracao.DataSource = DataSource
                tempMotor.Configuracao.Password = Password
                L.RegistaLog("Ligação " & NomeLigacao & "configurada", "Gestor")
                Return True
            ' An object of no known type reaches here, and the function returns False.
            Case Else

        End Select

    End Function
    ''' <summary>
    ''' Only DataSource changes; any Username, Password or NomeBD set earlier stays in place. An
    ''' already configured SQL Server connection can thus be pointed at another server while keeping
    ''' its credentials.
    ''' </summary>
    Public Function Configurar(NomeLigacao As String, DataSource As String) As Boolean

        'sobrecarga do método anterior. este é para os motores que só têm um argumento.
        'valida se a ligação existe
        If Not LigacaoExiste(LCase(NomeLigacao)) Then
            ER.ReportarErro(ErrorReporting.NV.Gestor, "Ligação inexistente", "Não fornecido")
            Return False
        End If

        'obtem a instância de nomeligação
        Dim classe As String = Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")(UBound(Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")))
        Select Case LCase(classe)
            Case "accessmotor"
                Dim tempMotor As ACCESSMotor = CType(Ligacoes(LCase(NomeLigacao)), ACCESSMotor)
                tempMotor.Configuracao.DataSource = DataSource
                L.RegistaLog("Ligação " & NomeLigacao & "configurada", "Gestor")
                Return True
            Case "sqlmotor"
                Dim tempMotor As SQLMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLMotor)
                tempMotor.Configuracao.DataSource = DataSource
                L.RegistaLog("Ligação " & NomeLigacao & "configurada", "Gestor")
                Return True
            Case "sqlcmotor"
                Dim tempMotor As SQLCMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLCMotor)
                tempMotor.Configuracao.DataSource = DataSource
                L.RegistaLog("Ligação " & NomeLigacao & "configurada", "Gestor")
                Return True
            Case Else

        End Select

    End Function
    ''' <summary>
    ''' For SQL Server engines, Username and NomeBD keep their earlier values. For ACCESS engines,
    ''' the Password argument is ignored.
    ''' </summary>
    Public Function Configurar(NomeLigacao As String, DataSource As String, Password As String) As Boolean

        'valida se a ligação existe
        If Not LigacaoExiste(LCase(NomeLigacao)) Then
            ER.ReportarErro(ErrorReporting.NV.Gestor, "Ligação inexistente", "Não fornecido")
            Return False
        End If

        'obtem a instância de nomeligação
        Dim classe As String = Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")(UBound(Split(Ligacoes(LCase(NomeLigacao)).ToString, ".")))
        Select Case LCase(classe)
            Case "accessmotor"
                Dim tempMotor As ACCESSMotor = CType(Ligacoes(LCase(NomeLigacao)), ACCESSMotor)
                tempMotor.Configuracao.DataSource = DataSource
                L.RegistaLog("Ligação " & NomeLigacao & "configurada", "Gestor")
                Return True
            Case "sqlmotor"
                Dim tempMotor As SQLMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLMotor)
                tempMotor.Configuracao.DataSource = DataSource
                tempMotor.Configuracao.Password = Password
                L.RegistaLog("Ligação " & NomeLigacao & "configurada", "Gestor")
                Return True
            Case "sqlcmotor"
                Dim tempMotor As SQLCMotor = CType(Ligacoes(LCase(NomeLigacao)), SQLCMotor)
                tempMotor.Configuracao.DataSource = DataSource
                tempMotor.Configuracao.Password = Password
                L.RegistaLog("Ligação " & NomeLigacao & "configurada", "Gestor")
                Return True
            Case Else

        End Select

    End Function

    'funções auxiliares
    Private Function LigacaoExiste(NomeLigacao As String) As Boolean
        ' Callers already lowercase the name; lowercasing again does no harm and keeps the lookup
        ' case-insensitive for any caller.
        If Ligacoes.ContainsKey(LCase(NomeLigacao)) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class

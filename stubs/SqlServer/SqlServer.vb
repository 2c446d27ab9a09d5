' Substituto do SQL Server (não é o servidor verdadeiro): fala só o TDS de que o System.Data.SqlClient
' precisa e faz o trabalho em SQLite. Cada base de dados é um ficheiro <nome>.db na pasta de dados;
' os procedimentos criados ficam na tabela _procedimentos desse ficheiro.
Module Programa

    Friend Pasta As String, Utilizador As String, Senha As String

    Function Main(args As String()) As Integer
        Dim endereco = "127.0.0.1", porta = "1433"
        Pasta = Path.Combine(Directory.GetCurrentDirectory(), "dados")
        For i = 0 To args.Length - 2
            Select Case args(i)
                Case "--endereco" : endereco = args(i + 1)
                Case "--porta" : porta = args(i + 1)
                Case "--dados" : Pasta = args(i + 1)
                Case "--utilizador" : Utilizador = args(i + 1)
                Case "--password" : Senha = args(i + 1)
            End Select
        Next
        ' Unlike SQL Server, this server has exactly one login: the user and password given on the
        ' command line. It has no other logins and no Windows authentication, and it exits with 1
        ' unless both are given.
        If Utilizador Is Nothing OrElse Senha Is Nothing Then
            Console.Error.WriteLine("Uso: mono SqlServer.exe [--endereco 127.0.0.1] [--porta 1433] [--dados pasta] --utilizador nome --password senha")
            Return 1
        End If
        Directory.CreateDirectory(Pasta)
        Dim mestre = Path.Combine(Pasta, "master.db")
        If Not File.Exists(mestre) Then File.WriteAllBytes(mestre, New Byte() {})
        Dim escuta As New TcpListener(IPAddress.Parse(endereco), CInt(porta))
        escuta.Start()
        Console.WriteLine("A escutar em " & endereco & ":" & porta)
        Console.Out.Flush()
        Do
            Dim s As New Sessao(escuta.AcceptTcpClient())
            Call New Thread(AddressOf s.Correr).Start()
        Loop
    End Function

End Module

'uma ligação de um cliente, com a sua ligação SQLite
Class Sessao

    ReadOnly Colacao As Byte() = {9, 4, &HD0, 0, 0}
    Dim Cliente As TcpClient, Rede As NetworkStream, Base As SqliteConnection
    Dim Tamanho As Integer = 4096, Dados As Byte(), Pos As Integer

    Sub New(c As TcpClient)
        Cliente = c : c.NoDelay = True : Rede = c.GetStream()
    End Sub

    Sub Correr()
        Try
            Do
                Dim tipo As Integer
                Dados = LerMensagem(tipo)
                If Dados Is Nothing Then Exit Do
                Select Case tipo
                    Case &H12 'PRELOGIN: VERSION, ENCRYPTION (não suportada), INSTOPT, THREADID, MARS
                        Enviar(New Byte() {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 4, 4, 0, 38, 0, 1, &HFF,
                                           15, 0, 7, &HD0, 0, 0, 2, 0, 0, 0, 0, 0, 0})
                    Case &H10 : If Not Entrar() Then Exit Do
                    Case 1, 3 : Enviar(Executar(tipo))
                    ' An attention gets an immediate DONE reply, unlike SQL Server, and nothing is
                    ' cancelled. Each batch runs to its end before the next message is read.
                    Case 6 : Enviar(Feito(&HFD, &H20, 0))
                End Select
            Loop
        Catch
        End Try
        Cliente.Close()
        If Base IsNot Nothing Then Base.Close()
    End Sub

    'lê uma mensagem inteira, juntando os pacotes até ao de fim (EOM)
    Function LerMensagem(ByRef tipo As Integer) As Byte()
        Dim ms As New MemoryStream, cab(7) As Byte
        Do
            If Not LerExato(cab) Then Return Nothing
            tipo = cab(0)
            Dim corpo(cab(2) * 256 + cab(3) - 9) As Byte
            If Not LerExato(corpo) Then Return Nothing
            ms.Write(corpo, 0, corpo.Length)
        Loop Until (cab(1) And 1) = 1
        Return ms.ToArray()
    End Function

    Function LerExato(b As Byte()) As Boolean
        Dim n = 0
        While n < b.Length
            Dim r = Rede.Read(b, n, b.Length - n)
            If r = 0 Then Return False
            n += r
        End While
        Return True
    End Function

    'envia a resposta em pacotes do tamanho combinado
    Sub Enviar(resposta As Byte())
        Dim inicio = 0
        Do
            Dim n = Math.Min(Tamanho - 8, resposta.Length - inicio)
            Dim p(n + 7) As Byte
            p(0) = 4 : p(1) = If(inicio + n = resposta.Length, 1, 0) : p(2) = (n + 8) >> 8 : p(3) = (n + 8) And 255 : p(6) = 1
            Buffer.BlockCopy(resposta, inicio, p, 8, n)
            Rede.Write(p, 0, p.Length)
            inicio += n
        Loop While inicio < resposta.Length
    End Sub

    'trata o LOGIN7: utilizador, senha, base de dados e tamanho dos pacotes
    Function Entrar() As Boolean
        Dim ini As Integer = BitConverter.ToUInt16(Dados, 44)
        For i = ini To ini + BitConverter.ToUInt16(Dados, 46) * 2 - 1
            Dim b As Integer = Dados(i) Xor &HA5
            Dados(i) = ((b << 4) Or (b >> 4)) And 255
        Next
        Dim nome = Campo(40), bd = Campo(68), falha As Byte() = Nothing
        If bd = "" Then bd = "master"
        Dim ficheiro = Path.Combine(Pasta, bd & ".db")
        If nome <> Utilizador OrElse Campo(44) <> Senha Then
            falha = Erro(18456, 14, "Login failed for user '" & nome & "'.")
        ElseIf Not File.Exists(ficheiro) Then
            falha = Erro(4060, 11, "Cannot open database """ & bd & """ requested by the login. The login failed.")
        End If
        If falha IsNot Nothing Then Enviar(Junta(falha, Feito(&HFD, 2, 0))) : Return False
        Base = New SqliteConnection("Data Source=" & ficheiro)
        Base.Open()
        Tamanho = BitConverter.ToInt32(Dados, 8)
        'a versão TDS pedida volta na LOGINACK, em big-endian
        Enviar(Junta(Token(&HE3, Junta(CByte(1), BVarChar(bd), CByte(0))),
                 Token(&HE3, Junta(CByte(7), CByte(5), Colacao, CByte(0))),
                 Token(&HE3, Junta(CByte(4), BVarChar(CStr(Tamanho)), CByte(0))),
                 Token(&HAD, Junta(CByte(1), Dados(7), Dados(6), Dados(5), Dados(4), BVarChar("Microsoft SQL Server"), &HD007000F)),
                 Feito(&HFD, 0, 0)))
        Return True
    End Function

    Function Campo(posicao As Integer) As String
        Return Encoding.Unicode.GetString(Dados, BitConverter.ToUInt16(Dados, posicao), BitConverter.ToUInt16(Dados, posicao + 2) * 2)
    End Function

    'executa um lote SQL (1) ou um RPC (3)
    Function Executar(tipo As Integer) As Byte()
        Dim fim As Byte = If(tipo = 1, &HFD, &HFE)
        Pos = BitConverter.ToInt32(Dados, 0) 'salta o ALL_HEADERS
        Try
            Using cmd As New SqliteCommand(Nothing, Base)
                Dim texto As String
                If tipo = 1 Then
                    texto = Encoding.Unicode.GetString(Dados, Pos, Dados.Length - Pos)
                    ' Unlike SQL Server, only the bare form "CREATE DATABASE name" is recognized,
                    ' and it just creates an empty file. Any option after the name sends the whole
                    ' text to SQLite instead.
                    Dim m = Regex.Match(texto, "^\s*CREATE\s+DATABASE\s+\[?(\w+)\]?\s*;?\s*$", RegexOptions.IgnoreCase)
                    If m.Success Then
                        Dim f = Path.Combine(Pasta, m.Groups(1).Value & ".db")
                        If File.Exists(f) Then Throw New Exception("Database '" & m.Groups(1).Value & "' already exists. Choose a different database name.")
                        File.WriteAllBytes(f, New Byte() {})
                        Return Feito(fim, 0, 0)
                    End If
                    ' A procedure is stored as the text after its first AS and later runs as
                    ' SQLite SQL, with the RPC parameters bound by name. The parameter list before
                    ' AS is dropped, and ALTER or DROP PROCEDURE go straight to SQLite.
                    m = Regex.Match(texto, "^\s*CREATE\s+PROC(?:EDURE)?\s+([\w.\[\]]+).*?\bAS\b(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    If m.Success Then
                        Dim nome = NomeSimples(m.Groups(1).Value)
                        If Procedimento(nome) IsNot Nothing Then Throw New Exception("There is already an object named '" & nome & "' in the database.")
                        cmd.CommandText = "INSERT INTO _procedimentos VALUES (@n, @s)"
                        cmd.Parameters.AddWithValue("@n", nome)
                        cmd.Parameters.AddWithValue("@s", m.Groups(2).Value.Trim())
                        cmd.ExecuteNonQuery()
                        Return Feito(fim, 0, 0)
                    End If
                Else
                    'nome do procedimento ou ProcID (10 = sp_executesql)
                    Dim n = Num(2), nome As String = Nothing
                    If n = &HFFFF Then Pos += 2 Else nome = Encoding.Unicode.GetString(Dados, Pos, n * 2) : Pos += n * 2
                    Pos += 2 'opções
                    Dim nomes As New List(Of String), valores As New List(Of Object), primeiro = 0
                    While Pos < Dados.Length
                        n = Dados(Pos)
                        nomes.Add(Encoding.Unicode.GetString(Dados, Pos + 1, n * 2))
                        Pos += 2 + n * 2 'nome e estado
                        valores.Add(LerValor())
                    End While
                    If nome Is Nothing Then
                        texto = valores(0) : primeiro = 2 '@stmt, @params e depois os parâmetros
                    Else
                        texto = Procedimento(NomeSimples(nome))
                        If texto Is Nothing Then Throw New Exception("Could not find stored procedure '" & nome & "'.")
                    End If
                    For i = primeiro To nomes.Count - 1
                        cmd.Parameters.AddWithValue(nomes(i), valores(i))
                    Next
                End If
                cmd.CommandText = texto
                Return Resultados(cmd, fim)
            End Using
        Catch ex As Exception
            ' Every failure is reported as error 50000, class 16, carrying the exception text,
            ' instead of SQL Server's specific numbers.
            Return Junta(Erro(50000, 16, ex.Message), Feito(fim, 2, 0))
        End Try
    End Function

    Function NomeSimples(nome As String) As String
        Return Regex.Replace(nome, "^.*\.|[\[\]]", "")
    End Function

    'devolve a instrução guardada do procedimento, ou Nothing
    Function Procedimento(nome As String) As String
        Using c As New SqliteCommand("CREATE TABLE IF NOT EXISTS _procedimentos (nome TEXT PRIMARY KEY COLLATE NOCASE, instrucao TEXT);" &
                                     "SELECT instrucao FROM _procedimentos WHERE nome = @n", Base)
            c.Parameters.AddWithValue("@n", nome)
            Return TryCast(c.ExecuteScalar(), String)
        End Using
    End Function

    'lê um número little-endian de n bytes
    Function Num(n As Integer) As Long
        Select Case n
            Case 1 : Num = Dados(Pos)
            Case 2 : Num = BitConverter.ToUInt16(Dados, Pos)
            Case 4 : Num = BitConverter.ToInt32(Dados, Pos)
            Case Else : Num = BitConverter.ToInt64(Dados, Pos)
        End Select
        Pos += n
    End Function

    'lê o TYPE_INFO e o valor de um parâmetro de texto (NVARCHAR, NCHAR, VARCHAR, CHAR, NTEXT, TEXT)
    Function LerValor() As Object
        Dim tipo = Dados(Pos), longo = (tipo And &H80) = 0
        Pos += 1
        ' Only character types are accepted here. Any other parameter type fails the whole RPC,
        ' unlike SQL Server.
        If Array.IndexOf(New Byte() {&H23, &H63, &HA7, &HAF, &HE7, &HEF}, tipo) < 0 Then Throw New Exception("Tipo de parâmetro não suportado (0x" & Hex(tipo) & ").")
        Dim max = Num(If(longo, 4, 2)), valor As New MemoryStream
        Pos += 5 'colação
        If max = &HFFFF Then 'PLP: comprimento total e pedaços até um de tamanho 0
            If Num(8) = -1 Then Return DBNull.Value
            Do
                Dim n = Num(4)
                If n = 0 Then Exit Do
                valor.Write(Dados, Pos, n) : Pos += n
            Loop
        Else
            Dim n = Num(If(longo, 4, 2))
            If n = -1 OrElse n = &HFFFF Then Return DBNull.Value
            valor.Write(Dados, Pos, n) : Pos += n
        End If
        Return If((tipo And &H40) = 0, Encoding.GetEncoding(28591), Encoding.Unicode).GetString(valor.ToArray())
    End Function

    'corre o comando e escreve cada conjunto de resultados (COLMETADATA, ROW, DONE)
    Function Resultados(cmd As SqliteCommand, fim As Byte) As Byte()
        Dim ms As New MemoryStream, w As New BinaryWriter(ms)
        Using leitor = cmd.ExecuteReader()
            Do While leitor.FieldCount > 0
                'tipo de cada coluna: 1 inteiro, 2 real, 3 texto
                Dim linhas As New List(Of Object()), tipos(leitor.FieldCount - 1) As Integer
                While leitor.Read()
                    Dim v(tipos.Length - 1) As Object
                    leitor.GetValues(v)
                    For i = 0 To v.Length - 1
                        Dim c = Type.GetTypeCode(v(i).GetType())
                        ' Column types come from the values read, not from the declared schema,
                        ' and the widest kind wins. For example, a column holding 1 and 1.5 is
                        ' sent as real, and a column of only NULLs is sent as text.
                        tipos(i) = Math.Max(tipos(i), If(c = TypeCode.DBNull, 0, If(c < TypeCode.SByte OrElse c > TypeCode.Decimal, 3, If(c > TypeCode.UInt64, 2, 1))))
                    Next
                    linhas.Add(v)
                End While
                w.Write(Junta(CByte(&H81), CShort(tipos.Length)))
                For i = 0 To tipos.Length - 1
                    If tipos(i) = 0 Then tipos(i) = 3
                    w.Write(Junta(0, CShort(1), If(tipos(i) = 1, Junta(CByte(&H26), CByte(8)), If(tipos(i) = 2, Junta(CByte(&H6D), CByte(8)), Junta(CByte(&HE7), CShort(-1), Colacao))), BVarChar(leitor.GetName(i))))
                Next
                For Each v In linhas
                    w.Write(CByte(&HD1))
                    For i = 0 To v.Length - 1
                        If v(i) Is DBNull.Value Then
                            w.Write(If(tipos(i) = 3, Junta(-1L), Junta(CByte(0))))
                        ElseIf tipos(i) < 3 Then
                            w.Write(If(tipos(i) = 1, Junta(CByte(8), Convert.ToInt64(v(i))), Junta(CByte(8), Convert.ToDouble(v(i)))))
                        Else 'NVARCHAR(MAX): comprimento total, um pedaço e o terminador
                            Dim b = Encoding.Unicode.GetBytes(Convert.ToString(v(i), CultureInfo.InvariantCulture))
                            w.Write(CLng(b.Length))
                            If b.Length > 0 Then w.Write(b.Length) : w.Write(b)
                            w.Write(0)
                        End If
                    Next
                Next
                w.Write(Feito(&HFD, &H11, linhas.Count))
                If Not leitor.NextResult() Then Exit Do
            Loop
            w.Write(Feito(fim, &H10, Math.Max(0, leitor.RecordsAffected)))
        End Using
        Return ms.ToArray()
    End Function

    Function Erro(numero As Integer, classe As Byte, texto As String) As Byte()
        Return Token(&HAA, Junta(numero, CByte(1), classe, CUShort(texto.Length), Encoding.Unicode.GetBytes(texto), BVarChar("SqlServer"), CByte(0), 1))
    End Function

    Function Feito(token As Byte, estado As Short, linhas As Long) As Byte()
        Return Junta(token, estado, CShort(0), linhas)
    End Function

    Function Token(tipo As Byte, corpo As Byte()) As Byte()
        Return Junta(tipo, CUShort(corpo.Length), corpo)
    End Function

    Function BVarChar(s As String) As Byte()
        Return Junta(CByte(s.Length), Encoding.Unicode.GetBytes(s))
    End Function

    'junta as partes em little-endian, cada uma com o tamanho do seu tipo
    Function Junta(ParamArray partes() As Object) As Byte()
        Dim ms As New MemoryStream, w As New BinaryWriter(ms)
        For Each p In partes
            Select Case Type.GetTypeCode(p.GetType())
                Case TypeCode.Byte : w.Write(DirectCast(p, Byte))
                Case TypeCode.Int16 : w.Write(DirectCast(p, Short))
                Case TypeCode.UInt16 : w.Write(DirectCast(p, UShort))
                Case TypeCode.Int32 : w.Write(DirectCast(p, Integer))
                Case TypeCode.Int64 : w.Write(DirectCast(p, Long))
                Case TypeCode.Double : w.Write(DirectCast(p, Double))
                Case Else : w.Write(DirectCast(p, Byte()))
            End Select
        Next
        Return ms.ToArray()
    End Function

End Class

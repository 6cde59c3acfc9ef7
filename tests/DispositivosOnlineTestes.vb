Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.ServiceModel
Imports System.Threading
Imports Mono.Data.Sqlite
Imports Ponto4Online
Imports Xunit

''' <summary>
''' O serviço on-line (Online) no próprio processo, numa pasta nova com o psec.dat e Recebidos\; os dispositivos
''' numa pasta nova (DISPOSITIVOS). Uma passada é uma linha no entrada.txt da pasta do dispositivo.
''' </summary>
Public Class DispositivosOnlineTestes
    Implements IDisposable

    ''' <summary>
    ''' The id and codigo of each equipment match the folder name used by Passa and Resposta, for
    ''' example "1" for the Inner.
    ''' </summary>
    Private Const INNER As String = "insert into equipamentos(id,codigo,tipo,tipo_com,on_line) values(1,1,10,2,1)"
    Private Const HENRY7X As String = "insert into equipamentos(id,codigo,tipo,tipo_com,porta_com,on_line) values(2,2,3,0,1,1)"
    Private Const PRISMA As String = "insert into equipamentos(id,codigo,tipo,tipo_com,on_line) values(3,3,18,1,1)"
    Private Const SECBIO As String = "insert into equipamentos(id,codigo,tipo,tipo_com,on_line) values(4,4,25,0,1)"
    ''' <summary>
    ''' The SMTP port is missing on purpose, because the e-mail test appends EmailPorta using the
    ''' port of the local fake server.
    ''' </summary>
    Private Const EMAIL_SEM_PORTA As String = "insert into configs(nome,valor) values('EmailServidor','127.0.0.1'),('EmailSSL','FALSE'),('EmailUsuario','servico@teste.local'),('EmailSenha','x'),('EmailDestinatarios','rh@teste.local')"

    Private ReadOnly pasta As String = NovaPasta()
    Private ReadOnly dispositivos As String = NovaPasta()
    Private servidor As Online
    Private cliente As ClienteWcfOnline

    Public Sub New()
        ' The offline records and Passa lines use dates such as 10/03/2026, and the assertions
        ' expect them to be read day first.
        Microsoft.Win32.Registry.SetValue("HKEY_USERS\.DEFAULT\Control Panel\International", "sShortDate", "dd/MM/yyyy")
        Environment.SetEnvironmentVariable("DISPOSITIVOS", dispositivos)
        ' One test deletes this folder to show the service keeps working without it.
        Directory.CreateDirectory(Path.Combine(pasta, "Recebidos"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If cliente IsNot Nothing Then cliente.FecharCanalComunicacaoOnline()
        ' Shutdown runs on its own thread for the same reason startup does.
        If servidor IsNot Nothing Then NumaThread(AddressOf servidor.Finalizar)
    End Sub

    ''' <summary>Inicia o serviço com Ana (crachá 100) e Bia (200) e os comandos dados; as pastas nomeadas são dispositivos presentes.</summary>
    Private Sub Inicia(presentes() As String, ParamArray comandos() As String)
        ' The schema script runs first, then the fixed settings and Ana and Bia, then each test's
        ' commands. All of them are joined with ";" and run as one command.
        Executa(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "psec.sql")) & String.Join(";", {
                "insert into configs(nome,valor) values('IPServidorManual','TRUE'),('IPServidor','127.0.0.1')",
                "insert into funcionarios(id,nome,n_identificador,pis) values(1,'Ana','100','012345678901'),(2,'Bia','200','012345678902')"}.Concat(comandos)))
        ' The service only connects to equipment whose folder exists at that moment. The e-mail
        ' test creates folder 3 later to make equipment 3 connect.
        For Each chave As String In presentes
            Directory.CreateDirectory(Path.Combine(dispositivos, chave))
        Next
        servidor = New Online(pasta)
        NumaThread(AddressOf servidor.Iniciar)
    End Sub

    ''' <summary>Numa thread só sua, como num serviço: no Mono, abrir o ServiceHost deixa um TransactionScope concluído na thread.</summary>
    Private Shared Sub NumaThread(acao As ThreadStart)
        Dim t As New Thread(acao)
        t.Start()
        t.Join()
    End Sub

    ''' <summary>Executa o SQL no psec.dat do serviço (criado aqui, fora da pasta que os outros testes dividem).</summary>
    Private Sub Executa(sql As String)
        ' Enlist=N keeps the connection out of any ambient transaction that the service's thread
        ' may leave behind.
        Using conexao As New SqliteConnection("Data Source=" & Path.Combine(pasta, "psec.dat") & ";Enlist=N")
            conexao.Open()
            Using cmd As SqliteCommand = conexao.CreateCommand
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Sub Passa(chave As String, ParamArray linhas() As String)
        ' Appending to entrada.txt is how a badge, an exit flag or an AFD line reaches the
        ' simulated equipment.
        File.AppendAllLines(Path.Combine(dispositivos, chave, "entrada.txt"), linhas)
    End Sub

    Private Function Resposta(chave As String) As String()
        Dim arquivo As String = Path.Combine(dispositivos, chave, "resposta.txt")
        ' A missing file means no answer yet, so polling sees an empty array instead of an
        ' exception.
        Return If(File.Exists(arquivo), File.ReadAllLines(arquivo), New String() {})
    End Function

    ''' <summary>Uma linha AFD de marcação (tipo 3) com a data e hora dadas.</summary>
    Private Shared Function Afd(nsr As Integer, dataHora As Date, pis As String) As String
        ' Example: Afd(13, 10/03/2026 08:00, "012345678902") gives "000000013" & "3" &
        ' "100320260800" & "012345678902".
        Return nsr.ToString("000000000") & "3" & dataHora.ToString("ddMMyyyyHHmm") & pis
    End Function

    ''' <summary>As batidas importadas (funcionario;data;hora;equipamento;saida;nsr), ordenadas.</summary>
    Private Function Batidas() As String()
        Try
            Using conexao As New SqliteConnection("Data Source=" & Path.Combine(pasta, "psec.dat") & ";Enlist=N")
                conexao.Open()
                Using cmd As SqliteCommand = conexao.CreateCommand
                    cmd.CommandText = "select funcionario_id || ';' || data || ';' || hora || ';' || equipamento_id || ';' || saida || ';' || nsr from ponto4_batidas"
                    Dim linhas As New List(Of String)
                    Using leitor As SqliteDataReader = cmd.ExecuteReader
                        While leitor.Read
                            linhas.Add(leitor.GetString(0))
                        End While
                    End Using
                    ' Sorted so the comparisons do not depend on insertion order.
                    Return linhas.OrderBy(Function(l) l).ToArray
                End Using
            End Using
        Catch ex As SqliteException
            ' A failed read counts as no batidas, and the polling loops simply try again.
            Return New String() {}
        End Try
    End Function

    Private Function Arquivo(subpasta As String) As String
        ' Joins the text of every file in the service's subfolder. If the folder does not exist
        ' yet, the result is "".
        Dim arquivos() As String = If(Directory.Exists(Path.Combine(pasta, subpasta)), Directory.GetFiles(Path.Combine(pasta, subpasta)), New String() {})
        Return String.Join("", arquivos.Select(Function(a) File.ReadAllText(a)))
    End Function

    Private Shared Function Espera(condicao As Func(Of Boolean), Optional segundos As Integer = 15) As Boolean
        Dim limite As Date = Now.AddSeconds(segundos)
        While Not condicao() AndAlso Now < limite
            Thread.Sleep(200)
        End While
        ' Returns the condition evaluated once more after the loop, so a callback that arrives at
        ' the deadline still counts.
        Return condicao()
    End Function

    Private Shared Sub EnviaPorta4951(comando As String)
        Using c As New TcpClient("127.0.0.1", Online.NUMERO_PORTA_TCP_REC)
            ' ASCII uses one byte per character, so comando.Length is also the number of bytes to
            ' write.
            c.GetStream.Write(Text.Encoding.ASCII.GetBytes(comando), 0, comando.Length)
        End Using
    End Sub

    <Fact>
    Public Sub CadaTipoAtendeAPassagemGravaABatidaEAvisaOVisualizador()
        ' Only folders 1, 3 and secbio are created here. OnlineGravarNegados makes denied passes
        ' go to the Negados folder.
        Inicia({"1", "3", "secbio"}, INNER, HENRY7X, PRISMA, SECBIO, "insert into configs(nome,valor) values('OnlineGravarNegados','TRUE')")
        Dim visualizador As New Visualizador
        cliente = New ClienteWcfOnline
        Dim canal As IServidorComunicacao = cliente.CriarCanalComunicacaoOnline("127.0.0.1", visualizador)
        canal.AdicionarClienteContexto()
        ' Waits until all four equipment report that they are communicating before any pass is
        ' made.
        Assert.True(Espera(Function() {1, 2, 3, 4}.All(Function(id) canal.RetornaStatusComunicacao(id))))
        ' Um visualizador que fechou sai da lista no primeiro aviso, enquanto os outros equipamentos avisam.
        Dim fechado As New ClienteWcfOnline
        fechado.CriarCanalComunicacaoOnline("127.0.0.1", New Visualizador).AdicionarClienteContexto()
        fechado.FecharCanalComunicacaoOnline()

        Passa("1", "100")
        Passa("2", "100;S", "999")
        Dim afdBia As String = Afd(13, Now, "012345678902")
        Passa("3", afdBia)
        Passa("secbio", "200")
        ' The name is padded to 16 characters, followed by the message. L means liberated and N
        ' means denied, and the Inner's answer carries a third field, E.
        Assert.True(Espera(Function() Resposta("1").Length = 1 AndAlso Resposta("2").Length = 2))
        Assert.Equal({"Ana             Entrada liberada;L;E"}, Resposta("1"))
        Assert.Equal({"Ana             Saida liberada  ;L", "Acesso negado   Nao cadastrado  ;N"}, Resposta("2"))

        ' Liberação manual pelo visualizador, no equipamento de id 1.
        canal.LiberarAcesso("200", 1)

        ' funcionario;equipamento;saida;nsr, todas de hoje.
        Assert.True(Espera(Function() Batidas.Length = 5))
        ' The fields are funcionario;equipamento;saida;nsr. "100;S" becomes saida 1. Only the AFD
        ' line brings an NSR. The denied 999 does not become a batida.
        Assert.Equal({"1;1;0;", "1;2;1;", "2;1;0;", "2;3;0;000000013", "2;4;0;"},
                     Batidas.Select(Function(b) b.Split(";"c)).Select(Function(c) String.Join(";", c(0), c(3), c(4), c(5))).OrderBy(Function(b) b))
        ' Every batida is dated today, including the AFD one, which was built with Now.
        Assert.All(Batidas, Sub(b) Assert.Equal(Today.ToString("yyyy-MM-dd"), b.Split(";"c)(1)))
        Assert.Contains(afdBia, Arquivo("Recebidos"))
        Assert.True(Espera(Function() Arquivo("Negados").Contains("Nao cadastrado")))
        ' The denied line in Negados starts with the badge followed by a space.
        Assert.StartsWith("999 ", Arquivo("Negados"))

        Assert.True(Espera(Function() visualizador.Acessos.Count = 6))
        ' An AFD access has no badge, so it is identified by its PIS. The 999 access is the only
        ' one marked Negado.
        Assert.Equal({"012345678902 3 False", "100 1 False", "100 2 False", "200 1 False", "200 4 False", "999 2 True"},
                     visualizador.Acessos.Select(Function(a) If(a.NIdentificador, a.PIS) & " " & a.EquipamentoId & " " & a.Negado).OrderBy(Function(a) a))
    End Sub

    <Fact>
    Public Sub BatidasOffLineDo7xEDoInnerSaoImportadasEGuardadasAsDeNinguemRejeitadas()
        Directory.CreateDirectory(Path.Combine(dispositivos, "1"))
        Directory.CreateDirectory(Path.Combine(dispositivos, "2"))
        ' These records exist before the service starts. The second one has an unknown badge and
        ' an extra ";0" field.
        File.WriteAllLines(Path.Combine(dispositivos, "2", "registros.txt"), {"10/03/2026 07:55;100;E", "10/03/2026 12:01;555;S;0"})
        File.WriteAllLines(Path.Combine(dispositivos, "1", "registros.txt"), {"10/03/2026 18:02;200;S"})
        Inicia({}, INNER, HENRY7X)

        Assert.True(Espera(Function() Batidas.Length = 2))
        ' E becomes saida 0 and S becomes saida 1. The dates keep the records' own day, and badge
        ' 555 does not become a batida.
        Assert.Equal({"1;2026-03-10;07:55;2;0;", "2;2026-03-10;18:02;1;1;"}, Batidas)
        Assert.True(Espera(Function() Arquivo("Rej-Seg").Contains("555")))
        ' The badge is padded to 32 characters, followed by "100326" (ddMMyy), the time and the
        ' equipment code.
        Assert.Equal("555".PadRight(32) & "10032612:01 2", Arquivo("Rej-Seg").TrimEnd)
        Dim batidasArquivo As String = Arquivo("Batidas")
        Assert.Contains("100                  10/03/2026 07:55 E 002 000", batidasArquivo)
        Assert.Contains("555                  10/03/2026 12:01 S 002 001", batidasArquivo)
        Assert.Contains("200                  10/03/2026 18:02 S 001 000", batidasArquivo)
        Assert.False(File.Exists(Path.Combine(dispositivos, "1", "registros.txt")))
        ' The Inner's file is deleted after import, while the 7x file is left empty.
        Assert.Empty(File.ReadAllLines(Path.Combine(dispositivos, "2", "registros.txt")))
    End Sub

    <Fact>
    Public Sub Henry7xComCatracaGravaNoGiroComADataDoEquipamentoECarregaDigitaisACada10s()
        Directory.CreateDirectory(Path.Combine(pasta, "h7x"))
        ' O .c7x: modo, velocidade, meio-duplex, teclados, senha e, na última linha, biometria ligada.
        File.WriteAllLines(Path.Combine(pasta, "h7x", "config005.c7x"),
                           {"5", "0"}.Concat(Enumerable.Repeat("0", 12)).Concat({"9600"}).Concat(Enumerable.Repeat("0", 4)).Concat({"False", "0"}).Concat(Enumerable.Repeat("0", 5)).Concat(Enumerable.Repeat("0", 34)).Concat({"3000", "0", "1"}))
        Inicia({}, "insert into equipamentos(id,codigo,tipo,tipo_com,porta_com,catraca,controlar_giro,on_line) values(5,5,15,0,1,1,1,1)",
               "insert into configs(nome,valor) values('OnlineUsarDataEquip','TRUE')",
               "insert into funcionarios_digitais(funcionario_id,template,master) values(1,x'0102',0)")
        Dim inicio As Date = Now
        ' Read from the private counter right after startup, this counts only Ana's fingerprint.
        Assert.Equal(1, Campo(servidor, "digi_total"))
        Assert.True(Espera(Function() servidor.RetornaStatusComunicacao(5)))
        Executa("insert into funcionarios_digitais(funcionario_id,template,master) values(2,x'0304',1)")

        ' Liberada, a passagem só vira batida quando a catraca gira.
        Passa("5", "100;E;;01/02/2024 08:30")
        Assert.True(Espera(Function() Resposta("5").Length = 1))
        Assert.Equal("Ana             Entrada liberada;L", Resposta("5")(0))
        ' Sleeps until 11 seconds after startup, so the 10-second reload has run at least once.
        ' Example: with 3 seconds gone it sleeps 8000 ms, and Math.Max keeps it from going
        ' negative.
        Thread.Sleep(Math.Max(0, 11000 - CInt((Now - inicio).TotalMilliseconds)))
        Assert.Empty(Batidas)
        ' The reload picked up the fingerprint inserted after startup.
        Assert.Equal(2, Campo(servidor, "digi_total"))

        ' Only the turnstile turn ("G") records the batida, dated 01/02/2024 08:30 from the
        ' earlier pass.
        Passa("5", "100;G")
        Assert.True(Espera(Function() Batidas.Length = 1))
        Assert.Equal({"1;2024-02-01;08:30;5;0;"}, Batidas)
    End Sub

    <Fact>
    Public Sub OffEOnNaPorta4951TiramEDevolvemOEquipamento()
        Inicia({"3"}, HENRY7X, PRISMA)
        Assert.True(Espera(Function() servidor.RetornaStatusComunicacao(2) AndAlso servidor.RetornaStatusComunicacao(3)))

        EnviaPorta4951("OFF2")
        EnviaPorta4951("OFF3")
        Assert.True(Espera(Function() Not servidor.RetornaStatusComunicacao(2) AndAlso Not servidor.RetornaStatusComunicacao(3)))
        Passa("2", "100")
        Passa("3", Afd(1, New Date(2026, 3, 10, 8, 0, 0), "012345678901"))
        Thread.Sleep(1500)
        ' While off, the equipment does not answer the pass.
        Assert.Empty(Resposta("2"))

        EnviaPorta4951("ON2")
        EnviaPorta4951("ON3")
        Assert.True(Espera(Function() servidor.RetornaStatusComunicacao(2) AndAlso servidor.RetornaStatusComunicacao(3)))
        Passa("2", "200")
        Passa("3", Afd(2, New Date(2026, 3, 10, 9, 0, 0), "012345678901"))
        ' Only two batidas appear: the AFD with NSR 2 and Bia's pass. So neither the pass nor the
        ' AFD written while off became a batida.
        Assert.True(Espera(Function() Resposta("2").Length = 1 AndAlso Batidas.Length = 2))
        Assert.Equal("Bia             Entrada liberada;L", Resposta("2")(0))
        ' Bia's time is the moment of the pass, so her batida is cut to "2;" plus the date, 12
        ' characters.
        Assert.Equal({"1;2026-03-10;09:00;3;0;000000002", "2;" & Today.ToString("yyyy-MM-dd")}, Batidas.Select(Function(b) If(b.StartsWith("2;"), b.Substring(0, 12), b)))
    End Sub

    <Fact>
    Public Sub SemAPastaRecebidosOServicoSegueEGravaABatida()
        ' O Ponto4Online.exe num processo seu, como o sistema o roda: uma exceção numa thread sua o encerraria.
        Directory.Delete(Path.Combine(pasta, "Recebidos"))
        Executa(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "psec.sql")) & ";" & PRISMA &
                ";insert into funcionarios(id,nome,n_identificador,pis) values(1,'Ana','100','012345678901')")
        Directory.CreateDirectory(Path.Combine(dispositivos, "3"))
        ' Standard input is redirected so the test can stop the service by closing it.
        Dim inicio As New ProcessStartInfo("mono", "Ponto4Online.exe """ & pasta & """") With {.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, .UseShellExecute = False, .RedirectStandardInput = True}
        inicio.EnvironmentVariables("DISPOSITIVOS") = dispositivos
        Using servico As Process = Process.Start(inicio)
            ' The service logs "3 - Conectado" once equipment 3 is reached, and only after that
            ' does the pass go in.
            Assert.True(Espera(Function() Arquivo("LogComunicacao").Contains("3 - Conectado")))
            Passa("3", Afd(1, New Date(2026, 3, 10, 8, 0, 0), "012345678901"))
            Assert.True(Espera(Function() Batidas.Length = 1))
            Assert.Equal({"1;2026-03-10;08:00;3;0;000000001"}, Batidas)
            Assert.False(servico.HasExited)
            servico.StandardInput.Close()
            ' Closing standard input makes the service exit, and the test allows it 30 seconds.
            Assert.True(servico.WaitForExit(30000))
        End Using
    End Sub

    <Fact>
    Public Sub EquipamentoQueNaoConectaEnviaOAvisoPorEmailAsVezesConfiguradas()
        Using smtp As New ServidorSmtp
            ' OnlineAvisoTimeout 1 and OnlineAvisoVezes 2: with equipment 3 missing, at most two
            ' warnings are expected.
            Inicia({}, HENRY7X, PRISMA, EMAIL_SEM_PORTA, "insert into configs(nome,valor) values('EmailPorta','" & smtp.Porta & "'),('OnlineAvisoTimeout','1'),('OnlineAvisoVezes','2')")

            ' O Prisma (sem pasta) não está lá; o 7x conecta e não gera aviso.
            Assert.True(Espera(Function() smtp.Mensagens.Count = 2))
            ' Waits a further 1.5 seconds to prove that no third warning follows.
            Thread.Sleep(1500)
            Assert.Equal(2, smtp.Mensagens.Count)
            Assert.All(smtp.Mensagens, Sub(m) Assert.Contains("rh@teste.local", m))
            ' The body is the text after the first empty line, Base64 of the UTF-8 warning.
            Assert.All(smtp.Mensagens, Sub(m) Assert.Equal("O equipamento 3 não está comunicando.", Text.Encoding.UTF8.GetString(Convert.FromBase64String(m.Substring(m.IndexOf(vbLf & vbLf)).Trim))))
            Assert.False(servidor.RetornaStatusComunicacao(3))
            Assert.True(servidor.RetornaStatusComunicacao(2))

            Directory.CreateDirectory(Path.Combine(dispositivos, "3"))
            Assert.True(Espera(Function() servidor.RetornaStatusComunicacao(3)))
        End Using
    End Sub

    ''' <summary>Um visualizador: guarda cada acesso que o serviço lhe envia.</summary>
    <CallbackBehavior(UseSynchronizationContext:=False, ConcurrencyMode:=ConcurrencyMode.Multiple)>
    Public Class Visualizador
        Implements IComunicacaoCallback

        ''' <summary>
        ''' Callbacks can run concurrently under ConcurrencyMode.Multiple, so every addition is made
        ''' under a lock on the list.
        ''' </summary>
        Public ReadOnly Acessos As New List(Of DadosAcessoOnline)

        Public Sub AcessoOnline(dadosAcesso As DadosAcessoOnline) Implements IComunicacaoCallback.AcessoOnline
            SyncLock Acessos
                Acessos.Add(dadosAcesso)
            End SyncLock
        End Sub

        ''' <summary>
        ''' The remaining callbacks are required by the interface and do nothing in these tests.
        ''' </summary>
        Public Sub Progresso(mensagem As String, atual As Integer, total As Integer) Implements IComunicacaoCallback.Progresso
        End Sub

        Public Sub LinhaDadosRetorno(celulas() As DadosCelula) Implements IComunicacaoCallback.LinhaDadosRetorno
        End Sub

        Public Sub FimComunicacao(resposta As RespostaComunicacao) Implements IComunicacaoCallback.FimComunicacao
        End Sub

        Public Sub Mensagem(mensagem As String) Implements IComunicacaoCallback.Mensagem
        End Sub

        Public Sub FuncionarioNaoEncontrado(matricula As String) Implements IComunicacaoCallback.FuncionarioNaoEncontrado
        End Sub

        Public Sub Sincronizou() Implements IComunicacaoCallback.Sincronizou
        End Sub
    End Class

    ''' <summary>Um servidor SMTP em 127.0.0.1, numa porta livre, que aceita tudo e guarda o texto de cada mensagem.</summary>
    Private Class ServidorSmtp
        Implements IDisposable

        Public ReadOnly Mensagens As New List(Of String)
        ''' <summary>
        ''' Port 0 lets the system pick a free port, which Porta reads back after Start.
        ''' </summary>
        Private ReadOnly ouvinte As New TcpListener(IPAddress.Loopback, 0)

        Public Sub New()
            ouvinte.Start()
            ' A background thread, so a pending AcceptTcpClient does not keep the test process
            ' alive.
            Dim thr As New Thread(AddressOf Atende) With {.IsBackground = True}
            thr.Start()
        End Sub

        Public ReadOnly Property Porta As Integer
            Get
                Return DirectCast(ouvinte.LocalEndpoint, IPEndPoint).Port
            End Get
        End Property

        Private Sub Atende()
            Try
                While True
                    ' One session per connection. It greets with 220, answers 250 to every
                    ' command, and after QUIT answers 221 and waits for the next client.
                    Using conexao As TcpClient = ouvinte.AcceptTcpClient, leitor As New StreamReader(conexao.GetStream), escritor As New StreamWriter(conexao.GetStream) With {.AutoFlush = True, .NewLine = vbCrLf}
                        escritor.WriteLine("220 teste")
                        Dim linha As String = leitor.ReadLine
                        While linha IsNot Nothing AndAlso Not linha.StartsWith("QUIT")
                            ' DATA is answered with 354, and lines are collected until the single
                            ' "." line. Each message is stored under a lock, since the test reads
                            ' the list from another thread.
                            If linha.StartsWith("DATA") Then
                                escritor.WriteLine("354 envie")
                                Dim texto As New Text.StringBuilder
                                linha = leitor.ReadLine
                                While linha IsNot Nothing AndAlso linha <> "."
                                    texto.AppendLine(linha)
                                    linha = leitor.ReadLine
                                End While
                                SyncLock Mensagens
                                    Mensagens.Add(texto.ToString)
                                End SyncLock
                            End If
                            escritor.WriteLine("250 ok")
                            linha = leitor.ReadLine
                        End While
                        escritor.WriteLine("221 tchau")
                    End Using
                End While
            Catch ex As Exception
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ouvinte.Stop()
        End Sub
    End Class

End Class

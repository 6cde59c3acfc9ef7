Imports System.IO
Imports System.ServiceModel
Imports System.Threading
Imports Ponto4Online
Imports Xunit

''' <summary>
''' O serviço on-line no próprio processo, com o Henry 7x de código 1 (127.0.0.1 por TCP/IP) e o leitor SecBio
''' de código 2, este antes na lista de equipamentos; o sistema principal é um cliente duplex em net.tcp://127.0.0.1/
''' que recolhe o que volta.
''' </summary>
Public Class TrabalhosServicoTestes
    Implements IDisposable

    ''' <summary>
    ''' UseSynchronizationContext False runs the callbacks on WCF threads rather than a captured
    ''' context. Executa blocks the test thread on Fim.WaitOne, so the callbacks must not depend on
    ''' that thread.
    ''' </summary>
    <CallbackBehavior(UseSynchronizationContext:=False)>
    Private Class SistemaPrincipal
        Implements IComunicacaoCallback

        ''' <summary>
        ''' Progress messages in arrival order; the atual and total arguments are not kept.
        ''' </summary>
        Public ReadOnly Progressos As New List(Of String)
        ''' <summary>
        ''' One dictionary per returned row, mapping NomeColuna to ValorColuna; Coluna reads across
        ''' these dictionaries.
        ''' </summary>
        Public ReadOnly Linhas As New List(Of Dictionary(Of String, Object))
        ''' <summary>
        ''' Resposta keeps the previous job's value until the next FimComunicacao replaces it,
        ''' because Limpa does not clear it.
        ''' </summary>
        Public Resposta As RespostaComunicacao
        ''' <summary>
        ''' Andamento is set by the first Progresso and stays set until Limpa. This lets a test know
        ''' a job has started before it cancels that job.
        ''' </summary>
        Public ReadOnly Andamento As New ManualResetEvent(False)
        Public ReadOnly Fim As New ManualResetEvent(False)

        ''' <summary>
        ''' Must run before each job, so that rows, messages or signals from an earlier job cannot
        ''' satisfy the next job's checks.
        ''' </summary>
        Public Sub Limpa()
            Progressos.Clear()
            Linhas.Clear()
            Andamento.Reset()
            Fim.Reset()
        End Sub

        Private Sub Progresso(mensagem As String, atual As Integer, total As Integer) Implements IComunicacaoCallback.Progresso
            Progressos.Add(mensagem)
            Andamento.Set()
        End Sub

        Private Sub LinhaDadosRetorno(celulas() As DadosCelula) Implements IComunicacaoCallback.LinhaDadosRetorno
            ' ToDictionary throws if one row repeats a column name.
            Linhas.Add(celulas.ToDictionary(Function(c) c.NomeColuna, Function(c) c.ValorColuna))
        End Sub

        Private Sub FimComunicacao(resposta As RespostaComunicacao) Implements IComunicacaoCallback.FimComunicacao
            ' Resposta is assigned before Fim is set, so a thread woken by Fim reads the new
            ' response.
            Me.Resposta = resposta
            Fim.Set()
        End Sub

        ''' <summary>
        ''' These callbacks are not observed by the tests and do nothing.
        ''' </summary>
        Private Sub AcessoOnline(dadosAcesso As DadosAcessoOnline) Implements IComunicacaoCallback.AcessoOnline
        End Sub

        Private Sub Mensagem(mensagem As String) Implements IComunicacaoCallback.Mensagem
        End Sub

        Private Sub FuncionarioNaoEncontrado(matricula As String) Implements IComunicacaoCallback.FuncionarioNaoEncontrado
        End Sub

        Private Sub Sincronizou() Implements IComunicacaoCallback.Sincronizou
        End Sub
    End Class

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder, database copy,
    ''' service and channel.
    ''' </summary>
    Private ReadOnly pasta As String = NovaPasta()
    Private ReadOnly relogio As String = Path.Combine(pasta, "dispositivos", "127.0.0.1")
    Private ReadOnly leitor As String = Path.Combine(pasta, "dispositivos", "secbio")
    Private ReadOnly servico As Online
    Private ReadOnly cliente As New ClienteWcfOnline
    Private ReadOnly retorno As New SistemaPrincipal
    Private canal As IServidorComunicacao

    Public Sub New()
        Microsoft.Win32.Registry.SetValue("HKEY_USERS\.DEFAULT\Control Panel\International", "sShortDate", "dd/MM/yyyy")
        Environment.SetEnvironmentVariable("DISPOSITIVOS", Path.GetDirectoryName(relogio))
        CriaBanco("insert into configs (nome, valor) values ('IPServidorManual', 'TRUE')",
                  "insert into equipamentos (id, codigo, tipo, tipo_com, ip, on_line) values (2, 1, 3, 1, '127.0.0.1', 1), (1, 2, 25, 0, '', 1)",
                  "insert into funcionarios (id, nome, n_identificador) values (1, 'Ana', '1001')",
                  "insert into funcionarios_digitais (id, funcionario_id, template) values (1, 1, X'010203')")
        ' psec.dat, Recebidos and both device folders must exist before New Online(pasta), because
        ' the service is rooted there.
        File.Copy(Path.Combine(Application.StartupPath, "..", "psec.dat"), Path.Combine(pasta, "psec.dat"))
        Directory.CreateDirectory(Path.Combine(pasta, "Recebidos"))
        Directory.CreateDirectory(relogio)
        Directory.CreateDirectory(leitor)
        servico = New Online(pasta)
        ' The host must be up before the client connects, so the service starts first and the
        ' channel is created second; each runs in its own joined thread.
        NumaThread(AddressOf servico.Iniciar)
        NumaThread(Sub() canal = cliente.CriarCanalComunicacaoOnline("127.0.0.1", retorno))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose closes the client channel first and then finalizes the service, after every
        ' test.
        cliente.FecharCanalComunicacaoOnline()
        servico.Finalizar()
    End Sub

    ''' <summary>
    ''' Sob o Mono, abrir o ServiceHost ou criar um canal deixa na thread uma TransactionScope, que as conexões
    ''' SQLite abertas depois nela tomariam: isso se faz numa thread à parte.
    ''' </summary>
    Private Shared Sub NumaThread(acao As Action)
        ' An exception caught on the worker thread is rethrown here after Join. A failure in
        ' Iniciar or in channel creation therefore fails the test instead of being lost.
        Dim erro As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    acao()
                                Catch ex As Exception
                                    erro = ex
                                End Try
                            End Sub)
        t.Start()
        t.Join()
        If erro IsNot Nothing Then Throw erro
    End Sub

    ''' <summary>Uma tabela com as colunas nomeadas (tipos os dos valores da primeira linha) e os valores, linha após linha.</summary>
    Private Shared Function Tabela(nome As String, colunas As String, ParamArray valores() As Object) As DataTable
        ' Column types come from the first row's values, so that row must have no Nothing. With
        ' "template_codigo", "1001", "1002" there is one String column, and rows start at values 0
        ' and 1.
        Dim dt As New DataTable(nome)
        Dim nomes() As String = colunas.Split(","c)
        For i As Integer = 0 To nomes.Length - 1
            dt.Columns.Add(nomes(i), valores(i).GetType)
        Next
        For i As Integer = 0 To valores.Length - 1 Step nomes.Length
            ' With 4 columns and 12 values, rows start at indexes 0, 4 and 8, and each takes the
            ' next 4 values.
            dt.Rows.Add(valores.Skip(i).Take(nomes.Length).ToArray)
        Next
        Return dt
    End Function

    ''' <summary>Chama o trabalho e espera o FimComunicacao.</summary>
    Private Function Executa(trabalho As Action) As RespostaComunicacao
        ' Clearing first stops a Fim left over from an earlier job from ending the wait at once.
        retorno.Limpa()
        trabalho()
        ' Waits up to 30 s; if the wait times out, the assertion fails with the text
        ' "FimComunicacao".
        Assert.True(retorno.Fim.WaitOne(30000), "FimComunicacao")
        Return retorno.Resposta
    End Function

    Private Sub Conclui(trabalho As Action)
        Assert.Equal("Comunicação concluída com êxito", Executa(trabalho).Mensagem)
        ' A job counts as done only with the success message and Erro = False together.
        Assert.False(retorno.Resposta.Erro)
    End Sub

    Private Function Memoria(nome As String) As String()
        Return File.ReadAllLines(Path.Combine(relogio, nome))
    End Function

    Private Function Coluna(nome As String) As Object()
        ' Values of one column across every row received, in arrival order; a missing column
        ' throws KeyNotFoundException.
        Return retorno.Linhas.Select(Function(l) l(nome)).ToArray
    End Function

    <Fact>
    Public Sub EnviaDataHoraListasSirenesFeriadosMensagensEFuncoes()
        Conclui(Sub() canal.IniciarEnviarDataHora("1"))
        ' The date sent must lie within the last minute when it is parsed back with the exact
        ' pattern.
        Assert.InRange(Date.ParseExact(Memoria("relogio.txt")(0), "dd/MM/yyyy HH:mm:ss", Nothing), Now.AddMinutes(-1), Now)

        ' 999 = livre e 998 = sem acesso vão sem horário; validade só com as duas datas.
        Dim pessoas As DataTable = Tabela("pessoas", "matricula,horario,verificar_digital,validade_inicio,validade_fim,master,visitante",
                                          "1001", 999, False, Date.MinValue, Date.MinValue, False, False,
                                          "1002", 2, True, #1/1/2026#, #12/31/2026#, True, False,
                                          "1003", 998, False, #1/1/2026#, Date.MinValue, False, True)
        Dim horarios As DataTable = Tabela("horarios", "periodos", "1,2")
        Dim periodos As DataTable = Tabela("periodos", "horario,tolerancia,domingo,segunda,terca,quarta,quinta,sexta,sabado,feriado",
                                           "08:00", 10, False, True, True, True, True, True, False, False)
        Conclui(Sub() canal.IniciarEnviarListaAcesso("1", pessoas, horarios, periodos))
        ' Progress comes in this order: employees, then periods, then schedules.
        Assert.Equal({"Enviando 3 funcionário(s)", "Enviando 1 período(s)", "Enviando 1 horário(s)"}, retorno.Progressos)
        ' Horario 999 becomes 0 with soLiberado, 998 becomes 0 with soSemAcesso, and 2 stays 2
        ' with soHorNormal. 1003 has only a start date, so both validity fields are empty. The
        ' last three fields follow verificar_digital, master and visitante.
        Assert.Equal({"1001;0;soLiberado;;;False;False;False", "1002;2;soHorNormal;01/01/2026 00:00;31/12/2026 00:00;True;True;False", "1003;0;soSemAcesso;;;False;False;True"}, Memoria("acesso.txt"))
        Assert.Equal({"08:00;10;False;True;True;True;True;True;False;False"}, Memoria("periodos.txt"))
        Assert.Equal({"1;1,2"}, Memoria("horarios.txt"))

        Conclui(Sub() canal.IniciarEnviarSirenes("1", Tabela("sirenes", "horario,tempo,domingo,segunda,terca,quarta,quinta,sexta,sabado,feriado", "12:00", 5, False, True, True, True, True, True, True, False)))
        Assert.Equal({"12:00;5;False;True;True;True;True;True;True;False"}, Memoria("sirenes.txt"))
        Conclui(Sub() canal.IniciarEnviarFeriados("1", Tabela("feriados", "data", #12/25/2026#, #1/1/2027#)))
        ' Holidays are written in dd/MM/yyyy order, one per line, as given.
        Assert.Equal({"25/12/2026", "01/01/2027"}, Memoria("feriados.txt"))
        Conclui(Sub() canal.IniciarEnviarMensagensEspecificas("1", Tabela("mensagens", "tempo,linha1,linha2,matriculas,data,todos_dias", 10, "BOM DIA", "BEM VINDO", "1001,1002", #3/2/2026#, True)))
        ' The message date is written with its time, "02/03/2026 00:00".
        Assert.Equal({"10;BOM DIA;BEM VINDO;1001,1002;02/03/2026 00:00;True"}, Memoria("mensagens.txt"))
        Conclui(Sub() canal.IniciarEnviarFuncoes("1", Tabela("funcoes", "ativar,liberar_acesso,mensagem,tempo", True, False, "ALMOCO", 5)))
        Assert.Equal({"True;False;ALMOCO;5"}, Memoria("funcoes.txt"))
    End Sub

    <Fact>
    Public Sub RecebeRegistrosEApagaOsDoRelogio()
        ' O relógio conecta e só então guarda as batidas (as de antes iriam para a importação off-line).
        Dim limite As Date = Now.AddSeconds(10)
        ' Polls every 100 ms, for at most 10 s, until RetornaStatusComunicacao(2) reports a
        ' connection; the file is written only after that.
        While Not canal.RetornaStatusComunicacao(2) AndAlso Now < limite
            Thread.Sleep(100)
        End While
        Thread.Sleep(500)
        ' The first line has no extra fields and comes back with saida False and funcao 255. The
        ' second has "S;0" and comes back with saida True and funcao 0.
        File.WriteAllLines(Path.Combine(relogio, "registros.txt"), {"15/01/2026 08:00;1001", "15/01/2026 12:00;1001;S;0"})

        Conclui(Sub() canal.IniciarReceberRegistros("1"))
        Assert.Equal({#1/15/2026 8:00:00 AM#, #1/15/2026 12:00:00 PM#}, Coluna("datahora"))
        Assert.Equal({"1001", "1001"}, Coluna("matricula"))
        Assert.Equal({False, True}, Coluna("saida"))
        Assert.Equal({CByte(255), CByte(0)}, Coluna("funcao"))
        ' After collection, registros.txt still exists on the device but is empty.
        Assert.Empty(Memoria("registros.txt"))
    End Sub

    <Fact>
    Public Sub DigitaisEnviaListaRecebeEApaga()
        ' As digitais de uma pessoa vêm juntas; o código da digital é a matrícula.
        Conclui(Sub() canal.IniciarEnviarDigitais("1", Tabela("lista", "template,n_identificador,template_codigo,master",
                                                              New Byte() {1, 2, 200}, "1001", "1001", False,
                                                              New Byte() {3}, "1001", "1001", False,
                                                              New Byte() {4, 5}, "1002", "1002", True)))
        Assert.Equal({"Enviando digital 1 de 3", "Enviando digital 2 de 3", "Enviando digital 3 de 3"}, retorno.Progressos)
        ' Each line holds the matricula, the finger index (0 and 1 for the two templates of 1001),
        ' the master flag and the template in encoded form.
        Assert.Equal({"1001;0;0;AQLI", "1001;1;0;Aw==", "1002;0;1;BAU="}, Memoria("digitais.txt"))

        Conclui(Sub() canal.IniciarListarDigitais("1"))
        Assert.Equal({"1001", "1001", "1002"}, Coluna("matricula"))
        Assert.Equal({CByte(0), CByte(1), CByte(0)}, Coluna("dedo"))
        Assert.Equal({False, False, True}, Coluna("master"))

        Conclui(Sub() canal.IniciarReceberDigitais("1", Tabela("lista", "template_codigo", "1001", "1002")))
        Assert.Equal({"1001", "1002"}, Coluna("template_codigo"))
        ' One row comes back per requested code, carrying that person's finger-0 template: {1, 2,
        ' 200} for 1001, not {3}.
        Assert.Equal({New Byte() {1, 2, 200}, New Byte() {4, 5}}, Coluna("template"))

        ' Quem já tem digitais no relógio perde as antigas antes das novas.
        Conclui(Sub() canal.IniciarEnviarDigitais("1", Tabela("lista", "template,n_identificador,template_codigo,master", New Byte() {9}, "1001", "1001", False)))
        ' Both earlier lines for 1001 are gone and its new template is appended after 1002, again
        ' as finger 0.
        Assert.Equal({"1002;0;1;BAU=", "1001;0;0;CQ=="}, Memoria("digitais.txt"))

        Conclui(Sub() canal.IniciarApagarDigitais("1", Tabela("lista", "template_codigo", "1002")))
        Assert.Equal({"1001;0;0;CQ=="}, Memoria("digitais.txt"))
        Conclui(Sub() canal.IniciarApagarTodasDigitais("1"))
        ' The file remains but is empty.
        Assert.Empty(Memoria("digitais.txt"))
    End Sub

    <Fact>
    Public Sub Orion6EmpregadorFuncionariosEColetaDoAfd()
        Conclui(Sub() canal.IniciarEnviarEmpregadorOrion6("1", Tabela("empregador", "razao_social,local,documento,cei,tipo", "EMPRESA", "PORTO ALEGRE", "12345678000199", "", CByte(0))))
        ' The numeric tipo 0 is written as the text "Sid_empre_cgc".
        Assert.Equal({"EMPRESA", "PORTO ALEGRE", "12345678000199", "", "Sid_empre_cgc"}, Memoria("empregador.txt"))

        ' "E" apaga só quem o relógio tem; todos voltam em envio_ok.
        File.WriteAllLines(Path.Combine(relogio, "usuarios.txt"), {"333;3003;CARLOS;False"})
        Conclui(Sub() canal.IniciarEnviarFuncionariosOrion6("1", Tabela("funcionarios", "matriculas,nome,pis,verificar_digital,operacao",
                                                                         "1001", "ANA", "111", True, "I",
                                                                         "3003", "CARLOS", "333", False, "E",
                                                                         "4004", "DORA", "444", False, "E")))
        ' Every row sent returns its pis, including 4004, which the device never had.
        Assert.Equal({"111", "333", "444"}, Coluna("pis"))
        ' The exclusion removed 3003's line, and the inclusion wrote 1001 as
        ' "pis;matricula;nome;flag".
        Assert.Equal({"111;1001;ANA;True"}, Memoria("usuarios.txt"))

        ' Sem data, o AFD inteiro; com data, do dia em diante. O arquivo temporário some.
        Dim afd() As String = {"0000000013150120260800012345678901", "0000000023160120260800012345678901"}
        File.WriteAllLines(Path.Combine(relogio, "afd.txt"), afd)
        Conclui(Sub() canal.IniciarReceberRegistrosOrion6("1", Nothing))
        ' With Nothing as the date, every AFD line returns, one row per line, in file order.
        Assert.Equal(afd, Coluna("linha"))
        Conclui(Sub() canal.IniciarReceberRegistrosOrion6("1", #1/16/2026#))
        Assert.Equal({afd(1)}, Coluna("linha"))
        ' The temporary AFD file in the service folder is removed once the collection ends.
        Assert.False(File.Exists(Path.Combine(pasta, "AFD1.txt")))
    End Sub

    <Fact>
    Public Sub SecBioCapturaConfereECancela()
        File.WriteAllText(Path.Combine(leitor, "configuracao.txt"), "seguranca=5")
        ' The reader's configuration text is returned exactly as stored.
        Assert.Equal("seguranca=5", canal.RetornarConfiguracaoSecBio())

        File.WriteAllLines(Path.Combine(leitor, "amostra.txt"), {"80;AQID", "70;BAUG"})
        Dim digital As BiometriaSecullum.TemplateScanner = canal.CapturarUmaDigital(New Byte() {1, 2, 3}, False)
        Assert.False(digital.Falha)
        Assert.Equal(80, digital.Qualidade)
        ' The capture returns the quality of the first sample and a template equal to the compared
        ' {1, 2, 3}, with no failure.
        Assert.Equal(New Byte() {1, 2, 3}, digital.Template)
        Assert.True(canal.ConferirDigital(digital.Template, 1))
        Assert.False(canal.ConferirDigital(New Byte() {9}, 1))

        ' Assíncrona, com outro dedo que não o comparado.
        digital = canal.EndCapturarUmaDigital(canal.BeginCapturarUmaDigital(New Byte() {1, 2, 3}, False, Nothing, Nothing))
        Assert.Equal("Digital não confere", digital.MensagemFalha)
        ' The async capture gets {4, 5, 6}, which differs from the compared {1, 2, 3}.
        ' MensagemFalha is set, but Template still carries the captured bytes.
        Assert.Equal(New Byte() {4, 5, 6}, digital.Template)

        ' Sem dedo no leitor, a captura espera até ser cancelada. Sob o Mono um canal só leva uma chamada por
        ' vez: o cancelamento vai por outro canal.
        Dim captura As IAsyncResult = canal.BeginCapturarUmaDigital(Nothing, False, Nothing, Nothing)
        Dim outro As New ClienteWcfOnline
        Dim cancela As IServidorComunicacao = Nothing
        NumaThread(Sub() cancela = outro.CriarCanalComunicacaoOnline("127.0.0.1", retorno))
        ' The cancel is sent again every 500 ms until the capture's wait handle signals, so a
        ' cancel that arrives before the capture starts waiting cannot hang the test.
        Do
            cancela.CancelarCapturarUmaDigital()
        Loop Until captura.AsyncWaitHandle.WaitOne(500)
        ' The extra channel is closed before EndCapturarUmaDigital collects the cancelled result.
        outro.FecharCanalComunicacaoOnline()
        digital = canal.EndCapturarUmaDigital(captura)
        Assert.True(digital.Falha)
        Assert.Equal("Captura cancelada", digital.MensagemFalha)
    End Sub

    <Fact>
    Public Sub CancelarEncerraOTrabalhoSemFimComunicacao()
        ' A digital 9999 não está no relógio: o serviço tenta por 5 s e terminaria com erro.
        retorno.Limpa()
        canal.IniciarReceberDigitais("1", Tabela("lista", "template_codigo", "9999"))
        ' Waiting for the first Progresso, for up to 10 s, proves the job is running before
        ' Cancelar is sent.
        Assert.True(retorno.Andamento.WaitOne(10000))
        canal.Cancelar()
        ' 7 s is longer than the 5 s the service keeps trying, so a cancelled job must end without
        ' any FimComunicacao.
        Assert.False(retorno.Fim.WaitOne(7000))

        ' A later job on the same channel must still complete, so cancelling leaves the service
        ' and the channel usable.
        Conclui(Sub() canal.IniciarListarDigitais("1"))
    End Sub

End Class

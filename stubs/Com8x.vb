' Stand-in for the time clock library (Com8x, reached as Secullum.Com8x too) and the USB fingerprint
' scanners. No protocol: a device's memory is the folder dispositivos\<key>\ (root: the environment
' variable DISPOSITIVOS, else "dispositivos" beside the running executable; key: IPRemoto, else
' PortaRemota, else "usb"). Connecting to a key with no folder fails as a device that does not answer.
' Plain text files (UTF-8), written by the program or by hand:
'   registros.txt     AFD lines, NSR in the first 9 characters and record type in the 10th (header
'                     and trailer, NSR 0 and 999999999, are left out)
'   funcionarios.txt  Pis;Cpf;Referencias;Nome;VerificaBiometria(S/N), one employee a line
'   digitais.txt      n_identificador;dedo;template in Base64, one finger a line
'   usuarios.txt      Nome;CPF;SenhaAcesso;CartaoMenu;Empregador;Colaboradores;Configuracoes;DataHora;
'                     Eventos;GerenciarDados (True/False), one operator user a line (at most 8)
'   empregador.txt, configuracoes.txt, datahora.txt
'                     Campo=Valor lines, one for each field of sDadosEmpregador, sDadosConfigs,
'                     sDadosDataHora (dates dd/MM/yyyy HH:mm:ss). The clock runs on from the
'                     DataHora written, counted from the file's last write. Usuario and SenhaUsuario
'                     in configuracoes.txt, when set, must match the ones Conectar is given.
'   status.txt        Descrição=Valor lines; the line "Impressora=..." is the printer status
' File mode (SalvarEmArquivo): employees (with the action I/A/E first) and the employer are appended
' to CaminhoArquivo instead. The USB scanner is the folder dispositivos\scanner\: each capture takes
' the first line of amostra.txt (qualidade;template in Base64) and removes it.
Imports System.Data
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Text

Namespace Galnelia.Com8x

    Public Interface IDigitais8x
        Sub ApagaDigital(ByVal matricula As String, ByVal dedo As Byte, ByVal tipoBiometria As Byte)
        Function SalvaDigital(ByVal matricula As String, ByVal dedo As Byte, ByVal template() As Byte, ByVal tipoBiometria As Byte) As Boolean
        Function RetornaDigitaisFuncionario(ByVal matricula As String, ByVal tipoBiometria As Byte) As DataTable
    End Interface

    Public Module modPRINCIPAL

        Public Function TiraZerosEsquerda(ByVal texto As String) As String
            Return ("" & texto).Trim().TrimStart("0"c)
        End Function

        Public Function Somente_Numeros(ByVal texto As String) As String
            Dim ret As New StringBuilder
            For Each c As Char In "" & texto
                If c >= "0"c AndAlso c <= "9"c Then ret.Append(c)
            Next
            Return ret.ToString
        End Function

        ' A device's folder: dispositivos\<key>\ under DISPOSITIVOS, else beside the executable.
        Friend Function PastaDispositivo(ByVal chave As String) As String
            Dim raiz As String = Environment.GetEnvironmentVariable("DISPOSITIVOS")
            If String.IsNullOrEmpty(raiz) Then raiz = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dispositivos")
            Return Path.Combine(raiz, chave)
        End Function

        ' A USB scanner sample: the first line of scanner\amostra.txt, taken out of the file.
        Friend Function CapturaAmostra(ByVal qualidadeMinima As Integer, ByVal templateComparar() As Byte) As Comunicacao8x.TemplateScanner

            Dim amostra As New Comunicacao8x.TemplateScanner
            Dim arquivo As String = Path.Combine(PastaDispositivo("scanner"), "amostra.txt")
            Dim linhas As New List(Of String)

            If File.Exists(arquivo) Then linhas = File.ReadAllLines(arquivo).Where(Function(l) l.Trim <> "").ToList

            If linhas.Count = 0 Then
                amostra.Falha = True
                amostra.MensagemFalha = "Nenhuma digital foi capturada pelo leitor"
                Return amostra
            End If

            Dim campos() As String = linhas(0).Split(";"c)
            linhas.RemoveAt(0)
            File.WriteAllLines(arquivo, linhas.ToArray)

            amostra.Qualidade = CInt(campos(0))
            amostra.Template = Convert.FromBase64String(campos(1).Trim)

            If amostra.Qualidade < qualidadeMinima Then
                amostra.Falha = True
                amostra.MensagemFalha = String.Format("A qualidade da digital ({0}) é menor que a mínima ({1}). Coloque o dedo novamente.", amostra.Qualidade, qualidadeMinima)
            ElseIf templateComparar IsNot Nothing AndAlso Not templateComparar.SequenceEqual(amostra.Template) Then
                ' In the sample file the same finger gives the same template.
                amostra.Falha = True
                amostra.MensagemFalha = "A digital capturada não confere com a anterior. Coloque o mesmo dedo."
            End If

            Return amostra

        End Function

    End Module

    Public Class Comunicacao8x

        Public Enum ResultadoConectar
            Sucesso = 0
            RetornoOK = 0
            ComunicacaoExito = 0
            ErroIpNaoInformado = 1
            ErroPortaNaoInformada = 2
            ErroNaoConectou = 3
            ConsultaCancelada = 4
            FalhaAutenticacao = 5
            ComunicacaoOnlineJaIniciada = 6
        End Enum

        Public Enum ResultadoComunicacao
            Sucesso = 0
            RetornoOK = 0
            OK = 0
            ComunicacaoExito = 0
            ErroConectar = 1
            FalhaEnviarDados = 2
            FalhaReceberDados = 3
            DadosInsuficientes = 4
            ErroComunicacao = 5
            RespostaInvalida = 6
            FalhaDecodificarDados = 7
            MaximoUsuarios = 8
            CeiInvalido = 9
            ConsultaCancelada = 10
            Cancelado = 10
            ProcessoCancelado = 10
            ProcessoCanceladoPeloUsuario = 10
            CartaoNaoCadastrado = 11
            DadosFuncionariosFaltando = 12
            FuncionarioSemIdentificador = 12
            OperacaoNaoSuportada = 12
            ErroEnvioAlgunsFuncionarios = 13
            DigitalJaExiste = 14
            UsuarioSemPermissao = 15
            ErroAFD = 16
        End Enum

        Public Enum ModeloEquipamento
            Prisma = 0
            Galnelia = 1
            GalneliaMesaInteligente = 2
            GalneliaPrisma = 3
            Primme = 4
            Primme_Acesso = 4
            SuperFacil = 5
            Super_Facil = 5
            PrimmeSuperFacil = 6
            Primme_SuperFacil = 6
            PrimmeSF = 6
            Hexa = 7
            Hexa_Secullum = 7
            Hexa_Fator = 7
        End Enum

        Public Enum TipoComunicacao
            USB = 0
            Serial_COM1 = 1
            SERIAL = 1
            TCPIP = 2
            TCP = 2
            GalneliaWeb = 3
            Serial_COM2 = 4
            WiFiHexa = 5
        End Enum

        Public Enum ModoTcp
            Cliente = 0
            Servidor = 1
            AguardandoConexao = 1
        End Enum

        Public Enum TipoBiometria
            SemBiometria = 0
            Morpho = 1
            LCap = 2
            Biosec = 3
            B1000 = 3
            Futronics = 4
            U_are_U_4500 = 5
            Suprema = 6
        End Enum

        Public Enum TipoRecebimento
            Inicial = 0
            Alternativa = 1
            Endereco = 2
        End Enum

        Public Enum TipoStatus
            Hexa = 0
            Completo = 1
            Impressora = 2
        End Enum

        Public Enum TipoAcaoUsuario
            Incluir = 0
            Alterar = 1
            Excluir = 2
        End Enum

        <Serializable()> Public Structure sDadosConfigs
            Public Serial As String
            Public MensagemDisplay As String
            Public SenhaMenu As String
            Public Volume As Decimal
            Public TipoCorte As String
            Public LayoutTeclado As String
            Public GerenciamentoInteligente As Boolean
            Public StatusOn As Boolean
            Public EventosOn As Boolean
            Public UltimoNsr As String
            Public PortaTcp As String
            Public MascaraSubrede As String
            Public Gateway As String
            Public Dns As String
            Public EnderecoMac As String
            Public ConexaoSegura As Boolean
            Public IpConexaoSegura As String
            Public VelocidadeComunicacaoSerial As String
            Public TipoLeitora As String
            Public ModuloBiometrico As Integer
            Public HabilitaTeclado As Boolean
            Public HabilitaBeepTeclado As Boolean
            Public BioSensibilidade As Integer
            Public BioSeguranca As Integer
            Public BioQualidade As Integer
            Public BioMinimoQualidade As Integer
            Public BioModoRapido As Integer
            Public BioAmbienteExterno As Boolean
            Public BioAutoOn As Boolean
            Public Bio1N As Boolean
            Public HabilitaHorarioVerao As Boolean
            Public HorarioVeraoInicio As String
            Public HorarioVeraoFim As String
            Public SalvarEnvioEmArquivoTexto As Boolean
            Public DesativarIcmp As Boolean
            Public NaoTemConfiguracaoCorte As Boolean
            Public ComunicandoViaWiFi As Boolean
            Public Usuario As String
            Public SenhaUsuario As String
            Public UltimoEnderecoMemoria As String
            Public TipoRecebimento As String
            Public ModoTcp As String
            Public IpServidor As String
            Public GravarLogs As Boolean
        End Structure

        <Serializable()> Public Structure sDadosDataHora
            Public DataHora As Date
            Public VeraoInicio As Date
            Public VeraoFim As Date
        End Structure

        <Serializable()> Public Structure sDadosUsuario
            Public Nome As String
            Public Pis As String
            Public Referencias As String
            Public QuantReferencias As Integer
            Public Acao As TipoAcaoUsuario
            Public VerificaBiometria As Boolean
            Public Cpf As String
        End Structure

        <Serializable()> Public Structure sDadosEmpregador
            Public RazaoSocial As String
            Public Local As String
            Public CNPJ_CPF As String
            Public CEI As String
            Public UsaCPF As Boolean
        End Structure

        <Serializable()> Public Class DadosUsuarioHexa
            Public Nome As String
            Public CPF As String
            Public SenhaAcesso As String
            Public CartaoMenu As String
            Public Empregador As Boolean
            Public Colaboradores As Boolean
            Public Configuracoes As Boolean
            Public DataHora As Boolean
            Public Eventos As Boolean
            Public GerenciarDados As Boolean
        End Class

        <Serializable()> Public Class TemplateScanner
            Public Falha As Boolean
            Public MensagemFalha As String
            Public Imagem As Image
            Public Qualidade As Integer
            Public Template() As Byte
        End Class

        Public Event Mensagem(ByVal mensagem As String)
        Public Event FuncionarioNaoEncontrado(ByVal matricula As String)
        Public Event Sincronizou()

        Public IPRemoto As String
        Public PortaRemota As UShort
        Public DesativarICMP As Boolean
        Public Modelo As ModeloEquipamento
        Public Usuario As String
        Public SenhaUsuario As String
        Public ModoComunicacaoTcp As ModoTcp
        Public IpServidor As String
        Public TipoDeComunicacao As TipoComunicacao
        Public EhAgendamento As Boolean
        Public TipoDeBiometria As TipoBiometria
        Public CadastroDigitais As IDigitais8x
        Public IndiceMsgGalnelia As String
        Public UsaPortaria671 As Boolean
        Public GravarLogComunicacao As Boolean
        Public SalvarEmArquivo As Boolean
        Public CaminhoArquivo As String

        Private Const FormatoData As String = "dd/MM/yyyy HH:mm:ss"
        Private Shared ReadOnly CamposUsuario() As String = {"Nome", "CPF", "SenhaAcesso", "CartaoMenu", "Empregador", "Colaboradores", "Configuracoes", "DataHora", "Eventos", "GerenciarDados"}

        ' Folder of the connected device (Nothing = not connected).
        Private _pasta As String
        ' Set by CancelarComunicacao (from another thread) until the next Desconectar.
        Private _cancelado As Boolean

        Public Sub New()
        End Sub

        Public Function Conectar() As ResultadoConectar

            _pasta = Nothing

            If _cancelado Then Return ResultadoConectar.ConsultaCancelada

            If Not SalvarEmArquivo Then

                If TipoDeComunicacao = TipoComunicacao.TCPIP OrElse TipoDeComunicacao = TipoComunicacao.GalneliaWeb OrElse TipoDeComunicacao = TipoComunicacao.WiFiHexa Then
                    If String.IsNullOrEmpty(IPRemoto) Then Return ResultadoConectar.ErroIpNaoInformado
                    If PortaRemota = 0 Then Return ResultadoConectar.ErroPortaNaoInformada
                End If

                Dim pasta As String = PastaDispositivo(If(Not String.IsNullOrEmpty(IPRemoto), IPRemoto, If(PortaRemota > 0, PortaRemota.ToString, "usb")))

                If Not Directory.Exists(pasta) Then Return ResultadoConectar.ErroNaoConectou

                Dim configs As Dictionary(Of String, String) = LerCampos(Path.Combine(pasta, "configuracoes.txt"))

                If configs.ContainsKey("Usuario") AndAlso configs("Usuario") <> "" Then
                    If configs("Usuario") <> Usuario OrElse Not configs.ContainsKey("SenhaUsuario") OrElse configs("SenhaUsuario") <> SenhaUsuario Then
                        Return ResultadoConectar.FalhaAutenticacao
                    End If
                End If

                _pasta = pasta

            End If

            RaiseEvent Sincronizou()

            Return ResultadoConectar.Sucesso

        End Function

        ' The on-line link already open to the device: here the device is the same folder.
        Public Function Conectar(ByVal stream As Stream) As ResultadoConectar
            Return Conectar()
        End Function

        Public Sub Desconectar()
            _pasta = Nothing
            _cancelado = False
        End Sub

        Public Sub CancelarComunicacao()
            _cancelado = True
        End Sub

        Public Sub EsperaTentativaComunicacao(ByVal segundos As Integer)
            Dim limite As Date = Now.AddSeconds(segundos)
            While Now < limite AndAlso Not _cancelado
                Threading.Thread.Sleep(50)
            End While
        End Sub

        Public Function EnviaDataEHora(ByVal dados As sDadosDataHora) As ResultadoComunicacao
            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            File.WriteAllLines(Arquivo("datahora.txt"), TextoCampos(dados))
            Return ResultadoComunicacao.Sucesso
        End Function

        Public Function RecebeDataEHora(ByRef dados As sDadosDataHora) As ResultadoComunicacao
            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            Dim caminho As String = Arquivo("datahora.txt")
            Dim caixa As ValueType = New sDadosDataHora
            PreencheCampos(caixa, LerCampos(caminho))
            dados = DirectCast(caixa, sDadosDataHora)

            ' The clock runs on from the file's last write; with no date written it is the machine's.
            If dados.DataHora = Date.MinValue Then
                dados.DataHora = Now
            Else
                dados.DataHora = dados.DataHora.Add(Now - File.GetLastWriteTime(caminho))
            End If

            Return ResultadoComunicacao.Sucesso
        End Function

        Public Function EnviaUsuario(ByVal lista() As sDadosUsuario, ByRef listaErro As List(Of String)) As ResultadoComunicacao

            If SalvarEmArquivo Then
                If _cancelado Then Return ResultadoComunicacao.ProcessoCancelado
                For Each usuario As sDadosUsuario In lista
                    File.AppendAllText(CaminhoArquivo, "IAE".Substring(usuario.Acao, 1) & ";" & LinhaFuncionario(usuario) & vbCrLf)
                Next
                Return ResultadoComunicacao.Sucesso
            End If

            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            Dim funcionarios As List(Of String) = Linhas(Arquivo("funcionarios.txt"))
            Dim houveErro As Boolean = False

            Try
                For Each usuario As sDadosUsuario In lista

                    If _cancelado Then Return ResultadoComunicacao.ProcessoCancelado

                    Dim chave As String = ChaveFuncionario(usuario.Pis, usuario.Cpf)
                    Dim indice As Integer = funcionarios.FindIndex(Function(l) ChaveFuncionario(l.Split(";"c)(0), l.Split(";"c)(1)) = chave)
                    Dim motivo As String = Nothing

                    If chave = "" Then
                        motivo = "identificação não informada"
                    ElseIf usuario.Acao = TipoAcaoUsuario.Incluir Then
                        If indice >= 0 Then motivo = "já cadastrado no equipamento" Else funcionarios.Add(LinhaFuncionario(usuario))
                    ElseIf indice < 0 Then
                        motivo = "não cadastrado no equipamento"
                    ElseIf usuario.Acao = TipoAcaoUsuario.Alterar Then
                        funcionarios(indice) = LinhaFuncionario(usuario)
                    Else
                        funcionarios.RemoveAt(indice)
                    End If

                    If motivo IsNot Nothing Then
                        houveErro = True
                        listaErro.Add(String.Format("{0} {1} ({2}): {3}", If(UsaPortaria671, "CPF", "PIS"), If(UsaPortaria671, usuario.Cpf, usuario.Pis), usuario.Nome, motivo))
                    End If

                Next
            Finally
                File.WriteAllLines(Arquivo("funcionarios.txt"), funcionarios.ToArray)
            End Try

            Return If(houveErro, ResultadoComunicacao.ErroEnvioAlgunsFuncionarios, ResultadoComunicacao.Sucesso)

        End Function

        Public Function EnviaEmpregador(ByRef dados As sDadosEmpregador) As ResultadoComunicacao

            If SalvarEmArquivo Then
                If _cancelado Then Return ResultadoComunicacao.ProcessoCancelado
                File.AppendAllText(CaminhoArquivo, String.Join(vbCrLf, TextoCampos(dados)) & vbCrLf)
                Return ResultadoComunicacao.Sucesso
            End If

            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            File.WriteAllLines(Arquivo("empregador.txt"), TextoCampos(dados))
            Return ResultadoComunicacao.Sucesso

        End Function

        Public Function EnviaConfiguracoes(ByRef dados As sDadosConfigs) As ResultadoComunicacao
            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            File.WriteAllLines(Arquivo("configuracoes.txt"), TextoCampos(dados))
            Return ResultadoComunicacao.Sucesso
        End Function

        Public Function RecebeConfiguracoes(ByRef dados As sDadosConfigs) As ResultadoComunicacao
            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            Dim caixa As ValueType = New sDadosConfigs
            PreencheCampos(caixa, LerCampos(Arquivo("configuracoes.txt")))
            dados = DirectCast(caixa, sDadosConfigs)
            dados.UltimoNsr = UltimoNsr().ToString
            Return ResultadoComunicacao.Sucesso
        End Function

        Public Function RecebeStatus(ByVal consulta As TipoStatus, ByRef status As String) As ResultadoComunicacao
            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            Dim linhasStatus As List(Of String) = Linhas(Arquivo("status.txt"))

            Select Case consulta
                Case TipoStatus.Hexa
                    status = UltimoNsr().ToString
                Case TipoStatus.Impressora
                    status = ""
                    For Each campo As KeyValuePair(Of String, String) In LerCampos(Arquivo("status.txt"))
                        If campo.Key.Equals("Impressora", StringComparison.OrdinalIgnoreCase) Then status = campo.Value
                    Next
                Case Else
                    linhasStatus.Add("Último NSR=" & UltimoNsr())
                    linhasStatus.Add("Funcionários=" & Linhas(Arquivo("funcionarios.txt")).Count)
                    linhasStatus.Add("Digitais=" & Linhas(Arquivo("digitais.txt")).Count)
                    status = String.Join(vbCrLf, linhasStatus.ToArray)
            End Select

            Return ResultadoComunicacao.Sucesso
        End Function

        ''' <summary>
        ''' AFD lines from memory, each ending in CR LF. Inicial: NSRs valor to valor + quantReceber - 1.
        ''' Alternativa: the first quantReceber records with NSR from valor on. In both,
        ''' somenteRegistrosPonto keeps only punches (type 3). Endereco: the one record at address
        ''' valor; a record takes its length + 4 (the first is at address 1), so valor + Len(registros)
        ''' + 2 is the address of the next. fim = True when no record follows this packet.
        ''' </summary>
        Public Function RecebeRegistros(ByVal quantReceber As Integer, ByVal valor As Integer, ByVal tipo As TipoRecebimento, ByVal somenteRegistrosPonto As Boolean, ByRef registros As String, ByRef fim As Boolean, Optional ByVal validarCrc As Boolean = False) As ResultadoComunicacao
            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            Dim memoria As List(Of String) = RegistrosDaMemoria()
            Dim pacote As New List(Of String)

            If tipo = TipoRecebimento.Endereco Then
                Dim endereco As Integer = 1
                fim = True
                For i As Integer = 0 To memoria.Count - 1
                    If endereco >= valor Then
                        pacote.Add(memoria(i))
                        fim = (i = memoria.Count - 1)
                        Exit For
                    End If
                    endereco += memoria(i).Length + 4
                Next
            Else
                ' Punches only (type 3 records).
                If somenteRegistrosPonto Then memoria = memoria.Where(Function(l) l(9) = "3"c).ToList

                Dim limite As Integer
                If tipo = TipoRecebimento.Alternativa Then
                    pacote = memoria.Where(Function(l) Nsr(l) >= valor).Take(quantReceber).ToList
                    limite = If(pacote.Count > 0, Nsr(pacote.Last) + 1, valor)
                Else
                    pacote = memoria.Where(Function(l) Nsr(l) >= valor AndAlso Nsr(l) < valor + quantReceber).ToList
                    limite = valor + quantReceber
                End If
                fim = Not memoria.Any(Function(l) Nsr(l) >= limite)
            End If

            If validarCrc AndAlso Not pacote.All(AddressOf CrcValido) Then Return ResultadoComunicacao.ErroAFD

            registros = String.Concat(pacote.Select(Function(l) l & vbCrLf))
            Return ResultadoComunicacao.Sucesso
        End Function

        Public Function ReceberListaUsuarios(ByRef lista() As DadosUsuarioHexa) As ResultadoComunicacao
            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            lista = Usuarios().ToArray
            Return ResultadoComunicacao.Sucesso
        End Function

        Public Function IncluirUsuario(ByVal usuario As DadosUsuarioHexa) As ResultadoComunicacao
            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            Dim lista As List(Of DadosUsuarioHexa) = Usuarios()
            If lista.Count >= 8 Then Return ResultadoComunicacao.MaximoUsuarios
            If IndiceUsuario(lista, usuario) >= 0 Then Return ResultadoComunicacao.FalhaEnviarDados

            lista.Add(usuario)
            GravaUsuarios(lista)
            Return ResultadoComunicacao.Sucesso
        End Function

        Public Function AlterarUsuario(ByVal usuario As DadosUsuarioHexa) As ResultadoComunicacao
            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            Dim lista As List(Of DadosUsuarioHexa) = Usuarios()
            Dim indice As Integer = IndiceUsuario(lista, usuario)
            If indice < 0 Then Return ResultadoComunicacao.CartaoNaoCadastrado

            lista(indice) = usuario
            GravaUsuarios(lista)
            Return ResultadoComunicacao.Sucesso
        End Function

        Public Function ExcluirUsuario(ByVal usuario As DadosUsuarioHexa) As ResultadoComunicacao
            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            Dim lista As List(Of DadosUsuarioHexa) = Usuarios()
            Dim indice As Integer = IndiceUsuario(lista, usuario)
            If indice < 0 Then Return ResultadoComunicacao.CartaoNaoCadastrado

            lista.RemoveAt(indice)
            GravaUsuarios(lista)
            Return ResultadoComunicacao.Sucesso
        End Function

        Public Function ReceberListaDigitais(ByRef lista() As String, Optional ByVal quantidadeDePacotesPorVez As Integer = 0) As ResultadoComunicacao
            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            lista = Linhas(Arquivo("digitais.txt")).Select(Function(l) l.Split(";"c)(0)).Distinct.ToArray
            Return ResultadoComunicacao.Sucesso
        End Function

        ' Takes the stored prints to the device (an employee's prints replace those the device holds).
        Public Function EnviaDigitais(ByVal lista() As String) As ResultadoComunicacao
            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            Dim digitais As List(Of String) = Linhas(Arquivo("digitais.txt"))
            Dim semIdentificador As Boolean = False

            Try
                For i As Integer = 0 To lista.Length - 1

                    If _cancelado Then Return ResultadoComunicacao.Cancelado

                    Dim matricula As String = lista(i)
                    If String.IsNullOrEmpty(matricula) Then
                        semIdentificador = True
                        Continue For
                    End If

                    RaiseEvent Mensagem(String.Format("Enviando digitais do funcionário {0} ({1} de {2})...", matricula, i + 1, lista.Length))

                    Dim tabela As DataTable = CadastroDigitais.RetornaDigitaisFuncionario(matricula, CByte(TipoDeBiometria))
                    If tabela.Rows.Count = 0 Then Continue For

                    digitais.RemoveAll(Function(l) l.Split(";"c)(0) = matricula)
                    For Each linha As DataRow In tabela.Rows
                        digitais.Add(matricula & ";" & CByte(linha("dedo")) & ";" & Convert.ToBase64String(DirectCast(linha("template"), Byte())))
                    Next

                Next
            Finally
                File.WriteAllLines(Arquivo("digitais.txt"), digitais.ToArray)
            End Try

            Return If(semIdentificador, ResultadoComunicacao.FuncionarioSemIdentificador, ResultadoComunicacao.Sucesso)
        End Function

        ' Brings the device's prints into the database, finger by finger.
        Public Function RecebeDigitais(ByVal lista() As String) As ResultadoComunicacao
            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            Dim digitais As List(Of String) = Linhas(Arquivo("digitais.txt"))

            For i As Integer = 0 To lista.Length - 1

                If _cancelado Then Return ResultadoComunicacao.Cancelado

                Dim matricula As String = lista(i)
                RaiseEvent Mensagem(String.Format("Recebendo digitais do funcionário {0} ({1} de {2})...", matricula, i + 1, lista.Length))

                For Each linha As String In digitais.Where(Function(l) l.Split(";"c)(0) = matricula)
                    Dim campos() As String = linha.Split(";"c)
                    CadastroDigitais.ApagaDigital(matricula, CByte(campos(1)), CByte(TipoDeBiometria))
                    If Not CadastroDigitais.SalvaDigital(matricula, CByte(campos(1)), Convert.FromBase64String(campos(2)), CByte(TipoDeBiometria)) Then
                        RaiseEvent FuncionarioNaoEncontrado(matricula)
                        Exit For
                    End If
                Next

            Next

            Return ResultadoComunicacao.Sucesso
        End Function

        Public Function ApagarDigitais(ByVal lista() As String) As ResultadoComunicacao
            Dim r As ResultadoComunicacao = Estado()
            If r <> ResultadoComunicacao.Sucesso Then Return r

            Dim digitais As List(Of String) = Linhas(Arquivo("digitais.txt"))
            Dim semIdentificador As Boolean = False

            Try
                For i As Integer = 0 To lista.Length - 1

                    If _cancelado Then Return ResultadoComunicacao.Cancelado

                    Dim matricula As String = lista(i)
                    If String.IsNullOrEmpty(matricula) Then
                        semIdentificador = True
                        Continue For
                    End If

                    RaiseEvent Mensagem(String.Format("Apagando digitais do funcionário {0} ({1} de {2})...", matricula, i + 1, lista.Length))
                    digitais.RemoveAll(Function(l) l.Split(";"c)(0) = matricula)

                Next
            Finally
                File.WriteAllLines(Arquivo("digitais.txt"), digitais.ToArray)
            End Try

            Return If(semIdentificador, ResultadoComunicacao.FuncionarioSemIdentificador, ResultadoComunicacao.Sucesso)
        End Function

        ' USB scanner: there is no finger to centre; the sample comes from scanner\amostra.txt.
        Public Function CapturaScannerSuprema(ByVal qualidadeMinima As Integer, ByVal detectarCentroDedo As Boolean, ByVal templateComparar() As Byte) As TemplateScanner
            Return CapturaAmostra(qualidadeMinima, templateComparar)
        End Function

#Region "Memória do equipamento"

        Private Function Estado() As ResultadoComunicacao
            If _cancelado Then Return ResultadoComunicacao.ProcessoCancelado
            If _pasta Is Nothing Then Return ResultadoComunicacao.ErroConectar
            Return ResultadoComunicacao.Sucesso
        End Function

        Private Function Arquivo(ByVal nome As String) As String
            Return Path.Combine(_pasta, nome)
        End Function

        Private Shared Function Linhas(ByVal caminho As String) As List(Of String)
            If Not File.Exists(caminho) Then Return New List(Of String)
            Return File.ReadAllLines(caminho).Where(Function(l) l.Trim <> "").ToList
        End Function

        Private Shared Function LerCampos(ByVal caminho As String) As Dictionary(Of String, String)
            Dim campos As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each linha As String In Linhas(caminho)
                Dim i As Integer = linha.IndexOf("="c)
                If i > 0 Then campos(linha.Substring(0, i).Trim) = linha.Substring(i + 1).Trim
            Next
            Return campos
        End Function

        ' "Campo=Valor" for each public field of the structure.
        Private Shared Function TextoCampos(ByVal dados As Object) As String()
            Return dados.GetType.GetFields.Select(Function(f) f.Name & "=" & Texto(f.GetValue(dados))).ToArray
        End Function

        ' Fills the boxed structure with the fields read (boxed as ValueType: VB copies a boxed Object).
        Private Shared Sub PreencheCampos(ByVal dados As ValueType, ByVal campos As Dictionary(Of String, String))
            For Each f As Reflection.FieldInfo In dados.GetType.GetFields
                If campos.ContainsKey(f.Name) Then f.SetValue(dados, Valor(campos(f.Name), f.FieldType))
            Next
        End Sub

        Private Shared Function Texto(ByVal valor As Object) As String
            If TypeOf valor Is Date Then Return If(CDate(valor) = Date.MinValue, "", CDate(valor).ToString(FormatoData, CultureInfo.InvariantCulture))
            Return Convert.ToString(valor, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Valor(ByVal texto As String, ByVal tipo As Type) As Object
            If tipo Is GetType(String) Then Return texto
            If texto = "" Then Return Activator.CreateInstance(tipo)
            If tipo Is GetType(Date) Then Return Date.ParseExact(texto, {FormatoData, "dd/MM/yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None)
            Return Convert.ChangeType(texto, tipo, CultureInfo.InvariantCulture)
        End Function

        ' Employees are identified by the CPF under Portaria 671, else by the PIS.
        Private Function ChaveFuncionario(ByVal pis As String, ByVal cpf As String) As String
            Return If(UsaPortaria671, Somente_Numeros(cpf), TiraZerosEsquerda(pis))
        End Function

        Private Shared Function LinhaFuncionario(ByVal usuario As sDadosUsuario) As String
            Return String.Join(";", {usuario.Pis, usuario.Cpf, usuario.Referencias, usuario.Nome, If(usuario.VerificaBiometria, "S", "N")})
        End Function

        ' The AFD records in memory (header and trailer left out).
        Private Function RegistrosDaMemoria() As List(Of String)
            Return Linhas(Arquivo("registros.txt")).Where(Function(l) Nsr(l) > 0 AndAlso Nsr(l) < 999999999).ToList
        End Function

        Private Function UltimoNsr() As Integer
            Dim registros As List(Of String) = RegistrosDaMemoria()
            Return If(registros.Count = 0, 0, registros.Max(Function(l) Nsr(l)))
        End Function

        Private Shared Function Nsr(ByVal linha As String) As Integer
            Dim numero As Integer
            If linha.Length >= 10 AndAlso Integer.TryParse(linha.Substring(0, 9), NumberStyles.None, CultureInfo.InvariantCulture, numero) Then Return numero
            Return 0
        End Function

        ' Portaria 671 punch (50 characters): the last 4 are the CRC-16/KERMIT of the first 46, in hex.
        Private Shared Function CrcValido(ByVal linha As String) As Boolean
            If linha.Length <> 50 OrElse linha(9) <> "3"c Then Return True
            Dim crc As Integer = 0
            For Each b As Byte In Encoding.ASCII.GetBytes(linha.Substring(0, 46))
                crc = crc Xor b
                For k As Integer = 1 To 8
                    crc = If((crc And 1) = 1, (crc >> 1) Xor &H8408, crc >> 1)
                Next
            Next
            Return crc.ToString("X4").Equals(linha.Substring(46), StringComparison.OrdinalIgnoreCase)
        End Function

        Private Function Usuarios() As List(Of DadosUsuarioHexa)
            Dim lista As New List(Of DadosUsuarioHexa)
            For Each linha As String In Linhas(Arquivo("usuarios.txt"))
                Dim campos() As String = linha.Split(";"c)
                Dim usuario As New DadosUsuarioHexa
                For i As Integer = 0 To CamposUsuario.Length - 1
                    Dim f As Reflection.FieldInfo = GetType(DadosUsuarioHexa).GetField(CamposUsuario(i))
                    f.SetValue(usuario, Valor(campos(i), f.FieldType))
                Next
                lista.Add(usuario)
            Next
            Return lista
        End Function

        Private Sub GravaUsuarios(ByVal lista As List(Of DadosUsuarioHexa))
            File.WriteAllLines(Arquivo("usuarios.txt"), lista.Select(Function(u) String.Join(";", CamposUsuario.Select(Function(c) Texto(GetType(DadosUsuarioHexa).GetField(c).GetValue(u))))).ToArray)
        End Sub

        ' A device operator user is identified by the CPF.
        Private Shared Function IndiceUsuario(ByVal lista As List(Of DadosUsuarioHexa), ByVal usuario As DadosUsuarioHexa) As Integer
            Return lista.FindIndex(Function(u) Somente_Numeros(u.CPF) = Somente_Numeros(usuario.CPF))
        End Function

#End Region

    End Class

    ' BioMini USB scanner: two samples of the same finger, from scanner\amostra.txt.
    Public Class BioMiniAdv

        Private _primeira As Comunicacao8x.TemplateScanner

        Public Sub New()
        End Sub

        Public Function CapturarPrimeiraBiometria() As Comunicacao8x.TemplateScanner
            _primeira = CapturaAmostra(0, Nothing)
            Return _primeira
        End Function

        Public Function CapturarSegundaBiometria() As Comunicacao8x.TemplateScanner
            Return CapturaAmostra(0, If(_primeira Is Nothing, Nothing, _primeira.Template))
        End Function

    End Class

End Namespace

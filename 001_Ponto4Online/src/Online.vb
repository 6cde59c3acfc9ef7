Imports Kernel7x
Imports System.ServiceModel
Imports Galnelia.Com8x
Imports System.Threading
Imports System.IO
Imports System.Text

''' <summary>
''' Hosts one shared, multi-threaded WCF service that keeps access and time-clock devices online. It
''' loads the devices flagged on_line, attaches each to a driver (the shared oKernel or oInner, a
''' per-device EquipamentoOnline, or one shared biometric reader) and answers their live requests
''' through ProcessaAcesso, which asks oPonto4 for a decision, queues the punch in oREGS or parks it
''' until a turnstile turn, and notifies every registered client. Each punch restarts a 5-second
''' timer whose import swaps oREGS under lockRegistros. The Iniciar… operations run device jobs on
''' thrCOMUNICACAO and stream progress and rows to the caller; the Comunicacao8x operations use the
''' connection that Conectar sets. Call the constructor, then Iniciar, then Finalizar.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.[Single], IncludeExceptionDetailInFaults:=True, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class Online
    Implements IServidorComunicacao

    ''' <summary>
    ''' Selects which driver owns a loaded device in sEquipamento.Tipo; Iniciar(Integer), Finalizar
    ''' and Finalizar(Integer) branch on it to decide how one device is restarted or stopped. The
    ''' last member is pinned to 25, while the others take 0, 1 and 2.
    ''' </summary>
    Private Enum TEquipamento
        Henry7x
        Inner
        EquipamentoGenerico
        BiometriaSecullum = 25
    End Enum
    ''' <summary>
    ''' A granted access on a turnstile device, held until the device reports the turn. GravaGiro
    ''' writes it and then resets it to an empty value, so an empty Matricula means nothing is
    ''' pending for that device.
    ''' </summary>
    Private Structure sRegistro
        Dim Data As DateTime
        Dim Hora As String
        Dim Matricula As String
        Dim Saida As Boolean
        Dim Funcao As String
        Dim Mensagem As String
    End Structure
    ''' <summary>
    ''' ProcessaAcesso's answer: the text shown back on the device and whether access was refused.
    ''' </summary>
    Private Structure sResposta
        Dim Mensagem As String
        Dim Negado As Boolean
    End Structure
    ''' <summary>
    ''' Runtime state of one loaded device, kept in the equipamentos list. It is a class, so
    ''' handlers that read equipamentos(i) change the shared entry in place. RegistroPendente is a
    ''' structure held in a field, so its members can be set through the entry, as ProcessaAcesso
    ''' does in its With block.
    ''' </summary>
    Private Class sEquipamento
        Public ID As Integer
        Public Codigo As String
        ''' <summary>
        ''' Handle that oKernel returned when the device was added. It is -1 for devices not driven
        ''' by oKernel, and RetornaIndiceEquipamento(Integer) maps kernel events back to the entry
        ''' by this value.
        ''' </summary>
        Public ThreadIndex As Integer
        ''' <summary>
        ''' Kept up to date by the status handlers of each driver. It drives the alert e-mails,
        ''' AguardaSincronia and RetornaStatusComunicacao.
        ''' </summary>
        Public Conectado As Boolean
        Public Tipo As TEquipamento
        Public Catraca As Boolean
        ''' <summary>
        ''' Together with Catraca, makes ProcessaAcesso hold a granted access in RegistroPendente
        ''' instead of recording it at once.
        ''' </summary>
        Public ControleGiro As Boolean
        Public RegistroPendente As sRegistro
        ''' <summary>
        ''' E-mails sent in the current outage. AvisoComunicacao resets it to 0, and
        ''' TestaComunicacao stops once it reaches aviso_vezes.
        ''' </summary>
        Public VezesAviso As Integer
        ''' <summary>
        ''' Set only for kernel devices on GPRS. AguardaSincronia then waits for Conectado before a
        ''' job is allowed to run.
        ''' </summary>
        Public ManterSincronizado As Boolean
        ''' <summary>
        ''' Set by an OFF command on the TCP listener and cleared by ON. While it is set,
        ''' AvisoComunicacao starts no alert thread, so a deliberate stop sends no e-mails.
        ''' </summary>
        Public DesconectadoTemp As Boolean
        ''' <summary>
        ''' Driver object for generic and biometric-reader entries, Nothing for kernel and Inner
        ''' devices. Several entries may point to the same shared reader object.
        ''' </summary>
        Public ComunicacaoEquipamento As EquipamentoOnline
    End Class
    ''' <summary>
    ''' Shared base folder. After construction it always ends with a backslash, and the config, AFD,
    ''' received and rejected file paths are all joined onto it.
    ''' </summary>
    Public Shared CaminhoAplicacao As String
    Private WithEvents oPonto4 As Ponto4DLL.clsP4_PRINCIPAL
    ''' <summary>
    ''' Buffer of punches waiting for import. ImportarRegistros replaces it with a fresh instance
    ''' after each import, which is why lockRegistros is a separate object.
    ''' </summary>
    Private oREGS As Ponto4DLL.clsREGS_OFFLINE
    ''' <summary>
    ''' Buffer of refused accesses. It is filled only when gravar_negados is on and flushed by the
    ''' import timer.
    ''' </summary>
    Private oNEGADOS As New AcessosNegados
    Private WithEvents oKernel As Kernel7x.Alternativo
    Private WithEvents oInner As Inner
    Private equipamentos As New List(Of sEquipamento)
    ''' <summary>
    ''' Debounce for imports. Every punch stops and restarts it, so an import runs 5 seconds after
    ''' the last punch rather than on a fixed period.
    ''' </summary>
    Private WithEvents tmrImportar As New System.Timers.Timer(5000) With {.Enabled = False}
    ''' <summary>
    ''' Fingerprint sync timer. Iniciar starts it only when some kernel device config turns
    ''' biometrics on.
    ''' </summary>
    Private WithEvents tmrDigitais As New System.Timers.Timer(10000) With {.Enabled = False}
    Private usar_biometria As Boolean = False
    ''' <summary>
    ''' Highest funcionarios_digitais id already loaded into oKernel. CarregaDigitais loads only
    ''' rows above it and resets it to 0 before a full reload.
    ''' </summary>
    Private digi_id As Integer = 0
    ''' <summary>
    ''' Number of templates loaded so far. It is compared with the database count to notice deleted
    ''' rows.
    ''' </summary>
    Private digi_total As Integer = 0
    ''' <summary>
    ''' When false, ProcessaAcesso replaces the timestamp reported by the device with the server
    ''' clock.
    ''' </summary>
    Private usar_datahora_equips As Boolean
    Private Const CONFIG_USAR_DATAHORA_EQUIPS As String = "OnlineUsarDataEquip"
    ''' <summary>
    ''' Read once in the constructor. It decides whether refused accesses are buffered in oNEGADOS
    ''' and whether the import timer also saves them.
    ''' </summary>
    Private gravar_negados As Boolean
    Private Const CONFIG_GRAVAR_NEGADOS As String = "OnlineGravarNegados"
    ''' <summary>
    ''' Listener on NUMERO_PORTA_TCP_REC that accepts OFF&lt;code&gt; and ON&lt;code&gt; text
    ''' commands to stop or restart one listed device.
    ''' </summary>
    Private WithEvents oTCP As New EsListener
    Public Const NUMERO_PORTA_TCP_REC As Integer = 4951
    Private Const CONFIG_IP_SERVIDOR_MANUAL As String = "IPServidorManual"
    Public Const CONFIG_IP_SERVIDOR As String = "IPServidor"
    Public Const RODANDO_SERVICO As String = "RodandoOnline"
    ''' <summary>
    ''' Alerts are on only when CONFIG_AVISO_TIMEOUT has a value. aviso_timeout is the number of
    ''' seconds between checks and aviso_vezes the maximum number of e-mails per outage; with
    ''' aviso_vezes 0 no e-mail is ever sent.
    ''' </summary>
    Private aviso_ativar As Boolean = False
    Private aviso_timeout As Integer = 0
    Private aviso_vezes As Integer = 0
    Private Const CONFIG_AVISO_TIMEOUT As String = "OnlineAvisoTimeout"
    Private Const CONFIG_AVISO_VEZES As String = "OnlineAvisoVezes"
    Public Const CONFIG_ServidorOnline_Ativo As String = "ServidorOnline_Ativo"
    ''' <summary>
    ''' Set by Finalizar and cleared by Iniciar. The alert, template-load, reconnect, database-test
    ''' and job-wait loops poll it to stop early.
    ''' </summary>
    Private fechando_servico As Boolean

    Private thrTOPDATA As Thread
    Private thrCARREGA_DIGITAIS As Thread
    Private thrIMPORTAR_REGS As Thread
    Private thrIMPORTAR_NEGADOS As Thread
    Private thrTESTA_COM As Thread
    Private thrRECONECTAR_BANCO As Thread
    Private thrCOMUNICACAO As Thread

    ''' <summary>
    ''' Shared so that SalvarLog can reach it. It is created in the constructor, and every device
    ''' handler writes to it.
    ''' </summary>
    Private Shared log_comu As LogComunicacao
    Public Event AcessoOnlineVisualizador(dadosAcesso As DadosAcessoOnline)

#Region "Métodos para integração com o Sistema"
    ''' <summary>
    ''' Retry cap shared by ContinuarTentando and by the fixed retry loops in the job methods.
    ''' </summary>
    Private Const N_TENTATIVAS As Integer = 5
    ''' <summary>
    ''' Last kernel error seen by RetornaUltimoErro. Each retry loop sets it to 0 just before its
    ''' kernel call, so the value always belongs to that call.
    ''' </summary>
    Private _ultimoErroKernel As Integer
    ''' <summary>
    ''' Retries already used by the current loop. It is reset to 0 before every retry loop, so each
    ''' step gets its own budget.
    ''' </summary>
    Private _tentativasGprs As Integer
    ''' <summary>
    ''' Set by Cancelar and cleared when a job thread starts. Every job loop checks it and returns
    ''' early, and ComunicacaoGenerica then sends no rows and no final result.
    ''' </summary>
    Private _cancelouComu As Boolean
#End Region

#Region "Métodos para integração com o Visualizador"
    ''' <summary>
    ''' Callback channels of the clients that called AdicionarClienteContexto, keyed by WCF session
    ''' id. InformarAcessoOnline removes any channel whose callback throws.
    ''' </summary>
    Private Shared s_listaContexto As New Dictionary(Of String, IComunicacaoCallback)
    ''' <summary>
    ''' Connection built by the most recent Conectar call. Every Comunicacao8x pass-through
    ''' operation uses it, whatever device code is passed.
    ''' </summary>
    Private Shared WithEvents s_comunicacao As Comunicacao8x
#End Region

#Region "Métodos para integração com HenryPrismaPrimme"
    ''' <summary>
    ''' Created on first use by IniciarEnviarDigitais and kept, to turn template bytes into the
    ''' string that is sent to the device.
    ''' </summary>
    Private objHAMSTER As Hamster
#End Region

    ''' <summary>
    ''' Used as the attempt count of TestaConexaoBanco and as the number of one-second waits between
    ''' attempts in ReconectarBancoDeDados.
    ''' </summary>
    Private Const TIMEOUT_SINCRONIZAR As Integer = 10
    Private mSERVICE_HOST As ServiceHost
    ''' <summary>
    ''' Set by oKernel_OnColetaEventos when a collection ends. IniciarReceberRegistrosOrion6 clears
    ''' it before starting and polls until it turns True.
    ''' </summary>
    Private _terminouColeta As Boolean
    ''' <summary>
    ''' Result of the last collection, read by the waiting job only after _terminouColeta is set.
    ''' </summary>
    Private _erroColeta As Boolean
    ''' <summary>
    ''' Lines of the last successful AFD collection, or Nothing when the collection failed.
    ''' </summary>
    Private _dadosAFD As DataTable
    ''' <summary>
    ''' Operation context of the latest caller. InformaProgresso and the job thread send their
    ''' callbacks through it, so a newer call redirects the callbacks of a job still running.
    ''' </summary>
    Private _contexto As OperationContext
    ''' <summary>
    ''' Set once per Iniciar call: one received-lines file per start and one rejects file per day.
    ''' </summary>
    Private nomeArquivoRecebidos As String
    Private nomeArquivoRejeitados As String
    ''' <summary>
    ''' Serializes the background writers started by SalvarRecebidos on the shared file.
    ''' </summary>
    Private lockArquivoRecebidos As New Object
    ' oREGS is replaced after each import, so it cannot be its own lock.
    Private lockRegistros As New Object

    ''' <summary>
    ''' Prepares the service before Iniciar. It fixes the date pattern of the default profile,
    ''' creates the log and oPonto4 objects, waits for the database, and then reads the alert and
    ''' flag settings. Any exception is logged and ends construction at that point, leaving the
    ''' later fields at their defaults.
    ''' </summary>
    Public Sub New(CaminhoDaAplicacao As String)
        Try
            Dim formatoData As String
            ' Reads the short date pattern of the default user profile. If the value is missing,
            ' ToString on Nothing throws and the catch skips all of the setup that follows.
            formatoData = My.Computer.Registry.GetValue("HKEY_USERS\.DEFAULT\Control Panel\International", "sShortDate", Nothing).ToString()
            'Verifica se data abreviada está com 'm' minúsculo

            If formatoData.IndexOf("m"c) = -1 Then
            Else
                ' In date patterns lowercase m is minutes and uppercase M is month, so every
                ' lowercase m is replaced and the pattern is written back. For example dd/mm/yyyy
                ' becomes dd/MM/yyyy.
                formatoData = formatoData.Replace("m"c, "M"c)
                My.Computer.Registry.SetValue("HKEY_USERS\.DEFAULT\Control Panel\International", "sShortDate", formatoData)
            End If

            CaminhoAplicacao = CaminhoDaAplicacao
            ' Normalizes the folder so paths built as CaminhoAplicacao & "h7x\..." or &
            ' "Recebidos\" join correctly.
            If Not CaminhoAplicacao.EndsWith("\") Then CaminhoAplicacao += "\"
            log_comu = New LogComunicacao
            oPonto4 = New Ponto4DLL.clsP4_PRINCIPAL
            oREGS = New Ponto4DLL.clsREGS_OFFLINE
            oPonto4.CaminhoAplicacao = CaminhoAplicacao

            ' Blocks until oPonto4 initializes or the attempts run out. Its rethrow on the last
            ' failed attempt skips the settings below.
            TestaConexaoBanco()

            Dim d As New Dados
            Dim valor As String

            ' A present timeout turns alerts on. A non-numeric value throws in Integer.Parse and
            ' ends construction.
            valor = d.LerConfig(CONFIG_AVISO_TIMEOUT)
            If Not String.IsNullOrEmpty(valor) Then
                aviso_ativar = True
                aviso_timeout = Integer.Parse(valor)
            End If
            valor = d.LerConfig(CONFIG_AVISO_VEZES)
            If Not String.IsNullOrEmpty(valor) Then
                aviso_vezes = Integer.Parse(valor)
            End If

            valor = d.LerConfig(CONFIG_GRAVAR_NEGADOS)
            ' Only the text TRUE, in any letter case, switches the flag on; any other value turns
            ' it off.
            If valor.ToUpper = "TRUE" Then
                gravar_negados = True
            Else : gravar_negados = False
            End If

            valor = d.LerConfig(CONFIG_USAR_DATAHORA_EQUIPS)
            ' Same rule as above: only TRUE in any letter case keeps device timestamps.
            If valor.ToUpper = "TRUE" Then
                usar_datahora_equips = True
            Else : usar_datahora_equips = False
            End If

        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Registers the caller's callback channel for access notifications and makes it the current
    ''' _contexto. Dictionary.Add throws if the same session registers a second time.
    ''' </summary>
    Public Sub AdicionarClienteContexto() Implements IServidorComunicacao.AdicionarClienteContexto
        _contexto = OperationContext.Current
        SyncLock s_listaContexto
            s_listaContexto.Add(_contexto.SessionId, _contexto.GetCallbackChannel(Of IComunicacaoCallback)())
        End SyncLock
    End Sub

    ''' <summary>
    ''' Starts online operation. It sets the file names, loads every on_line device and attaches it
    ''' to a driver, starts the Inner driver and biometric sync, publishes the server IP, opens the
    ''' TCP command listener and opens the WCF host. An error is logged and stops all remaining
    ''' steps, so a failure while loading devices leaves the listener and host closed.
    ''' </summary>
    Public Sub Iniciar()
        Try
            Dim dados As New Dados
            Dim e As New Ponto4DLL.clsEQUIPAMENTO
            fechando_servico = False
            ' Hyphens replace the separators so that the timestamp is valid inside a file name.
            nomeArquivoRecebidos = Now.ToString("dd-MM-yyyy HH-mm-ss") & ".txt"
            nomeArquivoRejeitados = "Rej-Seg - " & Now.ToString("dd-MM-yyyy") & ".txt"

            ' Only devices with on_line set are considered. Each row is checked for capability and
            ' then dispatched to a driver.
            Using DadosEquipamentos As DataTable = dados.RetornaTabela("select * from equipamentos where on_line = " & dados.BooleanSQL(True), 0)
                For Each dr As DataRow In DadosEquipamentos.Rows
                    ' The model, version and link type are loaded into clsEQUIPAMENTO, which then
                    ' reports whether the device can stay synchronized or report events online. A
                    ' null versao_epron counts as version 0.
                    e.InformaModelo(dr("tipo"))
                    e.InformaVersao(IIf(dr("versao_epron") Is DBNull.Value, 0, dr("versao_epron")))
                    e.InformaComunicacao(dr("tipo_com"))
                    ' Devices with neither capability are skipped, unless LegislacaoSistema is 1,
                    ' in which case they are loaded anyway.
                    If Not e.ManterSincronizado AndAlso Not e.ReportarEventosOnline Then
                        'Se o equipamento não tem configuração de Manter Sincronizado ou Reportar Eventos Online
                        'verifica se a LegislacaoSistema é 1
                        '    Caso SIM == SAI DO LAÇO
                        '    Caso NÃO == ENTRA NO LAÇO
                        If dados.LerConfig("LegislacaoSistema") = "1" Then
                        Else : Continue For
                        End If
                    End If
                    log_comu.SalvarLinha(LogComunicacao.TipoRegistro.Evento, "Inicia - Equipamento: " & dr("codigo").ToString)

                    ' Maps the database model code to a driver. Codes 3, 15, and 1 with
                    ' versao_epron 7, go to oKernel; 10 goes to oInner; 18, 19 and 26 get their
                    ' own generic driver; 25 joins the shared biometric reader. Codes 0, 2 and any
                    ' unlisted code load nothing.
                    Select Case dr("tipo")
                        Case 0

                        Case 1
                            If dr("versao_epron") IsNot DBNull.Value AndAlso dr("versao_epron") = 7 Then
                                InsereCard7x(dr)
                            End If

                        Case 2
                            Continue For

                        Case 3
                            InsereCard7x(dr)

                        Case 10
                            InsereInner(dr)

                        Case 15
                            InsereCard7x(dr)

                        Case 18, 19
                            InsereEquipamentoOnline(dr)

                        Case 25
                            InsereEquipamentoSecbio(dr)

                        Case 26
                            InsereEquipamentoOnline(dr)
                    End Select
                Next
            End Using

            ' Runs only when some row had model 25, which created the shared reader.
            If _biometriaSecullum IsNot Nothing Then
                _biometriaSecullum.IniciarOnline()
            End If

            ' usar_biometria is set by InsereCard7x when a device config file enables biometrics.
            If usar_biometria Then
                Dim nivel_seg As String = dados.LerConfig("Henry7xNivelSeguranca")
                Dim nivel_seg_byte As Byte
                If Not String.IsNullOrEmpty(nivel_seg) Then
                    nivel_seg_byte = Byte.Parse(nivel_seg)
                Else : nivel_seg_byte = 5
                End If
                ' Clamps the security level into the range 1 to 7; for example 9 becomes 7 and 0
                ' becomes 1. An empty setting gives 5, and text that is not a number from 0 to 255
                ' throws in Byte.Parse.
                If nivel_seg_byte < 1 Then
                    nivel_seg_byte = 1
                ElseIf nivel_seg_byte > 7 Then
                    nivel_seg_byte = 7
                End If

                oKernel.SetSecurityLevel(nivel_seg_byte)
                ' Loads all templates once, synchronously, before the timer takes over the
                ' incremental loads.
                CarregaDigitais()
                tmrDigitais.Start()
            End If

            ' oInner exists only if some row had model 10. Its Iniciar runs on thrTOPDATA, which
            ' Finalizar joins.
            If oInner IsNot Nothing Then
                If oInner.TotalInners > 0 Then
                    thrTOPDATA = New Thread(AddressOf oInner.Iniciar)
                    thrTOPDATA.Start()
                End If
            End If

            ' Unless the IP is set manually, stores this machine's local address under
            ' CONFIG_IP_SERVIDOR on every start.
            If dados.LerConfig(CONFIG_IP_SERVIDOR_MANUAL).ToUpper <> "TRUE" Then
                dados.SalvarConfig(CONFIG_IP_SERVIDOR, TCP.RetornaIPLocal)
            End If

            ' Opens the command port used by oTCP_ChegouDados for ON and OFF requests.
            oTCP.LocalPort = NUMERO_PORTA_TCP_REC
            oTCP.Listen()

            ' Marks the service as running. Finalizar writes False under the same key.
            dados.SalvarConfig(RODANDO_SERVICO, "True")

            ' Hosts this very instance, matching InstanceContextMode.Single, so all clients share
            ' its fields, lists and timers.
            mSERVICE_HOST = New ServiceHost(Me, New System.Uri("net.tcp://localhost"))
            ' Unsecured net.tcp endpoint with 30-minute send and receive timeouts for long device
            ' jobs. MaxBufferSize is raised to 50 times its default, and MaxReceivedMessageSize is
            ' set to that same value, since buffered transfer requires the two to match.
            mSERVICE_HOST.AddServiceEndpoint(GetType(IServidorComunicacao), New NetTcpBinding(SecurityMode.None) With {.SendTimeout = New TimeSpan(0, 30, 0), .ReceiveTimeout = .SendTimeout, .MaxBufferSize = .MaxBufferSize * 50, .MaxReceivedMessageSize = .MaxBufferSize}, "")
            mSERVICE_HOST.Open()
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Restarts one listed device after an ON command. It rereads the device row by ID and applies
    ''' the same capability filter as Iniciar, then either re-adds a kernel device in place or
    ''' restarts a generic driver. Inner and shared-reader entries only get the log line.
    ''' </summary>
    Public Sub Iniciar(IndiceEquipamento As Integer)
        Try
            Dim dados As New Dados
            Dim e As New Ponto4DLL.clsEQUIPAMENTO
            ' Finds the row by the stored ID rather than by the code. If the row was deleted, the
            ' method exits quietly.
            Using DadosEquipamentos As DataTable = dados.RetornaTabela("select * from equipamentos where id = " & equipamentos(IndiceEquipamento).ID.ToString(), 0)
                If DadosEquipamentos.Rows.Count = 0 Then Exit Sub

                e.InformaModelo(DadosEquipamentos.Rows(0)("tipo"))
                e.InformaVersao(IIf(DadosEquipamentos.Rows(0)("versao_epron") Is DBNull.Value, 0, DadosEquipamentos.Rows(0)("versao_epron")))
                e.InformaComunicacao(DadosEquipamentos.Rows(0)("tipo_com"))
                If Not e.ManterSincronizado AndAlso Not e.ReportarEventosOnline Then
                    'Se o equipamento não tem configuração de Manter Sincronizado ou Reportar Eventos Online
                    'verifica se a LegislacaoSistema é 1
                    '    Caso SIM == SAI DO MÉTODO
                    '    Caso NÃO == CONTINUA NO MÉTODO
                    If dados.LerConfig("LegislacaoSistema") = "1" Then
                    Else : Exit Sub
                    End If
                End If
                log_comu.SalvarLinha(LogComunicacao.TipoRegistro.Evento, "Inicia - Equipamento: " & equipamentos(IndiceEquipamento).Codigo)

                If equipamentos(IndiceEquipamento).Tipo = TEquipamento.Henry7x Then
                    ' True replaces the existing entry, so the device keeps its list index but
                    ' gets a new ThreadIndex.
                    InsereCard7x(DadosEquipamentos.Rows(0), True)
                ElseIf equipamentos(IndiceEquipamento).Tipo = TEquipamento.EquipamentoGenerico Then
                    equipamentos(IndiceEquipamento).ComunicacaoEquipamento.IniciarOnline()
                End If

            End Using
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stops everything in a fixed order. It signals the background loops, gives the running job 3
    ''' seconds, marks the service stopped, imports pending punches, stops each device driver,
    ''' closes the listeners, joins the worker threads, and then disposes the timers and clears the
    ''' device list.
    ''' </summary>
    Public Sub Finalizar()
        Try
            fechando_servico = True
            If thrCOMUNICACAO IsNot Nothing Then
                ' A job still running after 3 seconds is aborted, so a slow device cannot hold up
                ' shutdown.
                If Not thrCOMUNICACAO.Join(3000) Then
                    thrCOMUNICACAO.Abort()
                End If
            End If

            Dim d As New Dados
            d.SalvarConfig(RODANDO_SERVICO, "False")

            ' Imports before the drivers stop, so punches already buffered reach the database.
            ImportarRegistros()
            For Each Equipamento As sEquipamento In equipamentos
                If Equipamento.Tipo = TEquipamento.Henry7x Then
                    oKernel.RemoveCard(Equipamento.ThreadIndex)
                ElseIf Equipamento.Tipo = TEquipamento.Inner Then
                    ' Runs once for each Inner entry, since all of them share the single oInner.
                    oInner.Parar()
                ElseIf Equipamento.Tipo = TEquipamento.EquipamentoGenerico Then
                    Equipamento.ComunicacaoEquipamento.PararOnline()
                ElseIf Equipamento.Tipo = TEquipamento.BiometriaSecullum Then
                    _biometriaSecullum.PararOnline()
                End If
                log_comu.SalvarLinha(LogComunicacao.TipoRegistro.Evento, "Finaliza - Equipamento: " & Equipamento.Codigo)
            Next

            oTCP.Close()

            mSERVICE_HOST.Close()

            ' These joins have no timeout. fechando_servico lets the loops that poll it finish
            ' sooner.
            If Not IsNothing(thrTOPDATA) Then thrTOPDATA.Join()
            If Not IsNothing(thrCARREGA_DIGITAIS) Then thrCARREGA_DIGITAIS.Join()
            If Not IsNothing(thrIMPORTAR_NEGADOS) Then thrIMPORTAR_NEGADOS.Join()
            If Not IsNothing(thrIMPORTAR_REGS) Then thrIMPORTAR_REGS.Join()

            If Not IsNothing(thrTESTA_COM) Then thrTESTA_COM.Join()
            If Not IsNothing(thrRECONECTAR_BANCO) Then thrRECONECTAR_BANCO.Join()

            ' Timers are stopped only after the import and joins, so they are disposed last.
            tmrImportar.Stop()
            tmrDigitais.Stop()
            tmrImportar.Dispose()
            tmrDigitais.Dispose()

            equipamentos.Clear()

        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stops one device after an OFF command while its entry stays in the list. A kernel device is
    ''' disconnected and removed from oKernel and marked down; a generic driver is stopped with
    ''' PararOnline. Inner and shared-reader entries only get the log line.
    ''' </summary>
    Private Sub Finalizar(IndiceEquipamento As Integer)
        Try
            If equipamentos(IndiceEquipamento).Tipo = TEquipamento.Henry7x Then
                oKernel.SetConectado(equipamentos(IndiceEquipamento).ThreadIndex, False)
                oKernel.RemoveCard(equipamentos(IndiceEquipamento).ThreadIndex)
                equipamentos(IndiceEquipamento).Conectado = False
            ElseIf equipamentos(IndiceEquipamento).Tipo = TEquipamento.EquipamentoGenerico Then
                equipamentos(IndiceEquipamento).ComunicacaoEquipamento.PararOnline()
            End If
            log_comu.SalvarLinha(LogComunicacao.TipoRegistro.Evento, "Finaliza - Equipamento: " & equipamentos(IndiceEquipamento).Codigo)
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Central online access decision. It asks oPonto4.ConsultaAcessoFuncionario, then stores the
    ''' punch, parks it until a turnstile turn, or records the refusal. It then notifies the clients
    ''' and restarts the import debounce. When acessoVisualizador is set, equipamento carries the
    ''' numeric device ID instead of a device code.
    ''' </summary>
    Private Function ProcessaAcesso(matricula As String, saida As Boolean, master As Boolean, equipamento As String, funcao As Byte, teclado As Boolean, datahora As Date, Optional acessoVisualizador As Boolean = False) As sResposta
        Dim r As New sResposta
        Dim retornado As Boolean = False
        ' On visualizer calls this lookup by code may return -1, but indice_equip is read only on
        ' the device path.
        Dim indice_equip As Integer = RetornaIndiceEquipamento(equipamento)
        ' From this point on, every stored date, hour and message is derived from datahora. The
        ' server clock wins unless device timestamps are enabled.
        If Not usar_datahora_equips Then
            datahora = DateTime.Now
        End If

        Dim idEquipamento As Integer
        If (acessoVisualizador) Then
            idEquipamento = Convert.ToInt32(equipamento)
        Else : idEquipamento = equipamentos(indice_equip).ID
        End If

        ' ConsultaAcessoFuncionario fills r.Mensagem by reference and returns True when access is
        ' allowed.
        r.Negado = Not oPonto4.ConsultaAcessoFuncionario(matricula, saida, master, idEquipamento, funcao, teclado, r.Mensagem, datahora)
        Dim acesso As New DadosAcessoOnline
        acesso.NIdentificador = matricula
        acesso.Data = datahora
        acesso.Hora = datahora.ToString("HH:mm")
        acesso.Mensagem = r.Mensagem
        acesso.Negado = r.Negado
        acesso.EquipamentoId = idEquipamento

        ' This exact message text is taken as a database failure and starts a background reconnect
        ' loop. Every such refusal starts another reconnect thread.
        If (r.Negado And r.Mensagem = " Falha processo    do servidor  ") Then
            Dim reconectarBanco As New Thread(AddressOf ReconectarBancoDeDados)
            reconectarBanco.Start()
        End If

        If Not r.Negado Then
            ' A granted access on a turnstile with turn control is only held here. GravaGiro
            ' writes it, and notifies the clients, when the device reports the turn.
            If Not acessoVisualizador AndAlso equipamentos(indice_equip).Catraca AndAlso equipamentos(indice_equip).ControleGiro Then
                With equipamentos(indice_equip)
                    .RegistroPendente.Data = datahora.Date
                    .RegistroPendente.Hora = datahora.ToString("HH:mm")
                    .RegistroPendente.Matricula = matricula
                    .RegistroPendente.Mensagem = r.Mensagem
                    .RegistroPendente.Saida = saida
                    .RegistroPendente.Funcao = funcao.ToString
                End With
                retornado = True
            Else
                ' Queued by badge number, since porPis defaults to False, with the hour cut to
                ' minutes.
                InsereRegistro(datahora.Date, datahora.ToString("HH:mm"), matricula, idEquipamento, saida, funcao.ToString)
            End If
        Else
            If gravar_negados Then
                ' Stores characters 16 to 31 of the device message as the reason. A message
                ' shorter than 32 characters makes Substring throw.
                oNEGADOS.InserirAcesso(matricula, datahora.Date, datahora.ToString("HH:mm"), r.Mensagem.Substring(16, 16), idEquipamento, saida)
            End If
        End If

        ' Parked turnstile accesses skip notification here; GravaGiro sends it later.
        If acessoVisualizador OrElse Not retornado Then
            InformarAcessoOnline(acesso)
        End If

        ' Stopping and starting restarts the 5-second countdown, so import is postponed while
        ' punches keep arriving.
        tmrImportar.Stop()
        tmrImportar.Start()
        Return r
    End Function

    ''' <summary>
    ''' For a turn event that carries no direction, as sent by Inner devices, this overload reuses
    ''' the direction saved with the pending access.
    ''' </summary>
    Private Sub GravaGiro(EquipamentoCodigo As String)
        GravaGiro(EquipamentoCodigo, equipamentos(RetornaIndiceEquipamento(EquipamentoCodigo)).RegistroPendente.Saida)
    End Sub
    ''' <summary>
    ''' Commits the pending access of a turnstile, using the reported direction Saida, notifies the
    ''' clients and clears the slot. A turn with nothing pending only clears the slot, so a second
    ''' turn for the same access writes nothing.
    ''' </summary>
    Private Sub GravaGiro(EquipamentoCodigo As String, Saida As Boolean)
        Dim acesso As New DadosAcessoOnline

        Dim indice_equip As Integer = RetornaIndiceEquipamento(EquipamentoCodigo)
        If Not String.IsNullOrEmpty(equipamentos(indice_equip).RegistroPendente.Matricula) Then
            acesso.NIdentificador = equipamentos(indice_equip).RegistroPendente.Matricula
            acesso.Mensagem = equipamentos(indice_equip).RegistroPendente.Mensagem
            acesso.Data = equipamentos(indice_equip).RegistroPendente.Data
            acesso.Hora = equipamentos(indice_equip).RegistroPendente.Hora
            acesso.EquipamentoId = equipamentos(indice_equip).ID
            acesso.Negado = False

            InformarAcessoOnline(acesso)
            InsereRegistro(equipamentos(indice_equip).RegistroPendente.Data, equipamentos(indice_equip).RegistroPendente.Hora, equipamentos(indice_equip).RegistroPendente.Matricula, equipamentos(indice_equip).ID, Saida, equipamentos(indice_equip).RegistroPendente.Funcao)
        End If
        ' Reset even when nothing was pending, so a stale access cannot be committed by a later
        ' turn.
        equipamentos(indice_equip).RegistroPendente = New sRegistro
    End Sub

    ''' <summary>
    ''' Drains the offline punches that a kernel device reports. It receives packets one at a time,
    ''' queues each non-visitor record and adds it to the batidas file, then deletes that packet on
    ''' the device.
    ''' </summary>
    Private Sub oKernel_OnExistOff(pThreadIndex As Integer, pCount As Integer, pNumRel As Byte) Handles oKernel.OnExistOff
        Dim numero_equip As Byte
        Dim funcao_equip As Byte
        Dim Pis As String = ""
        Dim dataOcorrencia As Date
        Dim fFlagRegistro As SFlagRegistro
        Dim fLivre As Boolean
        Dim fVazio As Boolean
        Dim fMaster As Boolean
        Dim fVisitante As Boolean
        Dim fonteEntrada As SFonteEntrada
        Dim flagNegado As STipoNegado
        Dim t As Integer
        Dim i As Integer
        Dim indice_equip As Integer
        Dim arquivoBatidas As New ArquivoBatidas
        ' Looked up outside the Try. An unknown handle gives -1, and the first list access inside
        ' the Try then throws and is logged.
        indice_equip = RetornaIndiceEquipamento(pThreadIndex)
        Try
            log_comu.SalvarLinha(LogComunicacao.TipoRegistro.Evento, "Existem Registros Offline - Equipamento: " & equipamentos(indice_equip).Codigo)

            If oKernel.RecebeQtRegistros(pThreadIndex) <> 0 Then
                ' RecebePacote returns False when no packet is left, which ends the loop.
                While oKernel.RecebePacote(pThreadIndex)
                    i = 0
                    t = oKernel.QuantRegsColetados(pThreadIndex)
                    While i < t
                        ' RegistroOff fills all the variables by reference; t, the number of
                        ' records in the current packet, bounds the loop.
                        oKernel.RegistroOff(pThreadIndex, numero_equip, funcao_equip, Pis, dataOcorrencia, fFlagRegistro, fLivre, fVazio, fMaster, fVisitante, fonteEntrada, flagNegado)
                        If Not fVisitante Then 'Visitante
                            ' Shifts the function code: 255 maps to 0 and any other value n to
                            ' n+1, for example 0 gives 1 and 4 gives 5. The byte addition cannot
                            ' overflow because 255 is handled first.
                            If funcao_equip = 255 Then
                                funcao_equip = 0
                            Else : funcao_equip += 1
                            End If
                            ' fLivre is passed as the exit flag of the punch.
                            InsereRegistro(dataOcorrencia.Date, dataOcorrencia.ToString("HH:mm"), Pis, equipamentos(indice_equip).ID, fLivre, funcao_equip.ToString)
                            arquivoBatidas.InsereRegistro(Pis, dataOcorrencia.Date, dataOcorrencia.ToString("HH:mm"), equipamentos(indice_equip).Codigo, fLivre, funcao_equip)
                        End If
                        i += 1
                    End While
                    ' The packet is deleted only after all of its records were queued, so an
                    ' exception part way through leaves it on the device for the next collection.
                    oKernel.ApagaUltimoPacote(pThreadIndex)
                End While
            End If
            ' Writes the batidas file even when no records arrived.
            arquivoBatidas.Salvar()
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles a live punch from a kernel device. It logs the punch, treats flag 4 on a turnstile
    ''' device as a turn event, and otherwise decides the access through ProcessaAcesso and answers
    ''' the device with the message and a grant flag.
    ''' </summary>
    Private Sub oKernel_OnRegistro(pThreadIndex As Integer) Handles oKernel.OnRegistro
        Try
            Dim resultado As sResposta
            Dim numero_equip As Byte
            Dim funcao_equip As Byte
            Dim fMaster As Boolean
            Dim sFlagRegistro As SFlagRegistro
            Dim fLivre As Boolean
            Dim fVazio As Boolean
            Dim Pis As String = ""
            Dim dataOcorrencia As Date
            Dim fVisitante As Boolean
            Dim fonteEntrada As SFonteEntrada
            Dim flagNegado As STipoNegado
            Dim flagAcessoOnline As SAcessoOnline
            Dim indice_equip As Integer = RetornaIndiceEquipamento(pThreadIndex)

            oKernel.RegistroOn(pThreadIndex, numero_equip, funcao_equip, Pis, dataOcorrencia, sFlagRegistro, fLivre, fMaster, fVazio, fVisitante, fonteEntrada, flagNegado)
            log_comu.SalvarLinha(Pis, dataOcorrencia.Date, dataOcorrencia.ToString("HH:mm:ss"), equipamentos(indice_equip).Codigo, fMaster, funcao_equip, fVisitante, fLivre, Not equipamentos(indice_equip).Catraca OrElse sFlagRegistro = 4)

            ' Turn reports go to GravaGiro with fLivre as the direction, and no answer is sent to
            ' the device for them.
            If sFlagRegistro = 4 And equipamentos(RetornaIndiceEquipamento(pThreadIndex)).Catraca Then
                GravaGiro(equipamentos(RetornaIndiceEquipamento(pThreadIndex)).Codigo, fLivre)
            Else

                ' Same function-code shift as for offline records: 255 becomes 0, and any other
                ' value n becomes n+1.
                If funcao_equip = 255 Then
                    funcao_equip = 0
                Else : funcao_equip += 1
                End If

                ' teclado is True when fonteEntrada is 0. The device timestamp is passed on, and
                ' ProcessaAcesso keeps it only if that setting is enabled.
                resultado = ProcessaAcesso(Pis, fLivre, fMaster, equipamentos(indice_equip).Codigo, funcao_equip, fonteEntrada = 0, dataOcorrencia)
                If resultado.Negado Then
                    ' The device receives 0 for a refusal and 129 for a grant. The 3 passed after
                    ' the message is the same for every answer.
                    flagAcessoOnline = 0
                Else : flagAcessoOnline = 129
                End If

                oKernel.RespostaOn(pThreadIndex, flagAcessoOnline, resultado.Mensagem, 3)
                ' The log line shows the code as three digits, so 7 becomes 007. A non-numeric
                ' code throws in CInt, after the answer has already been sent.
                log_comu.SalvarLinha(LogComunicacao.TipoRegistro.Enviados, CInt(equipamentos(indice_equip).Codigo).ToString("000") & " " & resultado.Mensagem & " " & CInt(flagAcessoOnline).ToString)
            End If
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Tracks the kernel connection status. Status 0 marks the device connected; status 1 marks it
    ''' disconnected and starts the alert check; any other value is only logged.
    ''' </summary>
    Private Sub oKernel_OnStatus(pThreadIndex As Integer, pDeviceID As Integer, pStatus As Integer) Handles oKernel.OnStatus
        Try
            Dim iIndice As Integer = RetornaIndiceEquipamento(pThreadIndex)
            If iIndice = -1 Then Return
            log_comu.SalvarLinha(LogComunicacao.TipoRegistro.Evento, equipamentos(iIndice).Codigo.PadLeft(5) & " - Status " & pStatus.ToString)
            If pStatus = 0 Then
                equipamentos(iIndice).Conectado = True
            ElseIf pStatus = 1 Then
                equipamentos(iIndice).Conectado = False
            End If

            If pStatus = 1 Then
                AvisoComunicacao(iIndice)
            End If
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new kernel device at the end of the list.
    ''' </summary>
    Private Sub InsereCard7x(dr As DataRow)
        InsereCard7x(dr, False)
    End Sub
    ''' <summary>
    ''' Registers one kernel device. It reads the optional per-device config file, adds the device
    ''' to oKernel by link type and marks the handle connected in the kernel. It then stores or
    ''' replaces the list entry and starts the alert check.
    ''' </summary>
    Private Sub InsereCard7x(dr As DataRow, JaExisteNaLista As Boolean)
        Dim v As Integer = 0
        Dim velocidade As Integer = 0
        Dim halfDuplex As Boolean = False
        Dim modoComunicacaoTCP As Integer = 0
        Dim configurarTeclado As Boolean = False
        Dim senhaEquipamento As Integer = 3000
        Dim manterSincronizado As Boolean = False

        ' oKernel is created by the first kernel device and then shared by all of them.
        If oKernel Is Nothing Then oKernel = New AlternativoClass

        ' The file name uses the three-digit code, so code 12 reads h7x\config012.c7x. Without the
        ' file the defaults apply: speed 0, full duplex, password 3000 and no biometrics.
        If IO.File.Exists(CaminhoAplicacao & "h7x\config" & CInt(dr("codigo")).ToString("000") & ".c7x") Then
            Using StreamConfig7x As New IO.StreamReader(CaminhoAplicacao & "h7x\config" & CInt(dr("codigo")).ToString("000") & ".c7x")
                StreamConfig7x.ReadLine() 'codigo equip
                modoComunicacaoTCP = Integer.Parse(StreamConfig7x.ReadLine()) 'modo com
                For A As Integer = 3 To 14
                    StreamConfig7x.ReadLine()
                Next
                velocidade = Integer.Parse(StreamConfig7x.ReadLine()) 'velocidade

                For A As Integer = 16 To 19
                    StreamConfig7x.ReadLine()
                Next
                ' Converted from text to Boolean, so the line must read True, False or a number,
                ' otherwise the conversion throws.
                halfDuplex = StreamConfig7x.ReadLine()

                Dim qtTecl As Integer = Integer.Parse(StreamConfig7x.ReadLine())
                For qt As Integer = 1 To qtTecl
                    StreamConfig7x.ReadLine()
                Next

                'LeuQuantidadeDeTeclados
                For i As Integer = 1 To 4
                    StreamConfig7x.ReadLine()
                Next
                ' Any value other than 0 makes a serial device use the 485 add call.
                If StreamConfig7x.ReadLine() <> "0" Then
                    configurarTeclado = True
                End If

                For i As Integer = 6 To 39
                    StreamConfig7x.ReadLine()
                Next

                senhaEquipamento = Integer.Parse(StreamConfig7x.ReadLine())

                StreamConfig7x.ReadLine()

                ' One device with this flag set turns biometric sync on for the whole service.
                If Integer.Parse(StreamConfig7x.ReadLine()) = 1 Then
                    usar_biometria = True
                End If

                StreamConfig7x.Close()
            End Using
        End If

        ' Link type 0 is serial on COM<porta_com>, 1 is TCP/IP at ip, and 4 is GPRS, which also
        ' sets ManterSincronizado so jobs wait for the connection. Any other value leaves the
        ' handle v at 0.
        Select Case dr("tipo_com")
            Case 0
                If Not configurarTeclado Then v = oKernel.AdicionaCardSerial(dr("codigo"), "COM" & dr("porta_com").ToString, velocidade, halfDuplex, modoComunicacaoTCP) Else v = oKernel.AdicionaCardSerial485(dr("codigo"), "COM" & dr("porta_com").ToString, velocidade, halfDuplex, modoComunicacaoTCP)
            Case 1
                v = oKernel.AdicionaCardTcpIp(dr("ip").ToString, "", senhaEquipamento, halfDuplex, modoComunicacaoTCP)
            Case 4
                v = oKernel.AdicionaCardGPRS(halfDuplex, senhaEquipamento, 0)
                manterSincronizado = True
        End Select

        ' Marks the handle connected inside the kernel. The entry's own Conectado stays False
        ' until OnStatus reports status 0.
        oKernel.SetConectado(v, True)

        Dim novoEq As New sEquipamento()
        novoEq.ID = Integer.Parse(dr("id").ToString)
        novoEq.Codigo = dr("codigo").ToString
        novoEq.ThreadIndex = v
        novoEq.Tipo = TEquipamento.Henry7x
        novoEq.Catraca = dr("catraca")
        novoEq.ControleGiro = dr("controlar_giro")
        novoEq.Conectado = False
        novoEq.RegistroPendente = New sRegistro
        novoEq.ManterSincronizado = manterSincronizado

        Dim indice As Integer
        ' On a restart the old entry is found by code and replaced, so it keeps the index that the
        ' rest of the code uses.
        If JaExisteNaLista Then
            indice = RetornaIndiceEquipamento(dr("codigo").ToString)
            equipamentos(indice) = novoEq
        Else
            equipamentos.Add(novoEq)
            indice = equipamentos.Count - 1
        End If

        ' Starts the alert check at once, so a device that never reports status 0 triggers
        ' e-mails.
        AvisoComunicacao(indice)
    End Sub

    ''' <summary>
    ''' Keeps the kernel's template memory in step with funcionarios_digitais. Rows newer than
    ''' digi_id are loaded; if none are new but the joined count differs from digi_total, all
    ''' templates are dropped and everything is reloaded from the start.
    ''' </summary>
    Private Sub CarregaDigitais()
        Dim d As New Dados

        Dim descarrega_templates As Boolean = False
        ' New rows take priority. The count check below runs only when nothing is new.
        If d.TemRegistros("select id from funcionarios_digitais where id > " & digi_id.ToString) Then
            descarrega_templates = True
        Else
            Using Dt As DataTable = d.RetornaTabela("select count(fd.id) as c from funcionarios_digitais fd, funcionarios f where f.id = fd.funcionario_id", 0)
                ' For example, with digi_id 40 and digi_total 40, deleting a row gives a count of
                ' 39, so templates are dropped, digi_id and digi_total go back to 0, and all 39
                ' rows are reloaded.
                If CInt(Dt.Rows(0)("c")) <> digi_total Then
                    oKernel.Bio_DropTemplates()
                    descarrega_templates = True
                    digi_id = 0
                    digi_total = 0
                End If
            End Using
        End If

        If descarrega_templates Then
            ' Rows are ordered by id so that digi_id always marks the last loaded row.
            Using Dtd As DataTable = d.RetornaTabela("select f.n_identificador, fd.template, fd.master, fd.id from funcionarios_digitais fd, funcionarios f where f.id = fd.funcionario_id and fd.id > " & digi_id.ToString & " order by fd.id", 0)
                Dim Hamster As New Hamster
                Dim template As Byte()
                Dim sb As New StringBuilder
                For Each drDigi As DataRow In Dtd.Rows
                    ' Stops between rows once shutdown begins; digi_id already records how far the
                    ' load got.
                    If fechando_servico Then Exit For
                    template = drDigi("template")
                    sb.Length = 0
                    ' Turns the template bytes into a string, one character per byte, which is the
                    ' form Hamster.SetUser takes.
                    For A As Integer = 0 To template.GetUpperBound(0)
                        sb.Append(Chr(template(A)))
                    Next
                    ' A False return aborts the load by throwing. digi_id still holds the last row
                    ' that loaded, so the next run resumes after it.
                    If Not oKernel.Bio_CarregaTemplate(Hamster.SetUser(sb.ToString, drDigi("n_identificador").ToString, drDigi("master"))) Then
                        'chave de biometria excedeu o limite
                        Throw New Exception("Chave de biometria excedeu o limite")
                    End If
                    digi_id = drDigi("id")
                    digi_total += 1
                Next
                Hamster = Nothing
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Stops the timer during the load so runs never overlap. The load runs on thrCARREGA_DIGITAIS
    ''' so Finalizar can join it, and the Finally restarts the timer even after an error.
    ''' </summary>
    Private Sub tmrDigitais_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles tmrDigitais.Elapsed
        Try
            Try
                tmrDigitais.Stop()
                thrCARREGA_DIGITAIS = New Thread(AddressOf CarregaDigitais)
                thrCARREGA_DIGITAIS.Start()
                thrCARREGA_DIGITAIS.Join()
                thrCARREGA_DIGITAIS = Nothing
            Catch ex As Exception
                Log.GravaLog(ex)
            End Try
        Finally
            tmrDigitais.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Queues the offline punches of an Inner device with function 0 and writes them to the batidas
    ''' file. The device code must be numeric for Integer.Parse.
    ''' </summary>
    Private Sub oInner_RegistrosOff(Codigo As String, Registros As System.Collections.Generic.List(Of Inner.sRegistro)) Handles oInner.RegistrosOff
        Try
            Dim arquivoBatidas As New ArquivoBatidas

            For Each reg As Inner.sRegistro In Registros
                InsereRegistro(reg.data, reg.hora, reg.cracha, equipamentos(RetornaIndiceEquipamento(Codigo)).ID, reg.saida, "0")
                arquivoBatidas.InsereRegistro(reg.cracha, reg.data, reg.hora, Integer.Parse(Codigo), reg.saida, 0)
            Next

            arquivoBatidas.Salvar()
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles a live Inner event. A turn commits the pending access through GravaGiro; any other
    ''' event gets the function shift, is decided by ProcessaAcesso with the server time, and is
    ''' answered to the device.
    ''' </summary>
    Private Sub oInner_RegistroOn(Codigo As String, Cracha As String, Tipo As Inner.TipoRegistroOnline, Master As Boolean, Funcao As Byte, Teclado As Boolean) Handles oInner.RegistroOn
        Try
            Dim resultado As sResposta
            If Tipo = Inner.TipoRegistroOnline.Giro Then
                Dim tipoLog As Char = " "c
                If Tipo <> 0 Then
                    If Tipo = Inner.TipoRegistroOnline.Saida Then
                        tipoLog = "S"c
                    Else
                        tipoLog = "E"c
                    End If
                End If

                log_comu.SalvarLinha(LogComunicacao.TipoRegistro.Recebidos, Codigo.PadLeft(5) & " GIRO " & tipoLog)
                GravaGiro(Codigo)

            Else
                ' Logged with the server time, since Inner events bring no timestamp here.
                log_comu.SalvarLinha(Cracha, Now.Date, Now.ToString("HH:mm:ss"), Codigo, Master, Funcao, False, Tipo = Inner.TipoRegistroOnline.Saida, True)

                If Funcao = 255 Then
                    Funcao = 0
                Else : Funcao += 1
                End If
                resultado = ProcessaAcesso(Cracha, Tipo = Inner.TipoRegistroOnline.Saida, Master, Codigo, Funcao, Teclado, Now)
                ' The last argument tells whether a function was chosen. After the shift, Funcao
                ' is 0 only when the device sent 255.
                oInner.Responder(Codigo, resultado.Mensagem, Tipo = Inner.TipoRegistroOnline.Saida, resultado.Negado, Funcao <> 0)
                log_comu.SalvarLinha(LogComunicacao.TipoRegistro.Enviados, Integer.Parse(Codigo).ToString("000") & " " & resultado.Mensagem)
            End If
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors Inner states onto the entry. State Conectar marks the device disconnected and starts
    ''' the alert check; ConfigurarOff marks it connected; other states change nothing, and only
    ''' four of them are logged.
    ''' </summary>
    Private Sub oInner_MudouEstado(Codigo As String, Estado As Inner.EstadoOnline) Handles oInner.MudouEstado
        Try
            Dim indice As Integer = RetornaIndiceEquipamento(Codigo)
            If Estado = Inner.EstadoOnline.ColetarOff Or Estado = Inner.EstadoOnline.Conectar Or Estado = Inner.EstadoOnline.ConfigurarReconectar Or Estado = Inner.EstadoOnline.ConfigurarOn Then
                log_comu.SalvarLinha(LogComunicacao.TipoRegistro.Evento, Codigo.PadLeft(5) & " - Status " & Estado.ToString)
            End If

            If Estado = Inner.EstadoOnline.Conectar Then
                equipamentos(indice).Conectado = False
                AvisoComunicacao(indice)
            ElseIf Estado = Inner.EstadoOnline.ConfigurarOff Then
                equipamentos(indice).Conectado = True
            End If
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Registers a device with the shared oInner, serial on porta_com for link type 0 and TCP/IP
    ''' for type 2. Other link types are not registered with oInner but are still listed. The entry
    ''' gets ThreadIndex -1, and no alert check is started here.
    ''' </summary>
    Private Sub InsereInner(dr As DataRow)
        If oInner Is Nothing Then oInner = New Inner
        If dr("tipo_com") = 0 Then
            oInner.InsereInner(dr("codigo").ToString, Inner.TipoComunicacao.Serial, dr("porta_com"))
        ElseIf dr("tipo_com") = 2 Then
            oInner.InsereInner(dr("codigo").ToString, Inner.TipoComunicacao.TCP_IP, 0)
        End If

        equipamentos.Add(
            New sEquipamento() With _
            {.ID = Integer.Parse(dr("id").ToString), _
            .Codigo = dr("codigo").ToString, _
            .Tipo = TEquipamento.Inner, _
            .ThreadIndex = -1, _
            .Catraca = dr("catraca"), _
            .ControleGiro = dr("controlar_giro"), _
            .Conectado = False, _
            .RegistroPendente = New sRegistro _
            }
        )
    End Sub

    ''' <summary>
    ''' Linear search by code. It returns -1 when the code is absent, and the first match when codes
    ''' repeat.
    ''' </summary>
    Private Function RetornaIndiceEquipamento(Codigo As String) As Integer
        Dim i As Integer
        For i = 0 To equipamentos.Count - 1
            If equipamentos(i).Codigo = Codigo Then Return i
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Same search by kernel handle. Non-kernel entries all hold -1, so searching for -1 returns
    ''' the first of them.
    ''' </summary>
    Private Function RetornaIndiceEquipamento(ThreadIndex As Integer) As Integer
        Dim i As Integer
        For i = 0 To equipamentos.Count - 1
            If equipamentos(i).ThreadIndex = ThreadIndex Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Runs one import cycle. It stops the timer, imports punches on thrIMPORTAR_REGS while refused
    ''' accesses are saved on a second thread, and waits for both. The timer is not restarted here;
    ''' the next punch restarts it.
    ''' </summary>
    Private Sub tmrImportar_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles tmrImportar.Elapsed
        tmrImportar.Stop()
        thrIMPORTAR_REGS = New Thread(AddressOf ImportarRegistros)
        thrIMPORTAR_REGS.Start()
        If gravar_negados Then
            Dim thrN As New Thread(AddressOf oNEGADOS.SalvarAcessos)
            thrN.Start()
            thrN.Join()
        End If
        thrIMPORTAR_REGS.Join()
        thrIMPORTAR_REGS = Nothing
        thrIMPORTAR_NEGADOS = Nothing
    End Sub

    ''' <summary>
    ''' Queues one punch in oREGS under lockRegistros and restarts the import debounce. porPis
    ''' decides whether cracha is matched as a PIS or as a badge number, and nsr carries the device
    ''' sequence number when one is known.
    ''' </summary>
    Private Sub InsereRegistro(data As DateTime, hora As String, cracha As String, equipamento_id As Integer, saida As Boolean, funcao As String, Optional nsr As String = "", Optional porPis As Boolean = False)
        Try
            SyncLock lockRegistros
                tmrImportar.Stop()
                tmrImportar.Start()
                oREGS.IncluirRegistro(data, hora, cracha, equipamento_id, saida, funcao, nsr, If(porPis, Ponto4DLL.TipoCampoImportacao.Pis, Ponto4DLL.TipoCampoImportacao.Numero_Cracha), -1, Nothing, Nothing, Nothing)
            End SyncLock
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    Private Sub ImportarRegistros()

        Try
            ' True only when construction failed before oREGS was created.
            If oREGS Is Nothing Then Exit Sub
            SyncLock lockRegistros
                ' Imports, writes the rejects of this same buffer, then swaps in an empty buffer.
                ' The order matters because SalvarRejeitados reads oREGS.
                oREGS.ImportaBatidas(True)
                SalvarRejeitados()
                oREGS = New Ponto4DLL.clsREGS_OFFLINE
            End SyncLock
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Starts one alert thread per call unless alerts are off or the device was stopped by an OFF
    ''' command. VezesAviso is reset, so each outage may send up to aviso_vezes e-mails.
    ''' thrTESTA_COM keeps only the latest thread, so Finalizar joins that one.
    ''' </summary>
    Private Sub AvisoComunicacao(IndiceEquipamento As Integer)
        If Not aviso_ativar Then Exit Sub
        If equipamentos(IndiceEquipamento).DesconectadoTemp Then Exit Sub
        equipamentos(IndiceEquipamento).VezesAviso = 0
        thrTESTA_COM = New Thread(AddressOf TestaComunicacao)
        thrTESTA_COM.Start(IndiceEquipamento)
    End Sub
    ''' <summary>
    ''' Every aviso_timeout seconds it checks the device. While the device is still down it sends an
    ''' e-mail and counts it; it ends as soon as the device is connected, or after aviso_vezes
    ''' e-mails. For example, a timeout of 60 with 3 e-mails sends them at one, two and three
    ''' minutes, then stops.
    ''' </summary>
    Private Sub TestaComunicacao(index As Object)
        Try
            While equipamentos(CInt(index)).VezesAviso < aviso_vezes
                ' Shutdown is checked before and after the sleep, so shutdown waits on this thread
                ' for at most one sleep interval.
                If fechando_servico Then Exit While
                Thread.Sleep(aviso_timeout * 1000)
                If fechando_servico Then Exit While
                If Not equipamentos(CInt(index)).Conectado Then
                    Dim email As New Emails
                    email.Enviar("Erro Comunicação", "O equipamento " & equipamentos(CInt(index)).Codigo & " não está comunicando.", Nothing)
                Else : Exit While
                End If
                equipamentos(CInt(index)).VezesAviso += 1
            End While

        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles text commands from the listener. OFF&lt;code&gt; stops a device and suppresses its
    ''' alerts; ON&lt;code&gt; restarts it. The prefix ignores letter case but the code must match
    ''' exactly, so "off12" stops device 12. Unknown codes and any other text are ignored.
    ''' </summary>
    Private Sub oTCP_ChegouDados(ESData As String) Handles oTCP.DataArrival
        Try
            Dim indice As Integer
            If ESData.ToUpper.StartsWith("OFF") Then
                indice = RetornaIndiceEquipamento(ESData.Substring(3))
                If indice <> -1 Then
                    equipamentos(indice).DesconectadoTemp = True
                    Finalizar(indice)
                End If
            ElseIf ESData.ToUpper.StartsWith("ON") Then
                indice = RetornaIndiceEquipamento(ESData.Substring(2))
                If indice <> -1 Then
                    equipamentos(indice).DesconectadoTemp = False
                    Iniciar(indice)
                End If
            End If
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets other classes write to the shared communication log. It requires that an Online was
    ''' constructed, since log_comu is created there.
    ''' </summary>
    Public Shared Sub SalvarLog(Tipo As LogComunicacao.TipoRegistro, Linha As String)
        log_comu.SalvarLinha(Tipo, Linha)
    End Sub

#Region " Banco de Dados "

    ''' <summary>
    ''' Retries oPonto4's reconnect every TIMEOUT_SINCRONIZAR seconds until it returns no text,
    ''' logging each failure text. The wait runs in one-second steps, so shutdown stops the loop
    ''' within a second.
    ''' </summary>
    Public Sub ReconectarBancoDeDados()
        Dim resultado As String = ""

        Try
            While True
                resultado = oPonto4.ReconectarBancoDeDados

                If Not resultado Is Nothing AndAlso Not resultado.Length = 0 Then
                    Dim ex As New Exception("Tentativa de reconexão - " & resultado)
                    Log.GravaLog(ex)
                Else
                    Exit While
                End If

                For i As Integer = 1 To TIMEOUT_SINCRONIZAR
                    Threading.Thread.Sleep(1000)
                    If fechando_servico Then
                        Exit Sub
                    End If
                Next
            End While

        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes up to TIMEOUT_SINCRONIZAR attempts, 5 seconds apart, to initialize oPonto4. A False
    ''' result only waits; an exception is rethrown only on the last attempt. After 10 False results
    ''' the method returns without an error.
    ''' </summary>
    Private Sub TestaConexaoBanco()
        Dim Tentativas As Integer
        Tentativas = TIMEOUT_SINCRONIZAR
        For t As Integer = 1 To Tentativas
            Try
                If oPonto4.Inicializar(True) Then Exit For
                Thread.Sleep(5000)
                If fechando_servico Then
                    Exit For
                End If
            Catch ex As Exception
                If t = Tentativas Then Throw
                Threading.Thread.Sleep(5000)
            End Try
        Next
    End Sub

#End Region

#Region "Métodos para Integração com o visualizador"

    ''' <summary>
    ''' Pushes one access to every registered client. A client whose callback throws is collected
    ''' and removed after the loop, because the dictionary cannot change while it is being
    ''' enumerated. The callbacks run inside the lock, so a slow client delays the notifications of
    ''' other devices.
    ''' </summary>
    Public Sub InformarAcessoOnline(dadosAcesso As DadosAcessoOnline)

        Dim listaPendentes As New List(Of String)

        ' Os equipamentos avisam cada um na sua thread: a lista não pode mudar enquanto outra a percorre.
        SyncLock s_listaContexto
            For Each item As KeyValuePair(Of String, IComunicacaoCallback) In s_listaContexto
                Try
                    item.Value.AcessoOnline(dadosAcesso)
                Catch ex As Exception
                    listaPendentes.Add(item.Key)
                End Try
            Next

            For Each chave As String In listaPendentes
                s_listaContexto.Remove(chave)
            Next
        End SyncLock

    End Sub

    ''' <summary>
    ''' Manual release requested by a client. It runs ProcessaAcesso as an entry with function 0,
    ''' keyboard flag on and the server time, passing the ID as text with acessoVisualizador set, so
    ''' the turnstile hold is skipped.
    ''' </summary>
    Public Sub LiberarAcesso(nIdentificador As String, equipamentoId As Integer) Implements IServidorComunicacao.LiberarAcesso
        ProcessaAcesso(nIdentificador, False, False, equipamentoId.ToString(), 0, True, Now, True)
    End Sub

#End Region

#Region "Métodos para integração com o Sistema"
    ''' <summary>
    ''' Completion event of ColetaEventos and ColetaEventosEx. On success it reads the AFD file as
    ''' Windows-1252 into _dadosAFD, one row per non-empty line. _terminouColeta is set last, so the
    ''' waiting job never sees a half-filled table.
    ''' </summary>
    Private Sub oKernel_OnColetaEventos(pThreadIndex As Integer, pResultado As Boolean, pQtdeRegColetados As Integer, pPathAFD As String) Handles oKernel.OnColetaEventos
        If pResultado Then

            _dadosAFD = New DataTable("AFD")

            _dadosAFD.Columns.Add("linha", GetType(String))

            Dim linha As String
            'ler todas as linhas do arquivo e criar uma string com o conteúdo do arquivo
            Using stream As StreamReader = New StreamReader(pPathAFD, Encoding.GetEncoding(1252))
                Do While Not stream.EndOfStream
                    linha = stream.ReadLine()

                    If Not String.IsNullOrEmpty(linha) Then
                        _dadosAFD.Rows.Add(linha)
                    End If
                Loop
            End Using

            _erroColeta = False
        Else
            _dadosAFD = Nothing
            _erroColeta = True
        End If

        _terminouColeta = True
    End Sub

    ''' <summary>
    ''' Code 5, for example, gives CaminhoAplicacao followed by AFD5.txt. The collection job deletes
    ''' this file after reading it.
    ''' </summary>
    Private Function RetornaCaminhoAFD(CodigoEquipamento As String) As String
        Return CaminhoAplicacao & "AFD" & CodigoEquipamento & ".txt"
    End Function

    ''' <summary>
    ''' Sticky error. Once a non-zero kernel error is stored, it is returned until a retry loop sets
    ''' _ultimoErroKernel back to 0; while it is 0, each call asks oKernel again.
    ''' </summary>
    Public Function RetornaUltimoErro(IndiceEquipamento As Integer) As Integer
        If _ultimoErroKernel = 0 Then
            Dim erro As Integer = oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex)
            If erro <> 0 Then _ultimoErroKernel = erro
        End If
        Return _ultimoErroKernel
    End Function

    ''' <summary>
    ''' Maps a kernel error code to a message in Portuguese for the user. Codes 12 and 19 are also
    ''' tested directly by the collection and user jobs, and unlisted codes get a generic message.
    ''' </summary>
    Private Function RetornaErroHenry7x(codigoErro As Integer) As String
        Select Case codigoErro
            Case 0
                Return "Houve um erro desconhecido"
            Case 1
                Return "Ultrapassado tempo máximo de espera"
            Case 2
                Return "Firmware não suporta comando"
            Case 3
                Return "Cabeçalho do pacote inválido"
            Case 4
                Return "Dados do pacote inválido"
            Case 5
                Return "Operação abortada por solicitação online"
            Case 6
                Return "Não foi possível conectar com o equipamento"
            Case 7
                Return "Não foi possível receber todos os dados esperados"
            Case 8
                Return "Cabeçalho do pacote inválido"
            Case 9
                Return "Particionamento não suporta quantidade de dados"
            Case 11
                Return "Tipo de comunicação não suporta comando"
            Case 12
                Return "Sem registros"
            Case 13
                Return "Quantidade de itens limite atingida"
            Case 14
                Return "Número/ID do equipamento inválido"
            Case 15
                Return "Item solicitado não existe"
            Case 16
                Return "Existem itens duplicados na lista"
            Case 17
                Return "Ping não foi realizado com sucesso"
            Case 18
                Return "Detectada lentidão na conexão podendo causar perda de dados"
            Case 19
                Return "Registro não existe na lista"
            Case 20
                Return "Registro existe na lista"
            Case 21
                Return "Lista de registros está cheia"
            Case 22
                Return "Evento não existe"
            Case 23
                Return "Parâmetros inválidos"
            Case 24
                Return "Coleta cancelada"
            Case 101
                Return "Não foi possível enviar os dados corretamente"
            Case 102
                Return "Não foi possível receber os dados corretamente"
            Case 201
                Return "Módulo biométrico não aceitou o comando"
            Case 202
                Return "Módulo biométrico sem usuários"
            Case 203
                Return "Capacidade do buffer para módulo biométrico ultrapassada"
            Case 301
                Return "Porta serial inválida"
            Case 302
                Return "Comando inválido para a configuração atual"
            Case 303
                Return "Particionamento não é válido"
            Case 304
                Return "Thread não foi encontrada"
            Case 305
                Return "Erro de template inválida"
            Case 306
                Return "Facility code inválido"
            Case 307
                Return "ID do controlador inválido"
            Case 308
                Return "Quantidade de períodos no horário inválida"
            Case 309
                Return "A porta definida já está em uso por outro equipamento"
            Case 310
                Return "A porta de comunicação está sendo utilizada por outro processo"
            Case 401
                Return "Número/ID do equipamento inválido"
            Case 402
                Return "Dados do Cartucho USB inconsistentes"
            Case 403
                Return "Dados do Cartucho USB inconsistentes"
            Case 404
                Return "Dados do Cartucho USB inconsistentes"
            Case 405
                Return "Arquivo USB inválido para capacidade do cartucho"
            Case 406
                Return "Número de chips inválido"
            Case 407
                Return "Falha na montagem do protocolo USB"
            Case 500
                Return "Resposta inválida recebida"
            Case 501
                Return "Comando inválido recebido pelo relógio"
            Case 502
                Return "Versão incompatível com o Relógio"
            Case 503
                Return "Status errado foi recebido pelo relógio"
            Case 504
                Return "Tamanho dos Reg. diferentes foi recebido pelo relógio"
            Case 505
                Return "Número dos Reg. inválido foi recebido pelo relógio"
            Case 506
                Return "Relógio recebeu cabeçalho com erro de check sum"
            Case 601
                Return "Chave de biometria excedeu o limite"
            Case 602
                Return "Formato da template inválido"
            Case 603
                Return "Kernel7x não está licenciado para este serviço"
            Case 700
                Return "Colete registros antes de executar essa operação"
            Case Else
                Return "Houve um erro inesperado na comunicação"
        End Select
    End Function

    ''' <summary>
    ''' Retry policy for the job loops. It stops when the last call left no error, and otherwise
    ''' allows up to N_TENTATIVAS further attempts one second apart. Five failures then a success
    ''' make six calls; six failures in a row end after the sixth call with the error still set.
    ''' </summary>
    Private Function ContinuarTentando(IndiceEquipamento As Integer) As Boolean
        If RetornaUltimoErro(IndiceEquipamento) = 0 Then Return False
        If _tentativasGprs >= N_TENTATIVAS Then Return False
        _tentativasGprs += 1

        Thread.Sleep(1000)
        System.Windows.Forms.Application.DoEvents()
        Return True
    End Function

    ''' <summary>
    ''' Before a job on a ManterSincronizado device, waits up to 10 minutes, in 100 ms steps, for
    ''' Conectado. Cancel and shutdown return True so the caller's own checks handle them; a timeout
    ''' returns the still-false state.
    ''' </summary>
    Private Function AguardaSincronia(IndiceEquipamento As Integer) As Boolean
        If Not equipamentos(IndiceEquipamento).ManterSincronizado Then Return True

        Dim inicio As Date = Now
        While Not equipamentos(IndiceEquipamento).Conectado
            If _cancelouComu Then Return True
            If (Now - inicio).TotalMinutes >= 10 Then
                Exit While
            End If

            If fechando_servico Then Return True
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(100)
        End While

        Return equipamentos(IndiceEquipamento).Conectado

    End Function

    ''' <summary>
    ''' Sends progress through the callback channel of _contexto, which belongs to the client that
    ''' started the latest job.
    ''' </summary>
    Private Sub InformaProgresso(Mensagem As String, Atual As Integer, Total As Integer)
        Dim contexto As IComunicacaoCallback = _contexto.GetCallbackChannel(Of IComunicacaoCallback)()
        contexto.Progresso(Mensagem, Atual, Total)
    End Sub

    ''' <summary>
    ''' Flags the running job to stop. The one-second pause gives its loops time to see the flag
    ''' before the call returns.
    ''' </summary>
    Public Sub Cancelar() Implements IServidorComunicacao.Cancelar
        _cancelouComu = True
        Threading.Thread.Sleep(1000)
    End Sub

    ''' <summary>
    ''' Job body run by ComunicacaoGenerica. It may fill dados, whose rows are then streamed to the
    ''' client.
    ''' </summary>
    Private Delegate Function dlgComunicacaoGenerica(ByRef dados As DataTable) As RespostaComunicacao

    ''' <summary>
    ''' Runs a device job on a new thrCOMUNICACAO and returns at once. The thread clears the cancel
    ''' flag, waits for sync, and runs the job. It then streams each result row as a DadosCelula
    ''' array and sends FimComunicacao, all through the callback captured in _contexto.
    ''' </summary>
    Private Sub ComunicacaoGenerica(index As Integer, Comu As dlgComunicacaoGenerica)
        ' Captured now because OperationContext.Current is set only on the WCF call's own thread,
        ' not on the new one.
        _contexto = OperationContext.Current
        thrCOMUNICACAO = New Thread(Sub()
                                        Dim resp As New RespostaComunicacao
                                        Dim dados As DataTable = Nothing
                                        Dim contexto As IComunicacaoCallback = Nothing

                                        Try
                                            _cancelouComu = False
                                            contexto = _contexto.GetCallbackChannel(Of IComunicacaoCallback)()

                                            If Not AguardaSincronia(index) Then
                                                resp.Erro = True
                                                resp.Mensagem = "Não foi possível sincronizar comunicação GPRS"
                                                ' Exit Sub still runs the Finally block, so the
                                                ' client receives this error result.
                                                Exit Sub
                                            End If

                                            If fechando_servico Then
                                                resp.Erro = True
                                                resp.Mensagem = "Finalizou serviço online"
                                                Exit Sub
                                            End If

                                            ' A cancel that arrives during the sync wait skips the
                                            ' job entirely.
                                            If Not _cancelouComu Then resp = Comu(dados)

                                        Catch ex As Exception
                                            Log.GravaLog(ex)
                                            resp.Erro = True
                                            resp.Mensagem = "Houve um erro na comunicação: " & ex.Message
                                        Finally
                                            Try
                                                If contexto IsNot Nothing Then
                                                    If dados IsNot Nothing Then
                                                        For Each linha As DataRow In dados.Rows
                                                            ' After a cancel, no more rows and no final result
                                                            ' are sent.
                                                            If _cancelouComu Then Exit For

                                                            Dim celulas As New List(Of DadosCelula)
                                                            For Each coluna As DataColumn In dados.Columns
                                                                celulas.Add(New DadosCelula With {.NomeColuna = coluna.ColumnName, .ValorColuna = linha(coluna.ColumnName)})
                                                            Next
                                                            contexto.LinhaDadosRetorno(celulas.ToArray)
                                                        Next
                                                    End If
                                                    If Not _cancelouComu Then contexto.FimComunicacao(resp)
                                                End If
                                            Catch ex As Exception
                                                Log.GravaLog(ex)
                                            End Try
                                        End Try

                                    End Sub)
        thrCOMUNICACAO.Start()
    End Sub

    ''' <summary>
    ''' Sends the server's current time to the device with retries. On failure the message comes
    ''' from the kernel's last error.
    ''' </summary>
    Public Sub IniciarEnviarDataHora(CodigoEquipamento As String) Implements IServidorComunicacao.IniciarEnviarDataHora
        Dim IndiceEquipamento As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(IndiceEquipamento, Function()
                                                   Dim r As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}
                                                   InformaProgresso("Enviando data e hora", 0, 0)

                                                   _tentativasGprs = 0
                                                   Do
                                                       If _cancelouComu Then Return r
                                                       _ultimoErroKernel = 0
                                                       r.Erro = Not oKernel.EnviaDataHora(equipamentos(IndiceEquipamento).ThreadIndex, Now)
                                                       If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                   Loop
                                                   If r.Erro Then r.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex))

                                                   Return r
                                               End Function)
    End Sub

    ''' <summary>
    ''' Queues people, periods and schedules in oKernel inside a large transfer. It then sends them
    ''' in that order, each step only if the previous one succeeded. EndLargeTransfer is called on
    ''' every exit path, including each cancel.
    ''' </summary>
    Public Sub IniciarEnviarListaAcesso(CodigoEquipamento As String, Pessoas As DataTable, Horarios As DataTable, Periodos As DataTable) Implements IServidorComunicacao.IniciarEnviarListaAcesso
        Dim IndiceEquipamento As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(IndiceEquipamento, Function()
                                                   Dim r As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}
                                                   Dim codigo As Integer = 0
                                                   Dim qt_pessoas As Integer = 0
                                                   Dim qt_horarios As Integer = 0
                                                   Dim qt_periodos As Integer = 0

                                                   oKernel.BeginLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)

                                                   Dim matricula As String, horario_id As Integer, verificar_digital As Boolean, validade_inicio As DateTime, validade_fim As DateTime, fmaster As Boolean, fvisitante As Boolean, operacao As SAcessoOffline, tem_validade As Boolean
                                                   For Each linha As DataRow In Pessoas.Rows
                                                       matricula = linha("matricula").ToString
                                                       horario_id = linha("horario")
                                                       verificar_digital = linha("verificar_digital")
                                                       validade_inicio = linha("validade_inicio")
                                                       validade_fim = linha("validade_fim")
                                                       fmaster = linha("master")
                                                       fvisitante = linha("visitante")

                                                       ' Schedule 999 is sent as always allowed and 998 as
                                                       ' no access, both with schedule 0; any other number
                                                       ' is a normal schedule.
                                                       If horario_id = 999 Then
                                                           operacao = SAcessoOffline.soLiberado
                                                           horario_id = 0
                                                       ElseIf horario_id = 998 Then
                                                           operacao = SAcessoOffline.soSemAcesso
                                                           horario_id = 0
                                                       Else : operacao = SAcessoOffline.soHorNormal
                                                       End If

                                                       ' Validity is sent as active only when both dates
                                                       ' differ from the Date default.
                                                       tem_validade = validade_inicio <> Nothing And validade_fim <> Nothing

                                                       oKernel.Add_ItemAcesso(equipamentos(IndiceEquipamento).ThreadIndex, matricula, horario_id, operacao, validade_inicio, validade_fim, tem_validade, False, False, False, verificar_digital, fmaster, fvisitante)
                                                       If _cancelouComu Then
                                                           oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                           Return r
                                                       End If
                                                       qt_pessoas += 1
                                                   Next

                                                   For Each linha As DataRow In Periodos.Rows
                                                       oKernel.Add_Periodo(equipamentos(IndiceEquipamento).ThreadIndex, linha("horario"), linha("tolerancia"), linha("domingo"), linha("segunda"), linha("terca"), linha("quarta"), linha("quinta"), linha("sexta"), linha("sabado"), linha("feriado"))
                                                       If _cancelouComu Then
                                                           oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                           Return r
                                                       End If
                                                       qt_periodos += 1
                                                   Next

                                                   For Each linha As DataRow In Horarios.Rows
                                                       oKernel.Add_Horario(equipamentos(IndiceEquipamento).ThreadIndex, linha("periodos").ToString, codigo)
                                                       If _cancelouComu Then
                                                           oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                           Return r
                                                       End If
                                                       qt_horarios += 1
                                                   Next

                                                   ' The counts from the queuing loops only feed the
                                                   ' progress text.
                                                   InformaProgresso(String.Format("Enviando {0} funcionário(s)", qt_pessoas), 0, 0)
                                                   _tentativasGprs = 0
                                                   Do
                                                       If _cancelouComu Then
                                                           oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                           Return r
                                                       End If
                                                       _ultimoErroKernel = 0
                                                       r.Erro = Not oKernel.EnviaListaAcesso(equipamentos(IndiceEquipamento).ThreadIndex)
                                                       If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                   Loop

                                                   If r.Erro Then
                                                       r.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex))
                                                   Else
                                                       InformaProgresso(String.Format("Enviando {0} período(s)", qt_periodos), 0, 0)
                                                       _tentativasGprs = 0
                                                       Do
                                                           If _cancelouComu Then
                                                               oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                               Return r
                                                           End If
                                                           _ultimoErroKernel = 0
                                                           r.Erro = Not oKernel.EnviaPeriodos(equipamentos(IndiceEquipamento).ThreadIndex)
                                                           If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                       Loop

                                                       If r.Erro Then
                                                           r.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex))
                                                       Else
                                                           InformaProgresso(String.Format("Enviando {0} horário(s)", qt_horarios), 0, 0)
                                                           _tentativasGprs = 0
                                                           Do
                                                               If _cancelouComu Then
                                                                   oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                                   Return r
                                                               End If
                                                               _ultimoErroKernel = 0
                                                               r.Erro = Not oKernel.EnviaHorarios(equipamentos(IndiceEquipamento).ThreadIndex)
                                                               If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                           Loop

                                                           If r.Erro Then
                                                               r.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex))
                                                           End If
                                                       End If
                                                   End If

                                                   ' Reached both on success and on error.
                                                   oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)

                                                   Return r
                                               End Function)
    End Sub

    ''' <summary>
    ''' Queues each siren row, then sends all of them with retries. No large transfer is begun here,
    ''' so a cancel simply returns.
    ''' </summary>
    Public Sub IniciarEnviarSirenes(CodigoEquipamento As String, Sirenes As DataTable) Implements IServidorComunicacao.IniciarEnviarSirenes
        Dim IndiceEquipamento As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(IndiceEquipamento, Function()
                                                   Dim r As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}
                                                   Dim qt_sirenes As Integer = 0

                                                   For Each linha As DataRow In Sirenes.Rows
                                                       oKernel.Add_Acionamento(equipamentos(IndiceEquipamento).ThreadIndex, linha("horario"), linha("tempo"), linha("domingo"), linha("segunda"), linha("terca"), linha("quarta"), linha("quinta"), linha("sexta"), linha("sabado"), linha("feriado"))
                                                       If _cancelouComu Then Return r
                                                       qt_sirenes += 1
                                                   Next

                                                   InformaProgresso(String.Format("Enviando {0} sirene(s)", qt_sirenes), 0, 0)
                                                   _tentativasGprs = 0
                                                   Do
                                                       If _cancelouComu Then Return r
                                                       _ultimoErroKernel = 0
                                                       r.Erro = Not oKernel.EnviaAcionamentos(equipamentos(IndiceEquipamento).ThreadIndex)
                                                       If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                   Loop
                                                   If r.Erro Then r.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex))

                                                   Return r
                                               End Function)
    End Sub

    ''' <summary>
    ''' Same pattern for holidays: one Add_Feriado per row, then a single send with retries.
    ''' </summary>
    Public Sub IniciarEnviarFeriados(CodigoEquipamento As String, Feriados As DataTable) Implements IServidorComunicacao.IniciarEnviarFeriados
        Dim IndiceEquipamento As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(IndiceEquipamento, Function()
                                                   Dim r As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}
                                                   Dim qt_feriados As Integer = 0

                                                   For Each linha As DataRow In Feriados.Rows
                                                       oKernel.Add_Feriado(equipamentos(IndiceEquipamento).ThreadIndex, linha("data"))
                                                       If _cancelouComu Then Return r
                                                       qt_feriados += 1
                                                   Next

                                                   InformaProgresso(String.Format("Enviando {0} feriado(s)", qt_feriados), 0, 0)
                                                   _tentativasGprs = 0
                                                   Do
                                                       If _cancelouComu Then Return r
                                                       _ultimoErroKernel = 0
                                                       r.Erro = Not oKernel.EnviaFeriados(equipamentos(IndiceEquipamento).ThreadIndex)
                                                       If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                   Loop
                                                   If r.Erro Then r.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex))

                                                   Return r
                                               End Function)
    End Sub

    ''' <summary>
    ''' Same pattern for the fixed-text messages: one Add_MsgEspec per row, then a single send with
    ''' retries.
    ''' </summary>
    Public Sub IniciarEnviarMensagensEspecificas(CodigoEquipamento As String, Mensagens As DataTable) Implements IServidorComunicacao.IniciarEnviarMensagensEspecificas
        Dim IndiceEquipamento As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(IndiceEquipamento, Function()
                                                   Dim r As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}
                                                   Dim qt_msgs As Integer = 0

                                                   For Each linha As DataRow In Mensagens.Rows
                                                       oKernel.Add_MsgEspec(equipamentos(IndiceEquipamento).ThreadIndex, SMsgEstilo.msTexto, linha("tempo"), linha("linha1").ToString, linha("linha2").ToString, linha("matriculas").ToString, linha("data"), linha("todos_dias"))
                                                       If _cancelouComu Then Return r
                                                       qt_msgs += 1
                                                   Next

                                                   InformaProgresso(String.Format("Enviando {0} mensagens", qt_msgs), 0, 0)
                                                   _tentativasGprs = 0
                                                   Do
                                                       If _cancelouComu Then Return r
                                                       _ultimoErroKernel = 0
                                                       r.Erro = Not oKernel.EnviaMsgsEspecificas(equipamentos(IndiceEquipamento).ThreadIndex)
                                                       If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                   Loop
                                                   If r.Erro Then r.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex))

                                                   Return r
                                               End Function)
    End Sub

    ''' <summary>
    ''' Same pattern for the device functions: one Add_Funcao per row, then a single send with
    ''' retries.
    ''' </summary>
    Public Sub IniciarEnviarFuncoes(CodigoEquipamento As String, Funcoes As DataTable) Implements IServidorComunicacao.IniciarEnviarFuncoes
        Dim IndiceEquipamento As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(IndiceEquipamento, Function()
                                                   Dim r As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}
                                                   Dim qt_funcoes As Integer = 0

                                                   For Each linha As DataRow In Funcoes.Rows
                                                       oKernel.Add_Funcao(equipamentos(IndiceEquipamento).ThreadIndex, linha("ativar"), linha("liberar_acesso"), linha("mensagem").ToString, linha("tempo"))
                                                       If _cancelouComu Then Return r
                                                       qt_funcoes += 1
                                                   Next

                                                   InformaProgresso(String.Format("Enviando {0} funções", qt_funcoes), 0, 0)
                                                   _tentativasGprs = 0
                                                   Do
                                                       If _cancelouComu Then Return r
                                                       _ultimoErroKernel = 0
                                                       r.Erro = Not oKernel.EnviaFuncoes(equipamentos(IndiceEquipamento).ThreadIndex)
                                                       If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                   Loop
                                                   If r.Erro Then r.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex))

                                                   Return r
                                               End Function)
    End Sub

    ''' <summary>
    ''' Collects stored punches from a kernel device packet by packet and returns them as rows. Each
    ''' packet is deleted after reading, and every step has its own retries.
    ''' </summary>
    Public Sub IniciarReceberRegistros(CodigoEquipamento As String) Implements IServidorComunicacao.IniciarReceberRegistros
        Dim IndiceEquipamento As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(IndiceEquipamento, Function(ByRef dados As DataTable)
                                                   Dim r As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}

                                                   Dim qt_pacotes As Integer
                                                   Dim qtReg As Integer
                                                   Dim numeroEquip As Byte = 0
                                                   Dim funcao As Byte = 0
                                                   Dim fPis As String = ""
                                                   Dim fData As Date = Nothing
                                                   Dim sFlagRegistro As SFlagRegistro = 0
                                                   Dim fLivre As Boolean = False
                                                   Dim fVazio As Boolean = False
                                                   Dim fMaster As Boolean = False
                                                   Dim fVisitante As Boolean = False
                                                   Dim fonteEntrada As SFonteEntrada = 0
                                                   Dim sFlagNegado As STipoNegado = 4
                                                   Dim apagou_pacote As Boolean
                                                   Dim i As Integer = 0
                                                   Dim j As Integer = 0

                                                   dados = New DataTable("registros")
                                                   dados.Columns.Add("datahora", GetType(Date))
                                                   dados.Columns.Add("saida", GetType(Boolean))
                                                   dados.Columns.Add("matricula", GetType(String))
                                                   dados.Columns.Add("equipamento_numero", GetType(Byte))
                                                   dados.Columns.Add("funcao", GetType(Byte))
                                                   dados.Columns.Add("negado", GetType(Boolean))
                                                   dados.Columns.Add("flag", GetType(Integer))

                                                   oKernel.BeginLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)

                                                   _tentativasGprs = 0
                                                   Do
                                                       If _cancelouComu Then
                                                           oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                           Return r
                                                       End If
                                                       _ultimoErroKernel = 0
                                                       ' A positive count stops the retries at once, and a
                                                       ' count of 0 with no error also stops them. A
                                                       ' negative count is reported below as a connection
                                                       ' failure.
                                                       qt_pacotes = oKernel.RecebeQtRegistros(equipamentos(IndiceEquipamento).ThreadIndex)
                                                       If qt_pacotes > 0 Then Exit Do
                                                       If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                   Loop

                                                   If Not _cancelouComu Then
                                                       If qt_pacotes < 0 Then
                                                           r.Erro = True
                                                           r.Mensagem = "Não foi possível conectar ao equipamento"
                                                       ElseIf qt_pacotes > 0 Then
                                                           ' The progress total assumes 100 records per packet,
                                                           ' so 250 records show 3 packets.
                                                           j = Math.Ceiling(qt_pacotes / 100)

                                                           Do
                                                               If _cancelouComu Then
                                                                   oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                                   Return r
                                                               End If
                                                               InformaProgresso(String.Format("Recebido(s) {0} de {1} pacote(s)", i, j), i, j)
                                                               i += 1
                                                               _tentativasGprs = 0
                                                               Do
                                                                   If _cancelouComu Then
                                                                       oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                                       Return r
                                                                   End If
                                                                   _ultimoErroKernel = 0
                                                                   apagou_pacote = oKernel.RecebePacote(equipamentos(IndiceEquipamento).ThreadIndex)
                                                                   ' Error 12 ends the retries. The outer loop then
                                                                   ' stops if RecebePacote returned False.
                                                                   If RetornaUltimoErro(IndiceEquipamento) = 12 Then Exit Do
                                                                   If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                               Loop
                                                               If Not apagou_pacote Then Exit Do
                                                               System.Windows.Forms.Application.DoEvents()

                                                               qtReg = oKernel.QuantRegsColetados(equipamentos(IndiceEquipamento).ThreadIndex)

                                                               For n As Integer = 1 To qtReg
                                                                   'Le a coleta
                                                                   oKernel.RegistroOff(equipamentos(IndiceEquipamento).ThreadIndex, numeroEquip, funcao, fPis, fData, sFlagRegistro, fLivre, fVazio, fMaster, fVisitante, fonteEntrada, sFlagNegado)
                                                                   ' Values follow the column order: datahora, saida,
                                                                   ' matricula, equipamento_numero, funcao, negado,
                                                                   ' flag.
                                                                   dados.Rows.Add(fData, fLivre, fPis, numeroEquip, funcao, fVisitante, sFlagRegistro)
                                                               Next

                                                               _tentativasGprs = 0
                                                               Do
                                                                   If _cancelouComu Then
                                                                       oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                                       Return r
                                                                   End If
                                                                   _ultimoErroKernel = 0
                                                                   apagou_pacote = oKernel.ApagaUltimoPacote(equipamentos(IndiceEquipamento).ThreadIndex)
                                                                   If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                               Loop
                                                               ' Any error still set, such as a failed delete,
                                                               ' stops the collection.
                                                               If RetornaUltimoErro(IndiceEquipamento) <> 0 Then Exit Do
                                                           Loop
                                                       End If

                                                       ' Error 12 at the end is not reported, so an empty
                                                       ' device counts as success.
                                                       If RetornaUltimoErro(IndiceEquipamento) <> 0 And RetornaUltimoErro(IndiceEquipamento) <> 12 Then
                                                           r.Erro = True
                                                           r.Mensagem = RetornaErroHenry7x(RetornaUltimoErro(IndiceEquipamento))
                                                       End If
                                                   End If

                                                   oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                   Return r
                                               End Function)
    End Sub

    ''' <summary>
    ''' Lists the fingerprint users on the device. It asks for the list up to N_TENTATIVAS times,
    ''' then reads entries until an empty PIS marks the end; a count of 0 returns an empty table.
    ''' </summary>
    Public Sub IniciarListarDigitais(CodigoEquipamento As String) Implements IServidorComunicacao.IniciarListarDigitais
        Dim IndiceEquipamento As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(IndiceEquipamento, Function(ByRef dados As DataTable)
                                                   Dim r As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}
                                                   Dim quant As Integer
                                                   Dim pis As String = ""
                                                   Dim TemplateID As String = ""
                                                   Dim dedo As Byte
                                                   Dim master As Boolean

                                                   dados = New DataTable("lista")
                                                   dados.Columns.Add("id", GetType(String))
                                                   dados.Columns.Add("matricula", GetType(String))
                                                   dados.Columns.Add("dedo", GetType(Byte))
                                                   dados.Columns.Add("master", GetType(Boolean))

                                                   oKernel.BeginLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)

                                                   'Listar todos os pis
                                                   InformaProgresso("Listando digitais", 0, 0)
                                                   quant = oKernel.Bio_UsuariosQuant(equipamentos(IndiceEquipamento).ThreadIndex)
                                                   If quant <> 0 Then
                                                       For i As Integer = 1 To N_TENTATIVAS
                                                           If _cancelouComu Then Exit For
                                                           If oKernel.Bio_RecListaUsuarios(equipamentos(IndiceEquipamento).ThreadIndex) Then
                                                               Do While Not _cancelouComu
                                                                   oKernel.Bio_GetUsuario(equipamentos(IndiceEquipamento).ThreadIndex, pis, TemplateID, dedo, master)
                                                                   If pis = "" Then Exit Do
                                                                   dados.Rows.Add(TemplateID, pis, dedo, master)
                                                               Loop
                                                               Exit For
                                                           ElseIf i = N_TENTATIVAS Then
                                                               r.Erro = True
                                                               r.Mensagem = "Não foi possível conectar ao equipamento"
                                                               Exit For

                                                           End If
                                                       Next
                                                   End If

                                                   oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                   Return r
                                               End Function)
    End Sub

    ''' <summary>
    ''' Deletes every template on the device with retries, inside a large transfer.
    ''' </summary>
    Public Sub IniciarApagarTodasDigitais(CodigoEquipamento As String) Implements IServidorComunicacao.IniciarApagarTodasDigitais
        Dim IndiceEquipamento As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(IndiceEquipamento, Function()
                                                   Dim r As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}

                                                   oKernel.BeginLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)

                                                   InformaProgresso("Apagando todas digitais", 0, 0)
                                                   Do
                                                       If _cancelouComu Then
                                                           oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                           Return r
                                                       End If
                                                       _ultimoErroKernel = 0
                                                       r.Erro = Not oKernel.Bio_DelTemplateTodas(equipamentos(IndiceEquipamento).ThreadIndex)
                                                       If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                   Loop

                                                   If r.Erro Then
                                                       r.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex))
                                                   End If

                                                   oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)

                                                   Return r
                                               End Function)
    End Sub
    ''' <summary>
    ''' Deletes templates one by one with progress. The first failure stops the rest and reports its
    ''' kernel error.
    ''' </summary>
    Public Sub IniciarApagarDigitais(CodigoEquipamento As String, Lista As DataTable) Implements IServidorComunicacao.IniciarApagarDigitais
        Dim IndiceEquipamento As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(IndiceEquipamento, Function()
                                                   Dim r As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}
                                                   Dim i As Integer = 0

                                                   oKernel.BeginLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                   For Each linha As DataRow In Lista.Rows
                                                       i += 1
                                                       InformaProgresso(String.Format("Apagando digital {0} de {1}", i, Lista.Rows.Count), i, Lista.Rows.Count)

                                                       Do
                                                           ' Exit For inside the Do leaves the row loop, so a
                                                           ' cancel still reaches EndLargeTransfer.
                                                           If _cancelouComu Then Exit For
                                                           _ultimoErroKernel = 0
                                                           r.Erro = Not oKernel.Bio_DelTemplate(equipamentos(IndiceEquipamento).ThreadIndex, linha("template_codigo").ToString, True)
                                                           If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                       Loop

                                                       If r.Erro Then
                                                           r.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex))
                                                           Exit For
                                                       End If
                                                   Next
                                                   oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)

                                                   Return r
                                               End Function)
    End Sub

    ''' <summary>
    ''' Fetches each listed template up to N_TENTATIVAS times, one second apart. An empty answer
    ''' after all tries stops the job with an error.
    ''' </summary>
    Public Sub IniciarReceberDigitais(CodigoEquipamento As String, Lista As DataTable) Implements IServidorComunicacao.IniciarReceberDigitais
        Dim IndiceEquipamento As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(IndiceEquipamento, Function(ByRef dados As DataTable)
                                                   Dim r As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}
                                                   Dim i As Integer = 0
                                                   Dim val As String = ""

                                                   dados = New DataTable("digitais")
                                                   dados.Columns.Add("template_codigo", GetType(String))
                                                   dados.Columns.Add("template", GetType(Byte()))

                                                   oKernel.BeginLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)

                                                   For Each linha As DataRow In Lista.Rows
                                                       If _cancelouComu Then Exit For
                                                       i += 1
                                                       InformaProgresso(String.Format("Recebendo digital {0} de {1}", i, Lista.Rows.Count), i, Lista.Rows.Count)

                                                       For j As Integer = 1 To N_TENTATIVAS
                                                           val = oKernel.Bio_RecTemplate(equipamentos(IndiceEquipamento).ThreadIndex, linha("template_codigo").ToString)

                                                           If String.IsNullOrEmpty(val) Then
                                                               Thread.Sleep(1000)
                                                           Else
                                                               Exit For
                                                           End If

                                                       Next

                                                       If String.IsNullOrEmpty(val) Then
                                                           r.Erro = True
                                                           r.Mensagem = "Houve um erro ao receber a digital '" & linha("template_codigo").ToString & "'."
                                                           Exit For
                                                       End If

                                                       ' The first four characters of the answer are
                                                       ' dropped, and each remaining character becomes one
                                                       ' byte; a 404-character answer gives a 400-byte
                                                       ' template.
                                                       Dim b(val.Length - 5) As Byte
                                                       For j As Integer = 0 To b.Length - 1
                                                           b(j) = Asc(val.Chars(j + 4))
                                                       Next

                                                       dados.Rows.Add(linha("template_codigo").ToString, b)

                                                   Next

                                                   oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)

                                                   Return r
                                               End Function)
    End Sub

    ''' <summary>
    ''' Sends templates to the device. Rows are expected grouped by n_identificador, because the
    ''' device's templates are deleted only when the person changes from the previous row. For each
    ''' row it then checks free space and sends the template, each step with retries.
    ''' </summary>
    Public Sub IniciarEnviarDigitais(CodigoEquipamento As String, Lista As DataTable) Implements IServidorComunicacao.IniciarEnviarDigitais
        Dim IndiceEquipamento As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(IndiceEquipamento, Function()
                                                   Dim r As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}
                                                   Dim i As Integer = 0
                                                   Dim template() As Byte
                                                   Dim sb As New StringBuilder
                                                   Dim sn_id As String = ""
                                                   Dim v As String = ""
                                                   Dim digiCadastrada As Boolean
                                                   Dim UsuarioTamanhoHenry As Integer = 0

                                                   oKernel.BeginLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)

                                                   For Each linha As DataRow In Lista.Rows
                                                       If _cancelouComu Then Exit For
                                                       i += 1
                                                       InformaProgresso(String.Format("Enviando digital {0} de {1}", i, Lista.Rows.Count), i, Lista.Rows.Count)
                                                       template = linha("template")
                                                       sb.Length = 0

                                                       For j As Integer = 0 To template.Length - 1
                                                           sb.Append(Chr(template(j)))
                                                       Next

                                                       'inserir usuario
                                                       If sn_id <> linha("n_identificador").ToString Then

                                                           ' Remembers the person, so later rows of the same
                                                           ' person skip the existence check and the deletion.
                                                           sn_id = linha("n_identificador")

                                                           _tentativasGprs = 0
                                                           digiCadastrada = False

                                                           Do
                                                               If _cancelouComu Then
                                                                   oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                                   Return r
                                                               End If
                                                               _ultimoErroKernel = 0

                                                               ' Existence is checked with the template_codigo of
                                                               ' the person's first row.
                                                               digiCadastrada = oKernel.Bio_UsuarioExiste(equipamentos(IndiceEquipamento).ThreadIndex, linha("template_codigo"))
                                                               If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                           Loop

                                                           If RetornaUltimoErro(IndiceEquipamento) <> 0 Then
                                                               r.Mensagem = RetornaErroHenry7x(RetornaUltimoErro(IndiceEquipamento))
                                                               r.Erro = True
                                                               Exit For
                                                           End If

                                                           'se o usuario ja possui digitais cadastradas, apaga-as
                                                           If digiCadastrada Then

                                                               For k As Integer = 1 To N_TENTATIVAS
                                                                   If _cancelouComu Then
                                                                       oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                                       Return r
                                                                   End If

                                                                   ' Makes up to N_TENTATIVAS delete attempts, 3
                                                                   ' seconds apart. The last failure ends the whole job
                                                                   ' after EndLargeTransfer.
                                                                   If oKernel.Bio_DelTemplate(equipamentos(IndiceEquipamento).ThreadIndex, linha("template_codigo"), False) Then
                                                                       Exit For
                                                                   End If

                                                                   If k = N_TENTATIVAS Then
                                                                       r.Erro = True
                                                                       r.Mensagem = "Houve um erro ao apagar as digitais da pessoa '" & CStr(linha("n_identificador")) & "'."
                                                                       oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                                       Return r
                                                                   End If

                                                                   Threading.Thread.Sleep(3000)

                                                               Next
                                                           End If

                                                       End If

                                                       If objHAMSTER Is Nothing Then
                                                           objHAMSTER = New Hamster()
                                                       End If

                                                       ' objHAMSTER builds the string the device expects
                                                       ' from the template characters, the identifier and
                                                       ' the master flag.
                                                       v = objHAMSTER.SetUser(sb.ToString, linha("n_identificador").ToString, linha("master"))
                                                       UsuarioTamanhoHenry = 0

                                                       For j As Integer = 1 To N_TENTATIVAS
                                                           If _cancelouComu Then
                                                               oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                               Return r
                                                           End If
                                                           UsuarioTamanhoHenry = oKernel.Bio_UsuariosQuantLivre(equipamentos(IndiceEquipamento).ThreadIndex)

                                                           ' Zero free slots after all tries is reported as a
                                                           ' full device.
                                                           If UsuarioTamanhoHenry = 0 Then
                                                               Threading.Thread.Sleep(1000)
                                                           Else
                                                               Exit For
                                                           End If
                                                       Next

                                                       'erro ao obter tamanho da lista do henry7x
                                                       If UsuarioTamanhoHenry = 0 Then
                                                           r.Erro = True
                                                           r.Mensagem = "Não há mais espaço no equipamento para enviar a digital '" & linha("n_identificador").ToString & "'."
                                                           Exit For
                                                       End If

                                                       ' The send is retried up to N_TENTATIVAS times, one
                                                       ' second apart, and the last failure ends the job.
                                                       For j As Integer = 1 To N_TENTATIVAS
                                                           If _cancelouComu Then
                                                               oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                               Return r
                                                           End If

                                                           'inserir digital
                                                           If oKernel.Bio_EnvTemplate(equipamentos(IndiceEquipamento).ThreadIndex, v) Then
                                                               Exit For
                                                           End If

                                                           If j = N_TENTATIVAS Then
                                                               r.Erro = True
                                                               r.Mensagem = "Houve um erro ao enviar a digital '" & linha("n_identificador").ToString & "'."
                                                               oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)
                                                               Return r
                                                           End If

                                                           Threading.Thread.Sleep(1000)
                                                       Next
                                                   Next

                                                   oKernel.EndLargeTransfer(equipamentos(IndiceEquipamento).ThreadIndex)

                                                   Return r
                                               End Function)

    End Sub

    ''' <summary>
    ''' Sends the employer identity taken from the first row of Empregador. An empty table throws
    ''' when Rows(0) is read.
    ''' </summary>
    Public Sub IniciarEnviarEmpregadorOrion6(CodigoEquipamento As String, Empregador As DataTable) Implements IServidorComunicacao.IniciarEnviarEmpregadorOrion6
        Dim IndiceEquipamento As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(IndiceEquipamento, Function()
                                                   Dim r As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}
                                                   Dim razaoSocial As String = Empregador.Rows(0).Item("razao_social").ToString
                                                   Dim local As String = Empregador.Rows(0).Item("local").ToString
                                                   Dim cnpjCei As String = Empregador.Rows(0).Item("documento").ToString
                                                   Dim cei As String = Empregador.Rows(0).Item("cei").ToString

                                                   Dim tipoEmpregador As SIdEmpregador

                                                   If CByte(Empregador.Rows(0).Item("tipo")) = 0 Then 'tipo= 0 = CNPJ
                                                       tipoEmpregador = SIdEmpregador.Sid_empre_cgc
                                                   Else
                                                       tipoEmpregador = SIdEmpregador.Sid_empre_cei 'tipo= 1 = CEI
                                                   End If

                                                   InformaProgresso("Enviando empregador", 0, 0)
                                                   _tentativasGprs = 0
                                                   Do
                                                       If _cancelouComu Then Return r
                                                       _ultimoErroKernel = 0
                                                       r.Erro = Not oKernel.EnviaDadosEmpregador(equipamentos(IndiceEquipamento).ThreadIndex, razaoSocial, local, cnpjCei, cei, tipoEmpregador)
                                                       If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                   Loop

                                                   If r.Erro Then
                                                       r.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex))
                                                   End If

                                                   Return r
                                               End Function)
    End Sub

    ''' <summary>
    ''' Applies rows of insert, alter and delete operations. Inserts and alterations are sent at
    ''' once. Deletions are collected, matched by PIS against the device's user list to get its
    ''' registration numbers, and only the users found are deleted. Each PIS handled is returned in
    ''' envio_ok.
    ''' </summary>
    Public Sub IniciarEnviarFuncionariosOrion6(CodigoEquipamento As String, Funcionarios As DataTable) Implements IServidorComunicacao.IniciarEnviarFuncionariosOrion6
        Dim IndiceEquipamento As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(IndiceEquipamento, Function(ByRef dados As DataTable)
                                                   Dim r As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}
                                                   Dim ListaPisEnviar = New List(Of String)
                                                   Dim matriculaEnviar As String = ""
                                                   Dim pisequipamento As String = ""
                                                   Dim nomeFuncionario As String = ""
                                                   Dim verificarDigital As Boolean = False
                                                   Dim operacao As SOperacaoUsuarioEquipamento
                                                   Dim qt As Integer = 0
                                                   Dim primeiraLeitura As Boolean = False
                                                   Dim linhaRetorno As DataRow
                                                   Dim condicaoOperador As String
                                                   Dim dtListaTemp As New DataTable

                                                   dtListaTemp.Columns.Add("pis", GetType(String))
                                                   dtListaTemp.Columns.Add("matriculas", GetType(String))

                                                   'PK da Tabela
                                                   dtListaTemp.PrimaryKey = New DataColumn() {dtListaTemp.Columns("pis")}

                                                   dados = New DataTable("envio_ok")
                                                   dados.Columns.Add("pis", GetType(String))

                                                   For Each linha As DataRow In Funcionarios.Rows
                                                       If _cancelouComu Then Return r
                                                       matriculaEnviar = linha("matriculas").ToString
                                                       nomeFuncionario = linha("nome").ToString
                                                       pisequipamento = linha("pis").ToString
                                                       verificarDigital = CBool(linha("verificar_digital"))

                                                       condicaoOperador = linha("operacao").ToString.ToUpper

                                                       ' A letter other than I, A or E keeps the operation
                                                       ' left from the previous row.
                                                       Select Case condicaoOperador
                                                           Case "I"
                                                               operacao = SOperacaoUsuarioEquipamento.ouInsert
                                                           Case "A"
                                                               operacao = SOperacaoUsuarioEquipamento.ouAlter
                                                           Case "E"
                                                               operacao = SOperacaoUsuarioEquipamento.ouDelete
                                                       End Select

                                                       If operacao = SOperacaoUsuarioEquipamento.ouDelete Then
                                                           ListaPisEnviar.Add(pisequipamento)
                                                       Else
                                                           qt += 1
                                                           InformaProgresso(String.Format("Enviando funcionário {0} de {1} (PIS: {2})", qt, Funcionarios.Rows.Count, pisequipamento), qt, Funcionarios.Rows.Count)

                                                           _tentativasGprs = 0
                                                           Do
                                                               If _cancelouComu Then Return r
                                                               _ultimoErroKernel = 0
                                                               r.Erro = Not oKernel.EnviaUsuarioEquipamento(equipamentos(IndiceEquipamento).ThreadIndex, matriculaEnviar, pisequipamento, nomeFuncionario, verificarDigital, operacao)
                                                               ' Error 19 ends the retries and is then treated as
                                                               ' success.
                                                               If Not ContinuarTentando(IndiceEquipamento) Or RetornaUltimoErro(IndiceEquipamento) = 19 Then Exit Do
                                                           Loop

                                                           If RetornaUltimoErro(IndiceEquipamento) = 19 Then r.Erro = False

                                                           If r.Erro Then
                                                               r.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex))
                                                               Return r
                                                           End If

                                                           dados.Rows.Add(pisequipamento)
                                                       End If
                                                   Next

                                                   If ListaPisEnviar.Count > 0 Then

                                                       InformaProgresso("Recebendo lista de usuários existentes no equipamento", 0, 0)
                                                       _tentativasGprs = 0
                                                       Do
                                                           If _cancelouComu Then Return r
                                                           _ultimoErroKernel = 0
                                                           r.Erro = Not oKernel.RecebeListaUsuarioEquipamento(equipamentos(IndiceEquipamento).ThreadIndex)
                                                           If Not ContinuarTentando(IndiceEquipamento) Then Exit Do
                                                       Loop

                                                       If r.Erro Then
                                                           r.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex))
                                                       Else
                                                           'ler
                                                           Do
                                                               If _cancelouComu Then Return r
                                                               ' Rec_UsuarioEquipamento reuses the row variables,
                                                               ' and an empty registration marks the end of the
                                                               ' list.
                                                               oKernel.Rec_UsuarioEquipamento(equipamentos(IndiceEquipamento).ThreadIndex, matriculaEnviar, pisequipamento, nomeFuncionario, verificarDigital, operacao, primeiraLeitura)

                                                               If matriculaEnviar = "" Then Exit Do

                                                               ' pis is the primary key, so a PIS that appears
                                                               ' twice on the device throws here.
                                                               dtListaTemp.Rows.Add(pisequipamento, matriculaEnviar)
                                                           Loop

                                                           qt = 0

                                                           For Each pisListaTemporaria As String In ListaPisEnviar

                                                               qt += 1

                                                               InformaProgresso(String.Format("Apagando funcionário {0} de {1} (PIS: {2})", qt, ListaPisEnviar.Count, pisListaTemporaria), qt, ListaPisEnviar.Count)

                                                               If _cancelouComu Then Return r
                                                               linhaRetorno = dtListaTemp.Rows.Find(pisListaTemporaria)

                                                               If linhaRetorno IsNot Nothing Then

                                                                   _tentativasGprs = 0
                                                                   Do
                                                                       If _cancelouComu Then Return r
                                                                       _ultimoErroKernel = 0
                                                                       r.Erro = Not oKernel.EnviaUsuarioEquipamento(equipamentos(IndiceEquipamento).ThreadIndex, linhaRetorno("matriculas").ToString, pisListaTemporaria, "", False, SOperacaoUsuarioEquipamento.ouDelete)
                                                                       If Not ContinuarTentando(IndiceEquipamento) Or RetornaUltimoErro(IndiceEquipamento) = 19 Then Exit Do
                                                                   Loop

                                                                   If RetornaUltimoErro(IndiceEquipamento) = 19 Then r.Erro = False

                                                                   If r.Erro Then
                                                                       r.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(IndiceEquipamento).ThreadIndex))
                                                                       Return r
                                                                   End If
                                                               End If

                                                               ' A PIS missing from the device still counts as
                                                               ' done.
                                                               dados.Rows.Add(pisListaTemporaria)

                                                           Next
                                                       End If

                                                   End If

                                                   Return r
                                               End Function)
    End Sub

    ''' <summary>
    ''' Starts an AFD collection, full or from Data when a date is given, and waits for
    ''' oKernel_OnColetaEventos to flag completion. It then returns the lines read and deletes the
    ''' file.
    ''' </summary>
    Public Sub IniciarReceberRegistrosOrion6(CodigoEquipamento As String, Data As Date) Implements IServidorComunicacao.IniciarReceberRegistrosOrion6
        Dim index As Integer = RetornaIndiceEquipamento(CodigoEquipamento)
        ComunicacaoGenerica(index, Function(ByRef dados As DataTable)
                                       Dim resposta As New RespostaComunicacao With {.Erro = False, .Mensagem = "Comunicação concluída com êxito"}
                                       _tentativasGprs = 0
                                       _terminouColeta = False

                                       InformaProgresso("Iniciando coleta", 0, 0)

                                       'coleta eventos
                                       If Data = Nothing Then
                                           Do
                                               If _cancelouComu Then Return resposta
                                               _ultimoErroKernel = 0
                                               resposta.Erro = Not oKernel.ColetaEventos(equipamentos(index).ThreadIndex, RetornaCaminhoAFD(CodigoEquipamento))
                                               If Not ContinuarTentando(index) Then Exit Do
                                           Loop
                                       Else
                                           Do
                                               If _cancelouComu Then Return resposta
                                               _ultimoErroKernel = 0
                                               'Funcionando sem setar CNPJ e CEI
                                               resposta.Erro = Not oKernel.ColetaEventosEx(equipamentos(index).ThreadIndex, RetornaCaminhoAFD(CodigoEquipamento), Data, "", "", "", "", SIdEmpregador.Sid_empre_cgc)
                                               If Not ContinuarTentando(index) Then Exit Do
                                           Loop
                                       End If

                                       If resposta.Erro Then
                                           resposta.Mensagem = RetornaErroHenry7x(oKernel.ThreadLastError(equipamentos(index).ThreadIndex))
                                           Return resposta
                                       End If

                                       'aguarda evento OnColetaEventos
                                       Do While Not _terminouColeta
                                           InformaProgresso("Coletando registros", 0, 0)

                                           If _cancelouComu Then
                                               oKernel.PararColetaEventos(equipamentos(index).ThreadIndex)
                                               Return resposta
                                           End If

                                           System.Windows.Forms.Application.DoEvents()
                                           Thread.Sleep(50)
                                       Loop

                                       If _cancelouComu Then Return resposta
                                       ' The lines already sit in _dadosAFD, so deleting the file
                                       ' does not affect them.
                                       dados = _dadosAFD
                                       If IO.File.Exists(RetornaCaminhoAFD(CodigoEquipamento)) Then
                                           IO.File.Delete(RetornaCaminhoAFD(CodigoEquipamento))
                                       End If

                                       If _erroColeta Then
                                           resposta.Erro = True
                                           resposta.Mensagem = "Houve um erro ao coletar"
                                       End If

                                       Return resposta
                                   End Function)
    End Sub

    ''' <summary>
    ''' Returns False for unknown IDs; the first entry with the ID decides.
    ''' </summary>
    Public Function RetornaStatusComunicacao(EquipamentoId As Integer) As Boolean Implements IServidorComunicacao.RetornaStatusComunicacao
        Dim conectado As Boolean = False

        For Each objeto As sEquipamento In equipamentos
            If objeto.ID = EquipamentoId Then
                conectado = objeto.Conectado
                Exit For
            End If
        Next

        Return conectado
    End Function

#End Region

#Region "Métodos - Comunicação com equipamento genérico"

    ''' <summary>
    ''' Creates a dedicated driver for models 18, 19 and 26, wires its events to this class and
    ''' starts it. The entry is listed and the alert check started even when no driver was created.
    ''' </summary>
    Public Sub InsereEquipamentoOnline(dr As DataRow)
        Try

            Dim eq As New sEquipamento() With _
                {
                    .ID = dr("id"),
                    .Codigo = dr("codigo").ToString,
                    .Tipo = TEquipamento.EquipamentoGenerico,
                    .ThreadIndex = -1,
                    .Catraca = dr("catraca"),
                    .ControleGiro = dr("controlar_giro"),
                    .Conectado = False
                }

            Select Case dr("tipo")
                Case 18, 19
                    eq.ComunicacaoEquipamento = New HenryPrismaPrimme.HenryPrismaPrimmeOnline(dr("codigo").ToString, CaminhoAplicacao, False)
                Case 26
                    eq.ComunicacaoEquipamento = New HenryPrismaPrimme.HenryPrismaPrimmeOnline(dr("codigo").ToString, CaminhoAplicacao, True)
            End Select

            If eq.ComunicacaoEquipamento IsNot Nothing Then

                AddHandler eq.ComunicacaoEquipamento.RecebeuEvento, AddressOf RecebeuEvento
                AddHandler eq.ComunicacaoEquipamento.MudouEstadoConexao, AddressOf MudouEstadoConexao
                AddHandler eq.ComunicacaoEquipamento.GerouException, AddressOf GerouException

                eq.ComunicacaoEquipamento.IniciarOnline()
            End If

            equipamentos.Add(eq)
            AvisoComunicacao(equipamentos.Count - 1)

        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an entry for a biometric reader. All such entries share one driver object, whose events
    ''' are wired once.
    ''' </summary>
    Public Sub InsereEquipamentoSecbio(dr As DataRow)
        Try

            Dim eq As New sEquipamento() With
                {
                    .ID = dr("id"),
                    .Codigo = dr("codigo").ToString,
                    .Tipo = TEquipamento.EquipamentoGenerico,
                    .ThreadIndex = -1,
                    .Catraca = dr("catraca"),
                    .ControleGiro = dr("controlar_giro"),
                    .Conectado = False
                }

            ' Every reader shares one object: its handlers are added and it starts only once.
            Dim novoLeitor As Boolean = _biometriaSecullum Is Nothing
            If novoLeitor Then
                _biometriaSecullum = New BiometriaSecullum(CaminhoAplicacao)
            End If
            eq.ComunicacaoEquipamento = _biometriaSecullum

            If novoLeitor Then

                AddHandler eq.ComunicacaoEquipamento.RecebeuEvento, AddressOf RecebeuEvento
                AddHandler eq.ComunicacaoEquipamento.MudouEstadoConexao, AddressOf MudouEstadoConexao
                AddHandler eq.ComunicacaoEquipamento.GerouException, AddressOf GerouException

                eq.ComunicacaoEquipamento.IniciarOnline()
            End If

            equipamentos.Add(eq)

        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles an AFD line from a generic driver. It saves the raw line, parses fixed positions,
    ''' notifies the clients and queues the punch by PIS with its NSR. Unknown codes are ignored.
    ''' </summary>
    Public Sub RecebeuEvento(codigoEquipamento As String, linhaAfd As String)
        Try
            Dim acesso As New DadosAcessoOnline
            Dim index As Integer = RetornaIndiceEquipamento(codigoEquipamento)
            If index = -1 Then Exit Sub

            SalvarRecebidos(linhaAfd)

            ' Positions used: 0-8 NSR, 10-11 day, 12-13 month, 14-17 year, 18-19 hour, 20-21
            ' minute, 22-33 PIS. A shorter line makes Substring throw, and the error is logged.
            Dim nsr As String = linhaAfd.Substring(0, 9)
            Dim data As DateTime = New DateTime(linhaAfd.Substring(14, 4), linhaAfd.Substring(12, 2), linhaAfd.Substring(10, 2))
            Dim hora As String = linhaAfd.Substring(18, 2) & ":" & linhaAfd.Substring(20, 2)
            Dim pis As String = linhaAfd.Substring(22, 12)

            acesso.PIS = pis
            acesso.Data = data
            acesso.Hora = hora
            acesso.EquipamentoId = equipamentos(index).ID

            InformarAcessoOnline(acesso)
            ' porPis True makes oREGS match the PIS instead of a badge. The exit flag is always
            ' False.
            InsereRegistro(data, hora, pis, equipamentos(index).ID, False, "0", nsr, True)
            log_comu.SalvarLinha(pis, data, hora, equipamentos(index).Codigo, False, 0, False, False, True)
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the driver's state into Conectado; a disconnect starts the alert check.
    ''' </summary>
    Public Sub MudouEstadoConexao(codigoEquipamento As String, conectado As Boolean)
        Try
            Dim index As Integer = RetornaIndiceEquipamento(codigoEquipamento)
            If index = -1 Then Exit Sub

            equipamentos(index).Conectado = conectado
            log_comu.SalvarLinha(LogComunicacao.TipoRegistro.Evento, equipamentos(index).Codigo.PadLeft(5) & " - " & If(conectado, "Conectado", "Desconectado"))

            If Not conectado Then
                AvisoComunicacao(index)
            End If
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The exception is logged even for an unknown code; only the log line needs a listed device.
    ''' </summary>
    Public Sub GerouException(codigoEquipamento As String, excecao As Exception)
        Try
            Log.GravaLog(excecao)
            Dim index As Integer = RetornaIndiceEquipamento(codigoEquipamento)
            If index = -1 Then Exit Sub

            log_comu.SalvarLinha(LogComunicacao.TipoRegistro.Evento, equipamentos(index).Codigo.PadLeft(5) & " - Houve um erro na comunicação")
        Catch ex As Exception
            Log.GravaLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the line on a background thread, so the device event does not wait for the disk. The
    ''' lock keeps lines whole, but their order across threads is not fixed. If the Recebidos folder
    ''' is missing, the write fails and the error is logged.
    ''' </summary>
    Private Sub SalvarRecebidos(linhaArquivo As String)
        Dim thr As New Threading.Thread(
                Sub()
                    Try
                        SyncLock lockArquivoRecebidos
                            Using stream As New StreamWriter(CaminhoAplicacao & "Recebidos\" & nomeArquivoRecebidos, True, System.Text.Encoding.GetEncoding(1252))
                                stream.WriteLine(linhaArquivo)
                            End Using
                        End SyncLock
                    Catch ex As Exception
                        Log.GravaLog(ex)
                    End Try
                End Sub
            )
        thr.Start()
    End Sub

    ''' <summary>
    ''' Writes each rejected line of the current oREGS to the daily rejects file in fixed columns:
    ''' PIS padded to 21, NSR to 11, date to 6, hour to 6, then the origin. After CR and LF are
    ''' removed, input lines are read as nsr;date;pis;hour;origin, and a line with fewer than five
    ''' fields throws.
    ''' </summary>
    Private Sub SalvarRejeitados()
        If Not Directory.Exists(CaminhoAplicacao & "Rej-Seg") Then _
            Directory.CreateDirectory(CaminhoAplicacao & "Rej-Seg")

        Using stream As New StreamWriter(CaminhoAplicacao & "Rej-Seg\" & nomeArquivoRejeitados, True, System.Text.Encoding.GetEncoding(1252))
            Dim linhaImportacao As String
            Dim linha As String
            Dim nsr As String
            Dim data As String
            Dim hora As String
            Dim pis As String
            Dim origem As String

            For i As Integer = 0 To oREGS.TotalRejeitados - 1
                linhaImportacao = oREGS.Rejeitado(i).Replace(vbCr, "").Replace(vbLf, "")

                pis = linhaImportacao.Split(";"c)(2)
                nsr = linhaImportacao.Split(";"c)(0)
                data = linhaImportacao.Split(";"c)(1)
                hora = linhaImportacao.Split(";"c)(3)
                origem = linhaImportacao.Split(";"c)(4)

                linha = pis.PadRight(21) & nsr.PadRight(11) & data.PadRight(6) & hora.PadRight(6) & origem
                stream.WriteLine(linha)
            Next
        End Using
    End Sub
#End Region

#Region "Métodos - Comunicação com a biometria"
    ''' <summary>
    ''' Shared reader driver, created by the first biometric row. The capture and check operations
    ''' below need it to exist.
    ''' </summary>
    Private WithEvents _biometriaSecullum As BiometriaSecullum

    ''' <summary>
    ''' Async begin for WCF. It captures on a new thread and hands the result to callback wrapped in
    ''' ResultadoCapturarDigitalAsync, which EndCapturarUmaDigital unwraps. The value returned here
    ''' is Nothing, so the pair relies on the object passed to callback.
    ''' </summary>
    Public Function BeginCapturarUmaDigital(templateComparar As Byte(), fazerCadastramento As Boolean, callback As System.AsyncCallback, estado As Object) As System.IAsyncResult Implements IServidorComunicacao.BeginCapturarUmaDigital

        Dim thr As New Threading.Thread(Sub()
                                            Dim resultado As BiometriaSecullum.TemplateScanner = CapturarUmaDigital(templateComparar, fazerCadastramento)
                                            Dim resultadoAsync As New ResultadoCapturarDigitalAsync()

                                            resultadoAsync.ResultadoCaptura = resultado
                                            callback.Invoke(resultadoAsync)
                                        End Sub)
        thr.Start()

        Return Nothing

    End Function

    ''' <summary>
    ''' Converts the captured image to JPEG bytes and clears the Image, so only bytes travel back to
    ''' the client.
    ''' </summary>
    Public Function CapturarUmaDigital(templateComparar() As Byte, fazerCadastramento As Boolean) As BiometriaSecullum.TemplateScanner Implements IServidorComunicacao.CapturarUmaDigital
        Dim resultado As BiometriaSecullum.TemplateScanner = _biometriaSecullum.CapturarUmaDigital(templateComparar, fazerCadastramento)

        If resultado.Imagem IsNot Nothing Then
            Using stream As New MemoryStream()
                resultado.Imagem.Save(stream, System.Drawing.Imaging.ImageFormat.Jpeg)
                resultado.BytesImagem = stream.ToArray
            End Using
            resultado.Imagem = Nothing
        End If

        Return resultado
    End Function

    Public Sub CancelarCapturarUmaDigital() Implements IServidorComunicacao.CancelarCapturarUmaDigital
        _biometriaSecullum.CancelarCapturaUmaDigital()
    End Sub

    Public Function RetornarConfiguracaoSecBio() As String Implements IServidorComunicacao.RetornarConfiguracaoSecBio
        Return _biometriaSecullum.RetornarConfiguracao()
    End Function

    Public Function EndCapturarUmaDigital(resultado As System.IAsyncResult) As BiometriaSecullum.TemplateScanner Implements IServidorComunicacao.EndCapturarUmaDigital
        Return DirectCast(resultado, ResultadoCapturarDigitalAsync).ResultadoCaptura
    End Function

    Public Function ConferirDigital(template() As Byte, digitalId As Integer) As Boolean Implements IServidorComunicacao.ConferirDigital
        Return _biometriaSecullum.ConferirDigital(template, digitalId)
    End Function

    ''' <summary>
    ''' Live access from the shared reader, decided with the reader's code as an entry with function
    ''' 0 and the server time. The code must be a number from 0 to 255 for Convert.ToByte in the log
    ''' call.
    ''' </summary>
    Private Sub AcessoOnline(matricula As String) Handles _biometriaSecullum.AcessoOnline
        Dim resultado As sResposta
        resultado = ProcessaAcesso(matricula, False, False, _biometriaSecullum.RetornarCodigoEquipamentoSecBio(), 0, False, Now)
        log_comu.SalvarLinha(matricula, Now.Date, Now.ToString("HH:mm:ss"), Convert.ToByte(_biometriaSecullum.RetornarCodigoEquipamentoSecBio()), False, 0, resultado.Negado, False, True)
        log_comu.SalvarLinha(LogComunicacao.TipoRegistro.Enviados, resultado.Mensagem)
    End Sub

#End Region

#Region "Métodos para integração com o Sistema"
    ''' <summary>
    ''' Relays a Comunicacao8x message to the client of the current WCF call. When raised outside a
    ''' call, OperationContext.Current is Nothing and the message is dropped.
    ''' </summary>
    Private Shared Sub DispararMensagem(mensagem As String) Handles s_comunicacao.Mensagem
        Dim contexto As OperationContext
        contexto = OperationContext.Current

        If contexto Is Nothing Then Exit Sub
        Dim canal As IComunicacaoCallback = contexto.GetCallbackChannel(Of IComunicacaoCallback)()

        canal.Mensagem(mensagem)
    End Sub
    ''' <summary>
    ''' Same relay for a registration the device did not find.
    ''' </summary>
    Private Shared Sub DispararFuncionarioNaoEncontrado(matricula As String) Handles s_comunicacao.FuncionarioNaoEncontrado
        Dim contexto As OperationContext
        contexto = OperationContext.Current

        If contexto Is Nothing Then Exit Sub
        Dim canal As IComunicacaoCallback = contexto.GetCallbackChannel(Of IComunicacaoCallback)()

        canal.FuncionarioNaoEncontrado(matricula)
    End Sub
    ''' <summary>
    ''' Same relay for a finished synchronization.
    ''' </summary>
    Private Shared Sub DispararSincronizou() Handles s_comunicacao.Sincronizou
        Dim contexto As OperationContext
        contexto = OperationContext.Current

        If contexto Is Nothing Then Exit Sub
        Dim canal As IComunicacaoCallback = contexto.GetCallbackChannel(Of IComunicacaoCallback)()

        canal.Sincronizou()
    End Sub

    ''' <summary>
    ''' Parses a backslash-separated configuration: field 0 is the device code, followed by remote
    ''' IP, port, ICMP flag, model, user, password, TCP mode, server IP, link type, schedule flag
    ''' and biometry type, so at least 12 fields are needed. The result replaces the shared
    ''' s_comunicacao used by all later calls.
    ''' </summary>
    Public Function Conectar(configuracao As String) As Comunicacao8x.ResultadoConectar Implements IServidorComunicacao.Conectar

        Dim dados() As String = configuracao.Split("\"c)
        Dim comunicacao As New Comunicacao8x

        comunicacao.IPRemoto = dados(1)
        comunicacao.PortaRemota = Convert.ToUInt16(dados(2))
        comunicacao.DesativarICMP = Convert.ToBoolean(Convert.ToByte(dados(3)))
        comunicacao.Modelo = Convert.ToByte(dados(4))
        comunicacao.Usuario = dados(5)
        comunicacao.SenhaUsuario = dados(6)
        comunicacao.ModoComunicacaoTcp = Convert.ToByte(dados(7))
        comunicacao.IpServidor = dados(8)
        comunicacao.TipoDeComunicacao = Convert.ToByte(dados(9))
        comunicacao.EhAgendamento = Convert.ToBoolean(Convert.ToByte(dados(10)))
        comunicacao.TipoDeBiometria = Convert.ToByte(dados(11))

        s_comunicacao = comunicacao

        s_comunicacao.CadastroDigitais = New CadastroDigitais

        Dim codigo As String = dados(0)

        'verifica se o equipamento faz parte da lista de online, para evitar erro de comunicação
        Dim eq As sEquipamento
        eq = equipamentos.FirstOrDefault(Function(x) x.Codigo = codigo)
        If eq Is Nothing Then
            Return s_comunicacao.Conectar()
        Else
            ' A listed device whose online driver is not connected is refused. Otherwise the
            ' online driver is paused and its stream is lent to the new connection.
            If Not eq.ComunicacaoEquipamento.Conectado Then
                Return Comunicacao8x.ResultadoConectar.ComunicacaoOnlineJaIniciada
            Else
                eq.ComunicacaoEquipamento.PausarOnline()
                Return s_comunicacao.Conectar(eq.ComunicacaoEquipamento.Stream)
            End If
        End If
    End Function

    ''' <summary>
    ''' Resumes the online driver of a listed device. Only unlisted devices close s_comunicacao.
    ''' </summary>
    Public Sub Desconectar(codigo As String) Implements IServidorComunicacao.Desconectar
        Dim eq As sEquipamento
        eq = equipamentos.FirstOrDefault(Function(x) x.Codigo = codigo)
        If eq IsNot Nothing Then
            eq.ComunicacaoEquipamento.ContinuarOnline()
        Else
            s_comunicacao.Desconectar()
        End If
    End Sub

    ''' <summary>
    ''' These operations ignore codigo and act on whichever connection Conectar set last.
    ''' </summary>
    Public Function EnviarDataHora(codigo As String, dados As Comunicacao8x.sDadosDataHora) As Comunicacao8x.ResultadoComunicacao Implements IServidorComunicacao.EnviarDataHora
        Return s_comunicacao.EnviaDataEHora(dados)
    End Function

    Public Function EnviarListaFuncionarios(codigo As String, listaEnvio() As Comunicacao8x.sDadosUsuario, ByRef listaErro As System.Collections.Generic.List(Of String)) As Comunicacao8x.ResultadoComunicacao Implements IServidorComunicacao.EnviarListaFuncionarios
        Return s_comunicacao.EnviaUsuario(listaEnvio, listaErro)
    End Function

    Public Function ReceberStatus(codigo As String, consulta As Comunicacao8x.TipoStatus, ByRef status As String) As Comunicacao8x.ResultadoComunicacao Implements IServidorComunicacao.ReceberStatus
        Return s_comunicacao.RecebeStatus(consulta, status)
    End Function

    Public Function ReceberRegistros(codigo As String, QuantReceber As Integer, valor As Integer, tipo As Comunicacao8x.TipoRecebimento, SomenteRegistrosPonto As Boolean, ByRef Registros As String, ByRef Fim As Boolean) As Comunicacao8x.ResultadoComunicacao Implements IServidorComunicacao.ReceberRegistros
        Return s_comunicacao.RecebeRegistros(QuantReceber, valor, tipo, SomenteRegistrosPonto, Registros, Fim)
    End Function

    Public Function EnviarEmpregador(codigo As String, ByRef dados As Comunicacao8x.sDadosEmpregador) As Comunicacao8x.ResultadoComunicacao Implements IServidorComunicacao.EnviarEmpregador
        Return s_comunicacao.EnviaEmpregador(dados)
    End Function

    Public Function ReceberListaDigitais(codigo As String, ByRef lista() As String, Optional quantidadeDePacotesPorVez As Integer = 0) As Comunicacao8x.ResultadoComunicacao Implements IServidorComunicacao.ReceberListaDigitais
        Return s_comunicacao.ReceberListaDigitais(lista, quantidadeDePacotesPorVez)
    End Function

    Public Function EnviaDigitais(codigo As String, lista() As String) As Comunicacao8x.ResultadoComunicacao Implements IServidorComunicacao.EnviaDigitais
        Return s_comunicacao.EnviaDigitais(lista)
    End Function

    Public Function RecebeDigitais(codigo As String, lista() As String) As Comunicacao8x.ResultadoComunicacao Implements IServidorComunicacao.RecebeDigitais
        Return s_comunicacao.RecebeDigitais(lista)
    End Function

    Public Function ApagarDigitais(codigo As String, ArrayDigitais() As String) As Comunicacao8x.ResultadoComunicacao Implements IServidorComunicacao.ApagarDigitais
        Return s_comunicacao.ApagarDigitais(ArrayDigitais)
    End Function

    Public Function ExcluirUsuario(usuario As Comunicacao8x.DadosUsuarioHexa) As Comunicacao8x.ResultadoComunicacao Implements IServidorComunicacao.ExcluirUsuario
        Return s_comunicacao.ExcluirUsuario(usuario)
    End Function

    Public Function EnviaConfiguracoes(ByRef dados As Comunicacao8x.sDadosConfigs) As Comunicacao8x.ResultadoComunicacao Implements IServidorComunicacao.EnviaConfiguracoes
        Return s_comunicacao.EnviaConfiguracoes(dados)
    End Function

    Public Function RecebeConfiguracoes(ByRef dados As Comunicacao8x.sDadosConfigs) As Comunicacao8x.ResultadoComunicacao Implements IServidorComunicacao.RecebeConfiguracoes
        Return s_comunicacao.RecebeConfiguracoes(dados)
    End Function

    ''' <summary>
    ''' Cancels whatever s_comunicacao is doing, regardless of the code passed.
    ''' </summary>
    Public Sub CancelarComunicacao(codigo As String) Implements IServidorComunicacao.CancelarComunicacao
        s_comunicacao.CancelarComunicacao()
    End Sub

    Public Function ReceberDataHora(ByRef dados As Comunicacao8x.sDadosDataHora) As Comunicacao8x.ResultadoComunicacao Implements IServidorComunicacao.ReceberDataHora
        Return s_comunicacao.RecebeDataEHora(dados)
    End Function

#End Region

End Class

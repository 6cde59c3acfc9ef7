' Collects records from the configured device and appends them to registros.txt, either directly
' through objPRISMA or through the online service when ComunicarPeloServicoOnline is set. Load
' reads the connection settings from the configuration file. Shown then runs Receber on a worker
' thread and keeps pumping messages until that thread finishes, after which the application ends.
' Receber asks for one packet at a time, making up to five attempts per packet, and hands each
' packet to AdicionarRegistrosLidos. That method advances _ultimoRegistroLido, which is where the
' next request starts. On finishing, the last NSR, or the last memory address, is written back to
' the configuration. All label and message updates from the worker go through Invoke.
Imports Galnelia.Com8x
Imports Galnelia.Com8x.Comunicacao8x
Imports System.Threading
Imports System.IO
Imports ComunicacaoPrisma.modPRINCIPAL
Imports System.Text

Public Class frmRECEBER

    ''' <summary>
    ''' Worker thread that runs Receber. FormClosing refuses to close the form while it is alive, so
    ''' the cancel button is the only way to stop it.
    ''' </summary>
    Private thrCOMUNICACAO As Thread
    Private WithEvents objPRISMA As Comunicacao8x

    Dim porta As UShort
    Dim desativarIcmp As Boolean
    Dim usuario As String
    Dim senhaUsuario As String

    ''' <summary>
    ''' Every record received in the current run, each ending with a carriage return. Receber,
    ''' AdicionarRegistrosLidos and VerificarColetaDuplicadaHexa all read it, and Receber recreates
    ''' it at the start of each run.
    ''' </summary>
    Private _registros As New StringBuilder
    ''' <summary>
    ''' Current receive mode. Receber replaces it with the configured TipoRecebimento when that
    ''' value is above zero. AdicionarRegistrosLidos switches Alternativa to Inicial after the first
    ''' packet.
    ''' </summary>
    Private _tipoRecebimento As TipoRecebimento = TipoRecebimento.Inicial
    ''' <summary>
    ''' Holds the last NSR read, or in Endereco mode the last memory address. Each request asks for
    ''' this value plus one.
    ''' </summary>
    Private _ultimoRegistroLido As Integer
    ''' <summary>
    ''' Counts consecutive Hexa packets rejected as already collected. It is reset to zero at the
    ''' start of Receber.
    ''' </summary>
    Private _tentativasColetaInconsistenteHexa As Integer = 0

    Dim m_modoTcp As ModoTcp
    Dim m_ipServidor As String

    Private Sub frmRECEBER_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Cancelling the close keeps the form, and the Invoke targets the worker depends on, alive
        ' until Receber returns.
        If (thrCOMUNICACAO IsNot Nothing AndAlso thrCOMUNICACAO.IsAlive) Then
            e.Cancel = True
        End If
    End Sub

    Private Sub frmRECEBER_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If ModeloEquipamento = ModeloEquipamento.Primme Then
            lblTITULO.Text = "Primme |"
        ElseIf ModeloEquipamento = ModeloEquipamento.SuperFacil Then
            lblTITULO.Text = "Super Fácil |"
        ElseIf ModeloEquipamento = ModeloEquipamento.PrimmeSuperFacil Then
            lblTITULO.Text = "Primme Super Fácil |"
        ElseIf ModeloEquipamento = ModeloEquipamento.Hexa Then
            lblTITULO.Text = "Hexa |"
        End If
        If NomePersonalizado <> String.Empty Then
            lblTITULO.Text = NomePersonalizado & " |"
            Text = NomePersonalizado
        End If

        ' Retira o status dos ccts que nao cabem la
        If lblTITULO.Text.Length >= 23 Then
            ' A title of 23 characters or more hides the status label. Taking Length - 2 drops
            ' both the trailing pipe and the space before it, so "NomeLongoDoEquipamento |"
            ' becomes "NomeLongoDoEquipamento".
            lblSTATUS.Visible = False
            If lblTITULO.Text.EndsWith("|") Then
                lblTITULO.Text = lblTITULO.Text.Substring(0, lblTITULO.Text.Length - 2)
            End If
        End If
        ' Places the status label directly to the right of the title, whatever width the title
        ' ended up with.
        lblSTATUS.Location = New Point(lblTITULO.Location.X + lblTITULO.Width, lblSTATUS.Location.Y)

        ' Without a configuration file, End terminates the whole application right after the
        ' message is shown.
        If Not File.Exists(RetornaNomeArquivoConfigs()) Then
            Mensagem("Arquivo de configurações não encontrado. Antes de comunicar, é necessário configurar o equipamento.", MsgBoxStyle.Critical)
            End
        End If

        If Configs.TipoComu = TipoComunicacao.WiFiHexa Then
            lblRECEBENDO.Text = "Sincronizando..."
        End If

        ' If the value is missing or invalid, TryParse leaves porta at 0.
        UInt16.TryParse(RetornaValorConfig("PortaTCP"), porta)
        ' Only the exact, case-sensitive text "True" turns ICMP off.
        desativarIcmp = RetornaValorConfig("DesativarICMP").Equals("True")
        usuario = RetornaValorConfig("Usuario")
        senhaUsuario = RetornaValorConfig("SenhaUsuario")

        ' Val returns 0 for text that is not numeric. Only Servidor mode is stored, together with
        ' its server IP; any other mode leaves m_modoTcp at its default.
        Dim modo As ModoTcp = CByte(Val(RetornaValorConfig("ModoTcp")))
        If modo = ModoTcp.Servidor Then
            m_modoTcp = modo
            m_ipServidor = RetornaValorConfig("IpServidor")
        End If

        ' Created once per form. Receber sets its address, port, credentials and TCP mode before
        ' connecting.
        objPRISMA = CriaObjetoPrisma()

        ' When the online service is used, its own Sincronizou event updates the label too.
        If ComunicarPeloServicoOnline Then AddHandler ClienteOnline.Sincronizou, AddressOf objPRISMA_Sincronizou
        ' In automatic mode, Receber runs synchronously on the UI thread inside Load and End
        ' follows, so Shown never starts the worker thread.
        If Configs.BatidasAutomatico Then
            If Configs.BatidasAutomatico Then Receber()
            End
        End If

    End Sub

    Private Sub btnCANCELAR_COMU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCANCELAR_COMU.Click
        ' Disabling the button is also the cancel signal: Receber checks btnCANCELAR_COMU.Enabled
        ' to decide whether to stop.
        Me.btnCANCELAR_COMU.Enabled = False

        If ComunicarPeloServicoOnline Then
            ' Through the service, cancellation is a request sent for this device number. The
            ' lambda always reports ProcessoCanceladoPeloUsuario.
            ExecutarNoServidor(
                Function()
                    ServicoOnline.CancelarComunicacao(Configs.Numero)
                    Return ResultadoComunicacao.ProcessoCanceladoPeloUsuario
                End Function, False)
        ElseIf objPRISMA IsNot Nothing Then
            objPRISMA.CancelarComunicacao()
        End If
    End Sub

    Private Sub frmRECEBER_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' The UI thread stays in this loop. DoEvents lets the worker's Invoke calls and button
        ' clicks be processed; without it, every Invoke from Receber would wait forever.
        thrCOMUNICACAO = New Thread(AddressOf Receber)
        thrCOMUNICACAO.Start()

        While thrCOMUNICACAO.IsAlive
            Application.DoEvents()
            Thread.Sleep(50)
        End While

        ' Once receiving ends, whether by success, failure or cancellation, End closes the
        ' application.
        thrCOMUNICACAO = Nothing
        End
    End Sub

    Private Sub Receber()
        Dim resultadoConectar As ResultadoConectar
        Dim resultado As ResultadoComunicacao
        Dim formatoProgresso As String

        Dim registrosLidos As String()
        Dim registrosDoPacote As String
        Dim fimRegistros As Boolean = False
        ' Packet size is fixed for the whole run: 1, 5 or 100 records, depending on the model and
        ' connection.
        Dim tamanhoPacote As Integer = ObterTamanhoDoPacote()
        Dim totalDeRegistros As Integer

        ' Reading resumes after the saved UltimoNSR. A missing value starts from 0, so the first
        ' request is for NSR 1.
        Int32.TryParse(RetornaValorConfig("UltimoNSR"), _ultimoRegistroLido)
        _tentativasColetaInconsistenteHexa = 0

        _registros = New StringBuilder

        Dim tipoRecebimentoDaConfig As Byte = 0
        Byte.TryParse(RetornaValorConfig("TipoRecebimento"), tipoRecebimentoDaConfig)
        ' A configured value of 0, or one that does not parse, keeps the current mode, which
        ' starts as Inicial.
        If tipoRecebimentoDaConfig > 0 Then _tipoRecebimento = tipoRecebimentoDaConfig

        If _tipoRecebimento = TipoRecebimento.Endereco Then
            Dim ultimoEnderecoMemoria As Integer
            Int32.TryParse(RetornaValorConfig("UltimoEnderecoMemoria"), ultimoEnderecoMemoria)
            ' In Endereco mode, the saved memory address replaces the NSR as the starting point.
            _ultimoRegistroLido = ultimoEnderecoMemoria
        End If

        Try
            objPRISMA.IPRemoto = Configs.IP
            objPRISMA.PortaRemota = porta
            objPRISMA.DesativarICMP = desativarIcmp
            objPRISMA.Modelo = ModeloEquipamento
            objPRISMA.Usuario = usuario
            objPRISMA.SenhaUsuario = senhaUsuario

            If m_modoTcp = ModoTcp.Servidor Then
                objPRISMA.ModoComunicacaoTcp = m_modoTcp
                objPRISMA.IpServidor = m_ipServidor
            End If

            Dim abortar As Boolean = False
            resultadoConectar = Conectar(objPRISMA, abortar)

            ' When Conectar sets abortar, Receber stops without any message. The Finally block
            ' still disconnects.
            If abortar Then Return

            If resultadoConectar <> ResultadoConectar.Sucesso Then
                Invoke(Sub()
                           Mensagem(RetornaMensagemResultadoConectar(resultadoConectar), MsgBoxStyle.Critical)
                       End Sub)

                If Configs.BatidasAutomatico Then GravarLogFalhaAgendamento("Equipamento desconectado")

                Desconectar(objPRISMA)
                Return
            End If

            Dim statusEquipamento As String = ""

            ' For Hexa, the status read here is kept in statusEquipamento. The retry path later
            ' compares it, as an integer, with _ultimoRegistroLido.
            If ModeloEquipamento = ModeloEquipamento.Hexa Then
                If resultadoConectar <> ResultadoConectar.Sucesso Then
                    Invoke(Sub()
                               Mensagem(RetornaMensagemResultadoConectar(resultadoConectar), MsgBoxStyle.Critical)
                           End Sub)

                    Desconectar(objPRISMA)
                    Return
                End If

                If ComunicarPeloServicoOnline Then
                    resultado = ExecutarNoServidor(
                        Function()
                            Return ServicoOnline.ReceberStatus(Configs.Numero, TipoStatus.Hexa, statusEquipamento)
                        End Function, abortar)
                Else
                    resultado = objPRISMA.RecebeStatus(TipoStatus.Hexa, statusEquipamento)
                End If

                If abortar Then Return

                If resultado <> ResultadoComunicacao.Sucesso Then
                    Invoke(Sub()
                               Mensagem(RetornaMensagemResultadoComunicacao(resultado), MsgBoxStyle.Critical)
                           End Sub)
                    Return
                End If
            End If

            ' The equipment reader is cleared in every mode except Endereco. The same flag later
            ' decides whether an empty packet ends the loop.
            Dim limparLeitoraDoEquipamento As Boolean = (_tipoRecebimento <> TipoRecebimento.Endereco)

            If _tipoRecebimento = TipoRecebimento.Endereco Then
                formatoProgresso = "Recebendo endereço {0}, {1} registros(s)..."
            Else
                formatoProgresso = "Recebendo NSR {0}, {1} registros(s)..."
            End If

            ' Each pass of the outer loop fetches one packet. The inner For makes up to five
            ' attempts and exits as soon as one succeeds.
            While Not fimRegistros
                registrosDoPacote = String.Empty

                For index = 1 To 5
                    ' The count shown is the number of split segments minus one, because each
                    ' record ends with vbCr. For example, "a" & vbCr & "b" & vbCr splits into 3
                    ' parts and shows 2.
                    registrosLidos = _registros.ToString().Split(vbCr)
                    Invoke(Sub()
                               lblRECEBENDO.Text = String.Format(formatoProgresso, _ultimoRegistroLido + 1, registrosLidos.Length - 1)
                           End Sub)

                    If ComunicarPeloServicoOnline Then
                        resultado = ExecutarNoServidor(
                            Function()
                                Return ServicoOnline.ReceberRegistros(Configs.Numero, tamanhoPacote, _ultimoRegistroLido + 1, _tipoRecebimento, limparLeitoraDoEquipamento, registrosDoPacote, fimRegistros)
                            End Function, abortar)

                        If abortar Then Return
                        If resultado = ResultadoComunicacao.Sucesso Then Exit For
                    Else
                        ' Direct path. If an attempt fails and the user did not cancel, the
                        ' connection is dropped and reopened before the next attempt.
                        resultado = objPRISMA.RecebeRegistros(tamanhoPacote, _ultimoRegistroLido + 1, _tipoRecebimento, limparLeitoraDoEquipamento, registrosDoPacote, fimRegistros, ValidarCrc)

                        If resultado = ResultadoComunicacao.Sucesso Then Exit For

                        If resultado <> ResultadoComunicacao.ProcessoCanceladoPeloUsuario Then
                            If Not btnCANCELAR_COMU.Enabled Then Exit While

                            Invoke(Sub()
                                       lblRECEBENDO.Text = "Falha, tentando novamente..."
                                   End Sub)

                            ' Verificando registros reduntes da Hexa
                            If ModeloEquipamento = ModeloEquipamento.Hexa AndAlso _ultimoRegistroLido > CInt(statusEquipamento) Then
                                ' For Hexa, reaching an NSR above the value returned by the status
                                ' read is treated as having read everything. The loop ends with
                                ' success instead of retrying.
                                resultado = ResultadoComunicacao.Sucesso
                                Exit While
                            End If

                            objPRISMA.Desconectar()
                            ' Waits between disconnecting and reconnecting, passing 1 to the
                            ' library.
                            objPRISMA.EsperaTentativaComunicacao(1)
                            objPRISMA.Conectar()
                        End If
                    End If
                Next

                ' Checked after the attempts as well, so a cancel during a retry stops before the
                ' packet is stored.
                If Not btnCANCELAR_COMU.Enabled Then Exit While

                ' Five failed attempts end the whole run. Records already gathered are still saved
                ' below.
                If resultado <> ResultadoComunicacao.Sucesso Then
                    If Configs.BatidasAutomatico Then
                        GravarLogFalhaAgendamento("Falha ao receber dados")
                    End If

                    Exit While
                End If

                ' Advances _ultimoRegistroLido according to the mode. A Hexa packet judged to be a
                ' repeat is dropped and not advanced, so it is requested again.
                AdicionarRegistrosLidos(registrosDoPacote, totalDeRegistros)

                ' Only in address mode does an empty packet end reading. In the other modes the
                ' loop depends on fimRegistros.
                If String.IsNullOrEmpty(registrosDoPacote) And Not limparLeitoraDoEquipamento Then Exit While

                ' Refreshes the label so it shows the starting point that was just advanced and
                ' the new total.
                registrosLidos = _registros.ToString().Split(vbCr)
                Invoke(Sub()
                           lblRECEBENDO.Text = String.Format(formatoProgresso, _ultimoRegistroLido + 1, registrosLidos.Length - 1)
                       End Sub)
            End While

            ' Nothing is written unless some record arrived. The file is opened for appending, so
            ' earlier runs are kept.
            If _registros.Length > 0 Then
                Using bw As New StreamWriter(Configs.AppPath & "registros.txt", True, Encoding.Default)
                    bw.Write(_registros.ToString)
                    bw.Close()
                End Using

                If _tipoRecebimento = TipoRecebimento.Endereco Then SalvaValorConfig("UltimoEnderecoMemoria", _ultimoRegistroLido.ToString)

                ' UltimoNSR comes from the first nine characters of the last record in the buffer.
                ' In Endereco mode, the memory address is saved as well.
                SalvaValorConfig("UltimoNSR", RetornaUltimoNSR(_registros.ToString()).ToString)
            End If

            ' Cancellation takes priority over a failure result, and success is reported only when
            ' neither applies.
            If Not btnCANCELAR_COMU.Enabled Then
                Invoke(Sub()
                           Mensagem("Processo cancelado", MsgBoxStyle.Exclamation)
                       End Sub)
            ElseIf resultado <> ResultadoComunicacao.Sucesso Then
                Invoke(Sub()
                           Mensagem(RetornaMensagemResultadoComunicacao(resultado), MsgBoxStyle.Critical)
                       End Sub)
            Else
                Invoke(Sub()
                           Mensagem("Coleta concluída com êxito", MsgBoxStyle.Information)
                       End Sub)
            End If

        Catch ex As ThreadAbortException
            Invoke(Sub()
                       Mensagem("Processo cancelado", MsgBoxStyle.Exclamation)
                   End Sub)
        Catch ex As Exception
            GravaErro(ex)
            Invoke(Sub()
                       Mensagem("Houve um erro desconhecido durante a comunicação. Consulte o log de erros para maiores detalhes.", MsgBoxStyle.Critical)
                   End Sub)
        Finally
            ' Runs on every exit from Try, including the early Returns, so the connection is
            ' always closed.
            Desconectar(objPRISMA)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one line, the device number followed by the text, to FalhaAgendamento.txt in the
    ''' parent folder of the application directory. For example: "12 - Equipamento desconectado".
    ''' </summary>
    Private Sub GravarLogFalhaAgendamento(ByVal texto As String)

        texto = Configs.Numero & " - " & texto

        Dim caminhoapp = My.Application.Info.DirectoryPath
        Dim caminhoService = System.IO.Directory.GetParent(caminhoapp).ToString

        Dim objStream As StreamWriter
        objStream = New StreamWriter(caminhoService & "\FalhaAgendamento.txt", True, Encoding.Default)

        objStream.WriteLine(texto)
        objStream.Close()
        objStream.Dispose()

    End Sub

    ''' <summary>
    ''' Moves the reading position forward. In Inicial mode an empty packet skips a full packet
    ''' size. Alternativa jumps to the last NSR received and then becomes Inicial. Endereco adds the
    ''' packet's length plus 2, so a 38-character packet moves the address by 40. Any other case
    ''' adds the packet size, so with size 5, 100 becomes 105.
    ''' </summary>
    Private Sub AdicionarRegistrosLidos(ByVal registrosLidosDoEquipamento As String, ByRef quantidadeTotalDeRegistrosRecebidos As Integer)
        Dim registrosLidos As String()

        If String.IsNullOrEmpty(registrosLidosDoEquipamento) AndAlso _tipoRecebimento = TipoRecebimento.Inicial Then
            _ultimoRegistroLido += ObterTamanhoDoPacote()
            Return
        End If

        ' A rejected Hexa packet adds nothing and leaves the position unchanged.
        If VerificarColetaDuplicadaHexa(registrosLidosDoEquipamento) Then Return

        registrosLidos = registrosLidosDoEquipamento.Split(vbCr)
        ' Adds the number of vbCr-terminated records in this packet to the caller's running total.
        quantidadeTotalDeRegistrosRecebidos += registrosLidos.Length - 1

        _registros.Append(registrosLidosDoEquipamento)

        If _tipoRecebimento = TipoRecebimento.Alternativa Then
            _ultimoRegistroLido = RetornaUltimoNSR(registrosLidosDoEquipamento)
            _tipoRecebimento = TipoRecebimento.Inicial
        ElseIf _tipoRecebimento = TipoRecebimento.Endereco Then
            _ultimoRegistroLido += registrosLidosDoEquipamento.Length + 2
        Else
            _ultimoRegistroLido += ObterTamanhoDoPacote()
        End If
    End Sub

    ''' <summary>
    ''' Applies only to Hexa in Inicial mode. It returns True, meaning discard, when the packet's
    ''' last NSR is not greater than the last NSR already buffered. With an empty buffer the
    ''' buffered value is 0, so the first packet is accepted.
    ''' </summary>
    Private Function VerificarColetaDuplicadaHexa(ByVal registrosLidosDoEquipamento As String) As Boolean
        Dim ultimoNSR As Integer
        Dim ultimoNSRColetado As Integer

        If ModeloEquipamento <> ModeloEquipamento.Hexa OrElse _tipoRecebimento <> TipoRecebimento.Inicial Then Return False

        ultimoNSR = RetornaUltimoNSR(_registros.ToString)
        ultimoNSRColetado = RetornaUltimoNSR(registrosLidosDoEquipamento)

        ' After five rejections in a row, the packet is accepted anyway and a warning naming the
        ' suspect NSR goes to log-coleta.txt. The counter then restarts at zero.
        If _tentativasColetaInconsistenteHexa >= 5 Then
            ' 5 coletas inconsistentes, provavelmente os dados do preditivo

            Using objStream As New StreamWriter(Configs.AppPath & "log-coleta.txt", True, Encoding.Default)
                Dim textoLog As String = $"Erro na coleta do equipamento: [{Configs.Numero}] Pode haver incoerência em marcações a partir do NSR: [{ultimoNSR}]"
                objStream.WriteLine("{0} - {1}", Now.ToString("dd/MM/yyyy HH:mm:ss"), textoLog)
                objStream.Close()
            End Using

            _tentativasColetaInconsistenteHexa = 0
            Return False

        ElseIf ultimoNSR >= ultimoNSRColetado Then
            ' O último NSR do registro lido do equipamento continua
            ' Ex.: ultimoNSR = 60 e ultimoNSRColetado = 50 
            ' é um registro de uma leitua que não ocorreu
            _tentativasColetaInconsistenteHexa += 1
            Return True

        Else
            ' Neste caso o último nsr do equipamento está ok
            ' Previne pois caso tenha batido no período de leitua pode ser falso positivo
            ' Ex.: ultimoNSR = 60, ultimoNSRColetado = 69
            _tentativasColetaInconsistenteHexa = 0
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads the equipment configuration on every call. Hexa or Wi-Fi gives 1. WiFiHexa, Super
    ''' Fácil, Primme Super Fácil or TCP server mode gives 5. Everything else gives 100.
    ''' </summary>
    Private Function ObterTamanhoDoPacote() As Integer
        Dim cfgEquip As New ConfiguracoesEquipamento
        If ModeloEquipamento = ModeloEquipamento.Hexa OrElse (CarregarConfiguracoesEquipamento(cfgEquip) AndAlso cfgEquip.ComunicandoViaWiFi) Then
            Return 1
        ElseIf Configs.TipoComu = TipoComunicacao.WiFiHexa OrElse ModeloEquipamento = ModeloEquipamento.SuperFacil OrElse ModeloEquipamento = ModeloEquipamento.PrimmeSuperFacil OrElse m_modoTcp = ModoTcp.Servidor Then
            Return 5
        Else
            Return 100
        End If
    End Function

    ' Obtém o último NSR utilizando o último registro do Preditivo
    Private Function RetornaUltimoNSR(ByVal afd As String) As Integer
        ' Line feeds are removed so that CR/LF text splits cleanly on CR. The search walks back to
        ' the last non-empty line and reads its first nine characters as the NSR; for example,
        ' "000000123…" gives 123. Text with no record gives 0.
        Dim ultimoNSR As Integer = 0
        Dim arrayAfd As String() = afd.Replace(vbLf, "").Split(vbCr)

        For i As Integer = arrayAfd.Length - 1 To 0 Step -1
            If Not String.IsNullOrEmpty(arrayAfd(i)) Then
                ultimoNSR = CInt(arrayAfd(i).Substring(0, 9))
                Exit For
            End If
        Next

        Return ultimoNSR
    End Function

    ''' <summary>
    ''' Swaps the "Sincronizando..." text for "Recebendo dados..." once the device reports it has
    ''' synchronized. It goes through Invoke so the label is updated on the UI thread.
    ''' </summary>
    Private Sub objPRISMA_Sincronizou() Handles objPRISMA.Sincronizou
        Invoke(Sub()
                   lblRECEBENDO.Text = "Recebendo dados..."
               End Sub)
    End Sub

End Class

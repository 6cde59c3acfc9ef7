''' <summary>
''' Sends data to a time-clock device: the current date and time, the employee list and the employer
''' record. Each can go over the device link, through the online service, or into a text file meant
''' for web upload or a removable drive. Every send runs on a worker thread while the UI thread
''' pumps messages in a wait loop. The worker configures the shared objPRISMA from settings read in
''' Load, connects, sends, reports the outcome and disconnects in Finally. Employee and employer
''' data come from fixed-width text files in the application folder, and rejected employees are
''' collected in a rejection window shown afterwards. When automatic flags are set, Load sends
''' directly and ends the process before the form is used.
''' </summary>
Public Class frmENVIAR

    ''' <summary>
    ''' Worker thread of the send in progress. The Fazer* methods poll it until it ends, then set it
    ''' back to Nothing.
    ''' </summary>
    Private thrCOMUNICACAO As Threading.Thread
    ''' <summary>
    ''' Created once in Load and reused by every send. It is declared WithEvents so its Sincronizou
    ''' event reaches objPRISMA_Sincronizou.
    ''' </summary>
    Private WithEvents objPRISMA As Secullum.Com8x.Comunicacao8x
    ''' <summary>
    ''' TCP port read in Load. TryParse leaves it at 0 when the setting is missing or not a valid
    ''' UShort.
    ''' </summary>
    Private porta As UShort
    Private desativarIcmp As Boolean
    Private usuario As String
    Private senhaUsuario As String
    ''' <summary>
    ''' Daylight saving period passed with the date and time. When the setting is off, or a date
    ''' fails to parse, it holds Nothing, which is Date.MinValue.
    ''' </summary>
    Private verao_ini As Date
    Private verao_fim As Date

    ''' <summary>
    ''' When True, employee and employer sends are written to caminhoArquivo through
    ''' objPRISMA.SalvarEmArquivo, and the date/time link stays disabled.
    ''' </summary>
    Private envioPorArquivo As Boolean
    Private caminhoArquivo As String = ""
    ''' <summary>
    ''' Chooses between the employer and the employee file. It drives both the file name in
    ''' RetornaNomeArquivoDados and the dispatch in FazerEnvioDadosParaArquivo.
    ''' </summary>
    Private enviandoEmpregador As Boolean
    ''' <summary>
    ''' One rejection window is reused across sends. EnviarFuncionarios clears it at the start of
    ''' each employee send.
    ''' </summary>
    Private janela_rejeitados As New frmREJEITADAS

    ''' <summary>
    ''' Set only when the configured mode is Servidor. Otherwise it keeps the enum's default value,
    ''' and the workers skip the server settings.
    ''' </summary>
    Private m_modoTcp As Secullum.Com8x.Comunicacao8x.ModoTcp
    Private m_ipServidor As String

    Private Sub frmENVIAR_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The title starts with the model name followed by " |". A model not matched here leaves
        ' the designer's text in place.
        If (ModeloEquipamento = Secullum.Com8x.Comunicacao8x.ModeloEquipamento.Primme) Then
            lblTITULO.Text = "Primme |"
        ElseIf (ModeloEquipamento = Secullum.Com8x.Comunicacao8x.ModeloEquipamento.Super_Facil) Then
            lblTITULO.Text = "Super Fácil |"
        ElseIf (ModeloEquipamento = Secullum.Com8x.Comunicacao8x.ModeloEquipamento.Primme_SuperFacil) Then
            lblTITULO.Text = "Primme Super Fácil |"
        ElseIf (ModeloEquipamento = Secullum.Com8x.Comunicacao8x.ModeloEquipamento.Hexa_Secullum) Then
            lblTITULO.Text = "Hexa |"
        End If

        ' A custom name replaces both the title label and the window caption.
        If (NomePersonalizado <> String.Empty) Then
            lblTITULO.Text = NomePersonalizado & " |"
            Me.Text = NomePersonalizado
        End If

        'TAMANHO MÁXIMO POSSIBILITADO PARA O NOME PÍSICO
        If (lblTITULO.Text.Length >= 23) Then
            'NOME PÍSICO BASTANTE EXTENSO, SUPRIMIR A INFO DE CADASTRO
            Me.lblSTATUS.Visible = False

            ' Titles built above end in " |", so cutting two characters removes the space and the
            ' bar together. For example, a 24-character custom title ending in " |" becomes 22
            ' characters.
            If (lblTITULO.Text.EndsWith("|")) Then
                lblTITULO.Text = lblTITULO.Text.Substring(0, lblTITULO.Text.Length - 2)
            End If

        End If

        ' Places the status label immediately after the title, which may have been shortened just
        ' above.
        Me.lblSTATUS.Location = New Point(Me.lblTITULO.Location.X + Me.lblTITULO.Width, Me.lblSTATUS.Location.Y)
        '----------------------------------------------------------------------------------------------------
        If (IO.File.Exists(RetornaNomeArquivoConfigs()) = False) Then
            ' Without the configuration file nothing can be sent, so End terminates the whole
            ' application right after the message.
            Mensagem("Arquivo de configurações não encontrado. Antes de comunicar, é necessário configurar o equipamento.", MsgBoxStyle.Critical)
            End
        End If

        ' Truncates envio_ok.txt on every start. It then lists PIS numbers only after a successful
        ' employee send made in this run.
        Using envioOK As New IO.StreamWriter(Configs.AppPath & "envio_ok.txt", False, System.Text.Encoding.Default)
            envioOK.Close()
        End Using

        CentralizaObjeto(pnlCOMUNICANDO, Me)
        CentralizaObjeto(pnlFINALIDADE_ARQUIVO, Me)
        CentralizaObjeto(pnlSELECIONAR_DRIVE, Me)

        ' Port, ICMP and daylight settings are read once here and copied into objPRISMA by each
        ' worker before it connects.
        UShort.TryParse(RetornaValorConfig("PortaTCP"), porta)
        ' The comparison is exact and case-sensitive. Any value other than "True", including an
        ' empty one, counts as off.
        desativarIcmp = RetornaValorConfig("DesativarICMP").Equals("True")

        If (RetornaValorConfig("HabilitaHorarioVerao").Equals("True")) Then
            Date.TryParse(RetornaValorConfig("HorarioVeraoInicio"), verao_ini)
            Date.TryParse(RetornaValorConfig("HorarioVeraoFim"), verao_fim)
        Else
            verao_ini = Nothing
            verao_fim = Nothing
        End If

        ' File mode has no date/time send. The link is disabled here, and HabilitaCampos keeps it
        ' disabled after each send.
        If RetornaValorConfig("SalvarEnvioTexto").Equals("True") Then
            envioPorArquivo = True
            lnkDATA_HORA.Enabled = False
        End If

        usuario = RetornaValorConfig("Usuario")
        senhaUsuario = RetornaValorConfig("SenhaUsuario")

        ' Val returns 0 for text that is not numeric. Only the Servidor mode is stored, together
        ' with its server IP.
        Dim modoTcp = CType(Val(RetornaValorConfig("ModoTcp")), Secullum.Com8x.Comunicacao8x.ModoTcp)
        If modoTcp = Secullum.Com8x.Comunicacao8x.ModoTcp.Servidor Then
            m_modoTcp = modoTcp
            m_ipServidor = RetornaValorConfig("IpServidor")
        End If

        ' Must be created before the automatic sends below, because they use objPRISMA directly.
        objPRISMA = CriaObjetoPrisma()

        ' Through the online service, the client's synchronisation event reuses the same handler
        ' that updates the progress label.
        If ComunicarPeloServicoOnline Then
            AddHandler ClienteOnline.Sincronizou, AddressOf objPRISMA_Sincronizou
        End If

        ' Automatic mode calls the workers directly on the UI thread, without the progress panel,
        ' and then End closes the application. Of the four flags, only date and employees have a
        ' send here.
        If (Configs.DataAutomatico Or Configs.FuncionariosAutomatico Or Configs.HorariosAutomatico Or Configs.AcionamentosAutomatico) Then

            If (Configs.DataAutomatico = True) Then
                EnviarDataHora()
            End If

            If (Configs.FuncionariosAutomatico = True) Then
                EnviarFuncionarios()
            End If

            End

        End If

    End Sub

    ''' <summary>
    ''' HabilitaCampos shows pnlCOMUNICANDO for the whole duration of a send, so the window cannot
    ''' be closed while the worker thread runs.
    ''' </summary>
    Private Sub frmENVIAR_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If (pnlCOMUNICANDO.Visible = True) Then
            e.Cancel = True
        End If
    End Sub

    Private Sub btnFECHAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFECHAR.Click
        Me.Close()
    End Sub

    Private Sub lnkDATA_HORA_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDATA_HORA.LinkClicked
        FazerEnvioDataHora()
    End Sub

    ''' <summary>
    ''' In file mode the user first picks a destination in pnlFINALIDADE_ARQUIVO. The flag set here
    ''' decides which data is written once the path is known.
    ''' </summary>
    Private Sub lnkFUNCIONARIOS_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkFUNCIONARIOS.LinkClicked
        If envioPorArquivo Then
            enviandoEmpregador = False
            pnlFINALIDADE_ARQUIVO.Visible = True
            pnlFINALIDADE_ARQUIVO.BringToFront()
        Else
            FazerEnvioFuncionarios()
        End If
    End Sub

    Private Sub lnkEMPRESA_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkEMPRESA.LinkClicked
        If envioPorArquivo Then
            enviandoEmpregador = True
            pnlFINALIDADE_ARQUIVO.Visible = True
            pnlFINALIDADE_ARQUIVO.BringToFront()
        Else
            FazerEnvioEmpresa()
        End If
    End Sub

    ''' <summary>
    ''' Disabling the button stops repeated clicks. HabilitaCampos enables it again only when the
    ''' next send starts.
    ''' </summary>
    Private Sub btnCANCELAR_COMU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCANCELAR_COMU.Click

        btnCANCELAR_COMU.Enabled = False

        If (ComunicarPeloServicoOnline) Then
            ' For the online service the cancel request goes to the server, and the lambda's
            ' result is fixed at ProcessoCancelado.
            ExecutarNoServidor(Function()
                                   ServicoOnline.CancelarComunicacao(Configs.Numero)
                                   Return Secullum.Com8x.Comunicacao8x.ResultadoComunicacao.ProcessoCancelado
                               End Function, False)
        Else
            If Not objPRISMA Is Nothing Then
                objPRISMA.CancelarComunicacao()
            End If
        End If

    End Sub

    ''' <summary>
    ''' A web service destination asks for a file path through a save dialog. A removable drive
    ''' destination opens the drive selection panel instead, which finishes in btnDRIVE_OK_Click.
    ''' </summary>
    Private Sub btnFINALIDADE_ARQUIVO_OK_Click(sender As System.Object, e As System.EventArgs) Handles btnFINALIDADE_ARQUIVO_OK.Click

        pnlFINALIDADE_ARQUIVO.Visible = False

        If optWEB_SERVICE.Checked Then
            ' envio do arquivo para upload em web service
            caminhoArquivo = SolicitaCaminhoArquivoDados()

            ' A cancelled dialog returns an empty path, and nothing is sent.
            If caminhoArquivo <> "" Then
                FazerEnvioDadosParaArquivo()
            End If

        Else
            ' envio do arquivo via pen drive
            EncheComboDrives()

            pnlSELECIONAR_DRIVE.Visible = True
            pnlSELECIONAR_DRIVE.BringToFront()
        End If

    End Sub

    Private Sub btnFINALIDADE_ARQUIVO_FECHAR_Click(sender As System.Object, e As System.EventArgs) Handles btnFINALIDADE_ARQUIVO_FECHAR.Click
        pnlFINALIDADE_ARQUIVO.Visible = False
    End Sub

    Private Sub btnDRIVE_OK_Click(sender As System.Object, e As System.EventArgs) Handles btnDRIVE_OK.Click
        ' When no removable drive was found the combo is empty and SelectedIndex is -1, so the
        ' user is told to choose a device.
        If cboDRIVE.SelectedIndex < 0 Then
            Mensagem("Você deve selecionar um dispositivo", MsgBoxStyle.Exclamation)
            cboDRIVE.Focus()
            Exit Sub
        End If

        pnlSELECIONAR_DRIVE.Visible = False

        ' The path is the drive root, then the model subfolder, then the file name. For example,
        ' drive "E:\" with a model that has no subfolder gives "E:\rep_colaborador.txt" for the
        ' employee file.
        caminhoArquivo = RetornaDiretorioArquivosPenDrive(cboDRIVE.SelectedValue.ToString()) & RetornaNomeArquivoDados()

        FazerEnvioDadosParaArquivo()

    End Sub

    Private Sub btnDRIVE_FECHAR_Click(sender As System.Object, e As System.EventArgs) Handles btnDRIVE_FECHAR.Click
        pnlSELECIONAR_DRIVE.Visible = False
    End Sub

    ''' <summary>
    ''' The dialog is shown through Invoke so it runs on the UI thread even when called from
    ''' elsewhere. The lambda writes the chosen path into the captured local, which stays empty when
    ''' the user cancels.
    ''' </summary>
    Private Function SolicitaCaminhoArquivoDados() As String

        Dim caminho As String = String.Empty

        Me.Invoke(Sub()
                      Using dlgSalvarArquivo As New SaveFileDialog
                          dlgSalvarArquivo.FileName = RetornaNomeArquivoDados()
                          dlgSalvarArquivo.Filter = "Arquivos Texto (*.txt)|*.txt| Todos os arquivos (*.*)|*.*"
                          If dlgSalvarArquivo.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                              caminho = dlgSalvarArquivo.FileName
                          End If
                      End Using
                  End Sub)
        Return caminho

    End Function

    ''' <summary>
    ''' The prefix depends on the model and the suffix on enviandoEmpregador. For example, a model
    ''' with an empty prefix sending the employer gives "empregador.txt", and an unlisted model
    ''' sending employees gives "prisma_colaborador.txt".
    ''' </summary>
    Private Function RetornaNomeArquivoDados() As String

        Dim prefixo As String

        If ModeloEquipamento = Secullum.Com8x.Comunicacao8x.ModeloEquipamento.Primme Then
            prefixo = "primme_"
        ElseIf ModeloEquipamento = Secullum.Com8x.Comunicacao8x.ModeloEquipamento.Super_Facil Or ModeloEquipamento = Secullum.Com8x.Comunicacao8x.ModeloEquipamento.Hexa_Secullum Then
            prefixo = "rep_"
        ElseIf ModeloEquipamento = Secullum.Com8x.Comunicacao8x.ModeloEquipamento.Primme_SuperFacil Then
            prefixo = ""
        Else
            prefixo = "prisma_"
        End If

        Dim complemento = If(enviandoEmpregador, "empregador", "colaborador")

        Return String.Format("{0}{1}.txt", prefixo, complemento)

    End Function

    ''' <summary>
    ''' Only two models get a subfolder; the others write at the drive root. DriveInfo.Name ends
    ''' with a backslash, such as "E:\", so plain concatenation forms a valid path. The folder is
    ''' created when missing.
    ''' </summary>
    Private Function RetornaDiretorioArquivosPenDrive(caminhoPenDrive As String) As String

        If ModeloEquipamento = Secullum.Com8x.Comunicacao8x.ModeloEquipamento.Primme Then
            'Primme (Nesta situação está como Primme e sera Criado uma pasta dentro do Pen Drive chamada primme com os dados de Comunicação)
            caminhoPenDrive = caminhoPenDrive & "primme\"
        ElseIf ModeloEquipamento = Secullum.Com8x.Comunicacao8x.ModeloEquipamento.Prisma Then
            'Prisma
            caminhoPenDrive = caminhoPenDrive & "prisma\"
        End If

        If Not IO.Directory.Exists(caminhoPenDrive) Then
            IO.Directory.CreateDirectory(caminhoPenDrive)
        End If

        Return caminhoPenDrive

    End Function

    ''' <summary>
    ''' Fills the drive combo with removable drives only. The value is the root path and the text is
    ''' the label with the letter.
    ''' </summary>
    Private Sub EncheComboDrives()

        Dim dt As New DataTable
        dt.Columns.Add("caminho", GetType(String))
        dt.Columns.Add("descricao", GetType(String))

        Dim drives() As System.IO.DriveInfo = System.IO.DriveInfo.GetDrives()

        For Each driveRemovivel In drives
            ' Reading properties such as VolumeLabel can throw for a drive that is not ready. Such
            ' a drive is skipped, and the loop goes on with the rest.
            Try
                If (driveRemovivel.DriveType = System.IO.DriveType.Removable) Then

                    Dim letra As String = driveRemovivel.Name
                    letra = letra.Substring(0, 1)

                    ' An empty volume label falls back to a generic name. For example, an
                    ' unlabelled drive at "F:\" is shown as "Disco removível (F:)".
                    Dim nomeCustomizado As String = If(String.IsNullOrEmpty(driveRemovivel.VolumeLabel), "Disco removível", driveRemovivel.VolumeLabel)

                    Dim nomeCompleto As String = String.Format("{0} ({1}:)", nomeCustomizado, letra)

                    dt.Rows.Add(driveRemovivel.Name, nomeCompleto)
                End If
            Catch ex As Exception
                ' Não é "drive removível" - Deixar como está.
            End Try
        Next

        ' The data source must be assigned before DisplayMember and ValueMember. SelectedValue
        ' then returns the "caminho" column read in btnDRIVE_OK_Click.
        cboDRIVE.DataSource = dt
        cboDRIVE.DisplayMember = "descricao"
        cboDRIVE.ValueMember = "caminho"

        ' Preselects the first drive, so btnDRIVE_OK only complains when the list is empty.
        If cboDRIVE.Items.Count > 0 Then
            cboDRIVE.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' The send runs on a worker thread while this loop keeps the UI alive with DoEvents every 50
    ''' ms, so the cancel button still responds. The method returns only after the worker ends.
    ''' HabilitaCampos(False) disables the links first, so DoEvents cannot start a second send.
    ''' </summary>
    Private Sub FazerEnvioDataHora()
        HabilitaCampos(False)

        './/limpa o lblINFO:
        lblINFO.Text = ""

        thrCOMUNICACAO = New Threading.Thread(AddressOf EnviarDataHora)
        thrCOMUNICACAO.Start()

        While (thrCOMUNICACAO.IsAlive)
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While

        thrCOMUNICACAO = Nothing

        HabilitaCampos(True)

    End Sub

    Private Sub FazerEnvioFuncionarios()

        HabilitaCampos(False)

        './/limpa o lblINFO:
        lblINFO.Text = ""

        thrCOMUNICACAO = New Threading.Thread(AddressOf EnviarFuncionarios)
        thrCOMUNICACAO.Start()

        While (thrCOMUNICACAO.IsAlive)
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While

        thrCOMUNICACAO = Nothing

        HabilitaCampos(True)

        ' Shown only after the worker has finished. It lists the employees filtered out locally
        ' and the errors returned by the device.
        If (janela_rejeitados.TemRejeitados()) Then
            janela_rejeitados.ShowDialog()

        End If

    End Sub

    Private Sub FazerEnvioEmpresa()
        HabilitaCampos(False)

        './/limpa o lblINFO:
        lblINFO.Text = ""

        thrCOMUNICACAO = New Threading.Thread(AddressOf EnviarEmpresa)
        thrCOMUNICACAO.Start()

        While (thrCOMUNICACAO.IsAlive)
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While

        thrCOMUNICACAO = Nothing

        HabilitaCampos(True)
    End Sub

    ''' <summary>
    ''' Only runs with a non-empty path. The save dialog and drive panel set caminhoArquivo, and the
    ''' workers read it through objPRISMA.CaminhoArquivo.
    ''' </summary>
    Private Sub FazerEnvioDadosParaArquivo()

        If Not String.IsNullOrEmpty(caminhoArquivo) Then

            If enviandoEmpregador Then
                FazerEnvioEmpresa()
            Else
                FazerEnvioFuncionarios()
            End If

        End If

    End Sub

    ''' <summary>
    ''' False means the sending state: links disabled, cancel enabled and the progress panel
    ''' visible. True reverses all of these.
    ''' </summary>
    Private Sub HabilitaCampos(ByVal habilitar As Boolean)

        lnkFUNCIONARIOS.Enabled = habilitar
        lnkEMPRESA.Enabled = habilitar

        btnCANCELAR_COMU.Enabled = Not habilitar

        ' After a send, the date/time link comes back only when file mode is off.
        If habilitar Then
            lnkDATA_HORA.Enabled = Not envioPorArquivo
        Else
            lnkDATA_HORA.Enabled = habilitar
        End If

        pnlCOMUNICANDO.Visible = Not habilitar

        ' USB links start with "Sincronizando", and objPRISMA_Sincronizou switches the text to
        ' "Comunicando" when the event arrives.
        If (Not habilitar AndAlso Configs.TipoComu = Secullum.Com8x.Comunicacao8x.TipoComunicacao.USB) Then

            lblCOMUNICANDO.Text = "Sincronizando"

        End If

    End Sub

    ''' <summary>
    ''' Runs on the worker thread, or directly on the UI thread in automatic mode. Like the other
    ''' workers, it copies the connection settings into objPRISMA before connecting.
    ''' </summary>
    Private Sub EnviarDataHora()

        Dim dados As New Secullum.Com8x.Comunicacao8x.sDadosDataHora

        Try

            ' CONFIGURA A COMUNICAÇÃO
            objPRISMA.IPRemoto = Configs.IP
            objPRISMA.PortaRemota = porta
            objPRISMA.DesativarICMP = desativarIcmp
            objPRISMA.Modelo = ModeloEquipamento

            objPRISMA.Usuario = usuario
            objPRISMA.SenhaUsuario = senhaUsuario

            ' Server mode properties are set only when Load stored Servidor. In other modes
            ' objPRISMA keeps whatever it already holds.
            If (m_modoTcp = Secullum.Com8x.Comunicacao8x.ModoTcp.Servidor) Then
                objPRISMA.ModoComunicacaoTcp = m_modoTcp
                objPRISMA.IpServidor = m_ipServidor
            End If

            ' The clock value is read before connecting, so the time taken to connect is not
            ' reflected in what is sent.
            dados.DataHora = Now
            dados.VeraoInicio = verao_ini
            dados.VeraoFim = verao_fim

            Dim resultado As Secullum.Com8x.Comunicacao8x.ResultadoComunicacao
            Dim interropido As Boolean
            ' TESTA SE A CONEXÃO OCORREU COM ÊXITO
            Dim resultadoConex As Secullum.Com8x.Comunicacao8x.ResultadoConectar = Conectar(objPRISMA, interropido)
            ' SE HÁ ERRO EXIBE A MENSAGEM
            If (interropido) Then
                ' An interrupted connection ends silently. The Finally block still disconnects.
                Exit Sub
            End If

            ' On a connection error the message is shown and Desconectar runs here. Finally then
            ' calls it once more when the Sub exits.
            If (resultadoConex <> Secullum.Com8x.Comunicacao8x.ResultadoConectar.RetornoOK) Then
                Mensagem(RetornaMensagemResultadoConectar(resultadoConex), MsgBoxStyle.Critical)
                Desconectar(objPRISMA)
                Exit Sub
            End If

            ' ENVIA A DATA E A HORA PARA O EQUIPAMENTO
            Dim interropido_envio As Boolean
            ' Only the online path can set interropido_envio. On the direct path it stays False,
            ' and the result alone decides the message.
            If ComunicarPeloServicoOnline Then
                resultado = ExecutarNoServidor(Function() ServicoOnline.EnviarDataHora(Configs.Numero, dados), interropido_envio)

            Else
                resultado = objPRISMA.EnviaDataEHora(dados)
            End If

            ' VERIFICA SE HOUVE ERRO
            If (interropido_envio) Then
                Exit Sub
            End If

            ' Cancellation is reported as a warning instead of an error, and any other non-OK
            ' result shows its mapped text.
            If (resultado = Secullum.Com8x.Comunicacao8x.ResultadoComunicacao.ProcessoCancelado) Then
                Mensagem("Processo cancelado", MsgBoxStyle.Exclamation)
            ElseIf (resultado <> Secullum.Com8x.Comunicacao8x.ResultadoComunicacao.RetornoOK) Then
                Mensagem(RetornaMensagemResultadoComunicacao(resultado), MsgBoxStyle.Critical)
            Else
                Mensagem("Data e hora enviada com êxito", MsgBoxStyle.Information)
            End If

        Catch ex As System.Threading.ThreadAbortException
            ' An aborted worker thread is reported as a cancellation, not logged as an error.
            Mensagem("Processo cancelado", MsgBoxStyle.Exclamation)
        Catch ex As Exception
            GravaErro(ex)
            Mensagem("Houve um erro desconhecido durante a comunicação. Consulte o log de erros para maiores detalhes.", MsgBoxStyle.Critical)
        Finally
            ' Finally runs on every exit from the Try, including the Exit Sub lines above, so the
            ' link is always closed.
            Desconectar(objPRISMA)
        End Try

    End Sub

    ''' <summary>
    ''' Reads and filters the employee file, connects, then sends the accepted employees in packets
    ''' whose size comes from ObterTamanhoDoPacote. It finally records their PIS numbers and the
    ''' device errors.
    ''' </summary>
    Private Sub EnviarFuncionarios()
        Dim resultado As Secullum.Com8x.Comunicacao8x.ResultadoComunicacao = Secullum.Com8x.Comunicacao8x.ResultadoComunicacao.RetornoOK
        Dim funcionarios As New List(Of Secullum.Com8x.Comunicacao8x.sDadosUsuario)
        Dim funcionarios_pacote As New List(Of Secullum.Com8x.Comunicacao8x.sDadosUsuario)

        Dim funcionariosComProblemas As Boolean

        Dim qnt_funcionarios As Integer
        Dim listaPis As New List(Of String)

        Dim i As Integer

        './/Enviando FUN
        Dim msg As String = "Enviando {0} de {1}"

        ' list de erros de envio retornados pela chamada crua
        Dim lista_erros As New List(Of String)

        ' Names the identifier used in the rejection and warning texts. It is CPF under
        ' UsaPortaria671, otherwise PIS.
        Dim campo_identificador As String = If(UsaPortaria671, "CPF", "PIS")

        janela_rejeitados.LimpaTabela()

        ' Packet size is worked out before the Try. File mode overrides it to 1 a few lines below.
        Dim qtdSupportFunc As Integer = ObterTamanhoDoPacote()

        Try
            'configura a comunicação
            objPRISMA.IPRemoto = Configs.IP
            objPRISMA.PortaRemota = porta
            objPRISMA.DesativarICMP = desativarIcmp
            objPRISMA.Modelo = ModeloEquipamento

            objPRISMA.Usuario = usuario
            objPRISMA.SenhaUsuario = senhaUsuario

            If (m_modoTcp = Secullum.Com8x.Comunicacao8x.ModoTcp.Servidor) Then
                objPRISMA.ModoComunicacaoTcp = m_modoTcp
                objPRISMA.IpServidor = m_ipServidor
            End If

            ' File mode writes each employee in its own EnviaUsuario call, into the path chosen
            ' earlier.
            If envioPorArquivo Then
                qtdSupportFunc = 1
                objPRISMA.SalvarEmArquivo = True
                objPRISMA.CaminhoArquivo = caminhoArquivo
            End If

            ' Under UsaPortaria671 the CPF is checked first. An empty Referencias rejects the
            ' employee in either mode. Exclusions always pass the second check because their
            ' Referencias is filled with nines.
            For Each funcionario In LerArquivoFuncionarios()
                If UsaPortaria671 AndAlso Not ValidarCPF(funcionario.Cpf) Then
                    funcionariosComProblemas = True
                    janela_rejeitados.AdicionaRejeitado(funcionario.Referencias, funcionario.Nome, funcionario.Cpf, "CPF inválido")
                    Continue For
                End If

                If String.IsNullOrEmpty(funcionario.Referencias) Then
                    funcionariosComProblemas = True
                    janela_rejeitados.AdicionaRejeitado(funcionario.Referencias, funcionario.Nome, If(UsaPortaria671, funcionario.Cpf, funcionario.Pis), "N.Identificador vazio")
                    Continue For
                End If

                ' Only accepted employees reach listaPis. Their PIS is stored without leading
                ' zeros, which is the form SalvarEnvioOK writes.
                listaPis.Add(Secullum.Com8x.modPRINCIPAL.TiraZerosEsquerda(funcionario.Pis))
                funcionarios.Add(funcionario)
            Next

            Dim interropido As Boolean
            ' TESTA SE A CONEXÃO OCORREU COM ÊXITO
            Dim resultadoConex As Secullum.Com8x.Comunicacao8x.ResultadoConectar = Conectar(objPRISMA, interropido)
            ' SE HÁ ERRO EXIBE A MENSAGEM
            If (interropido) Then
                Exit Sub
            End If
            ' The filtering and the rejection list are already done at this point. The Finally
            ' block disconnects even on this early exit.
            If (resultadoConex <> Secullum.Com8x.Comunicacao8x.ResultadoConectar.RetornoOK) Then
                Mensagem(RetornaMensagemResultadoConectar(resultadoConex), MsgBoxStyle.Critical)
                Exit Sub
            End If

            qnt_funcionarios = 0

            ' Example with 12 employees and a packet of 5: sends happen at i=4 ("Enviando 5 de
            ' 12") and at i=9 ("Enviando 10 de 12"). This leaves 2 in funcionarios_pacote for the
            ' tail send after the loop.
            For i = 0 To funcionarios.Count - 1
                ' adicionando o funcionário atual para ser enviado
                funcionarios_pacote.Add(funcionarios(i))
                qnt_funcionarios += 1

                ' The counter is reset before sending. An Exit For therefore leaves it at 0, and
                ' the tail send is skipped.
                If qnt_funcionarios = qtdSupportFunc Then
                    AtualizaMensagemStatus(String.Format(msg, i + 1, funcionarios.Count))
                    qnt_funcionarios = 0

                    ' faz o envio
                    If ComunicarPeloServicoOnline Then
                        ' interropido is reused from the connect step and is set again by this
                        ' call.
                        resultado = ExecutarNoServidor(Function() ServicoOnline.EnviarListaFuncionarios(Configs.Numero, funcionarios_pacote.ToArray(), lista_erros), interropido)
                    Else
                        resultado = objPRISMA.EnviaUsuario(funcionarios_pacote.ToArray(), lista_erros)
                    End If

                    ' TRATA ERRO
                    If (interropido) Then
                        Exit Sub
                    End If
                    ' Cancellation stops the whole send at once. Envio_ok.txt is not written, and
                    ' the device errors are not added.
                    If (resultado = Secullum.Com8x.Comunicacao8x.ResultadoComunicacao.ProcessoCancelado) Then
                        Mensagem("Processo cancelado", MsgBoxStyle.Exclamation)
                        Exit Sub
                    ElseIf (resultado <> Secullum.Com8x.Comunicacao8x.ResultadoComunicacao.RetornoOK) Then
                        ' Any other error leaves the loop with resultado still holding the error,
                        ' which the check after the tail reports.
                        Exit For
                    End If

                    ' ZERANDO A LISTA DE FUNCIONARIOS DO PACOTE
                    ' PARA LIMPAR O CACHE
                    funcionarios_pacote.Clear()
                End If
            Next

            ' verificando se existe pacotes faltando ser enviado
            If qnt_funcionarios <> 0 Then

                ' After a normal For loop, i equals funcionarios.Count. In the 12-employee example
                ' the status reads "Enviando 12 de 12".
                AtualizaMensagemStatus(String.Format(msg, i, funcionarios.Count))

                ' faz o envio
                If ComunicarPeloServicoOnline Then
                    resultado = ExecutarNoServidor(Function() ServicoOnline.EnviarListaFuncionarios(Configs.Numero, funcionarios_pacote.ToArray(), lista_erros), interropido)
                Else
                    resultado = objPRISMA.EnviaUsuario(funcionarios_pacote.ToArray(), lista_erros)
                End If
            End If

            ' ... E VERIFICA SE HOUVE ERRO ...
            If (resultado <> Secullum.Com8x.Comunicacao8x.ResultadoComunicacao.RetornoOK) Then
                ' Shows the mapped text of the last non-OK result, which comes from a packet or
                ' from the tail.
                Mensagem(RetornaMensagemResultadoComunicacao(resultado), MsgBoxStyle.Critical)
            Else
                ' Rewrites envio_ok.txt with the accepted PIS numbers. Employees rejected locally
                ' are not included.
                SalvarEnvioOK(listaPis)
                If (funcionariosComProblemas) Then

                    ' The warning about rejected employees appears only under automatic flags. In
                    ' the interactive flow the rejection window shows them instead.
                    If Configs.BatidasAutomatico = True OrElse Configs.FuncionariosAutomatico = True OrElse Configs.DataAutomatico = True Then
                        Mensagem(String.Format("Alguns funcionários possuem {0} inválido ou não possuem Nº Identificador e por isso não foram enviados", campo_identificador), MsgBoxStyle.Exclamation)
                    End If
                End If
                Mensagem("Funcionários enviados com êxito", MsgBoxStyle.Information)
            End If

        Catch ex As System.Threading.ThreadAbortException
            Mensagem("Processo cancelado", MsgBoxStyle.Exclamation)
        Catch ex As Exception
            GravaErro(ex)
            Mensagem("Houve um erro desconhecido durante a comunicação. Consulte o log de erros para maiores detalhes.", MsgBoxStyle.Critical)
        Finally

            ' Disconnects on every path, including cancellation and exceptions.
            Desconectar(objPRISMA)
        End Try

        ' Reached after the Try completes or an exception is caught, but not after an Exit Sub
        ' inside it. The device's error lines are added to the rejections shown by
        ' FazerEnvioFuncionarios.
        janela_rejeitados.AdicionaRejeitado(lista_erros.ToArray())

    End Sub

    ''' <summary>
    ''' Wi-Fi gives packets of 1, and only when the equipment settings load. USB, server TCP mode or
    ''' any of three listed models give 5. Every other case gives 50.
    ''' </summary>
    Private Function ObterTamanhoDoPacote() As Integer

        Dim qtdSupportFunc As Integer
        Dim cfg As New ConfiguracoesEquipamento

        If CarregarConfiguracoesEquipamento(cfg) AndAlso cfg.ComunicandoViaWiFi Then
            qtdSupportFunc = 1
        ElseIf Configs.TipoComu = Secullum.Com8x.Comunicacao8x.TipoComunicacao.USB OrElse ModeloEquipamento = Secullum.Com8x.Comunicacao8x.ModeloEquipamento.Super_Facil OrElse ModeloEquipamento = Secullum.Com8x.Comunicacao8x.ModeloEquipamento.Primme_SuperFacil OrElse m_modoTcp = Secullum.Com8x.Comunicacao8x.ModoTcp.Servidor OrElse ModeloEquipamento = Secullum.Com8x.Comunicacao8x.ModeloEquipamento.Hexa_Secullum Then
            qtdSupportFunc = 5
        Else
            qtdSupportFunc = 50
        End If

        Return qtdSupportFunc

    End Function

    ''' <summary>
    ''' Reads the employer from emp_sai.txt, validates the document, connects and sends. As in the
    ''' other workers, Finally always disconnects.
    ''' </summary>
    Private Sub EnviarEmpresa()
        Dim dados As New Secullum.Com8x.Comunicacao8x.sDadosEmpregador

        Try

            ' CONFIGURA A COMUNICAÇÃO
            objPRISMA.IPRemoto = Configs.IP
            objPRISMA.PortaRemota = porta
            objPRISMA.DesativarICMP = desativarIcmp
            objPRISMA.Modelo = ModeloEquipamento

            objPRISMA.Usuario = usuario
            objPRISMA.SenhaUsuario = senhaUsuario

            If (m_modoTcp = Secullum.Com8x.Comunicacao8x.ModoTcp.Servidor) Then
                objPRISMA.ModoComunicacaoTcp = m_modoTcp
                objPRISMA.IpServidor = m_ipServidor
            End If

            If envioPorArquivo Then
                objPRISMA.SalvarEmArquivo = True
                objPRISMA.CaminhoArquivo = caminhoArquivo
            End If

            ' Only the first line is used, as fixed-width fields: name at 0-149, address at
            ' 150-349, CNPJ/CPF at 351-370 and CEI at 371-385. A shorter line makes Substring
            ' throw, and the error is logged by the generic Catch.
            Using sr As New IO.StreamReader(Configs.AppPath & "emp_sai.txt", System.Text.Encoding.Default)
                Dim linha As String = sr.ReadLine()
                dados.RazaoSocial = linha.Substring(0, 150).Trim
                dados.Local = linha.Substring(150, 200).Trim
                dados.CNPJ_CPF = linha.Substring(351, 20).Trim
                dados.CEI = linha.Substring(371, 15).Trim

                ' CPF is tested before CNPJ. A value matching neither stops the send before any
                ' connection is made.
                If (modPRINCIPAL.ValidarCPF(dados.CNPJ_CPF)) Then
                    dados.UsaCPF = True
                ElseIf modPRINCIPAL.ValidarCnpj(dados.CNPJ_CPF) Then
                    dados.UsaCPF = False
                Else
                    Mensagem("Cadastre um CNPJ/CPF válido para enviar a empresa.", MsgBoxStyle.Critical)
                    Exit Sub
                End If

                ' An invalid CEI does not block the send; it is sent empty instead.
                If Not CeiValido(dados.CEI) Then
                    dados.CEI = String.Empty
                End If


                sr.Close()
            End Using


            Dim interropido As Boolean
            ' TESTA SE A CONEXÃO OCORREU COM ÊXITO
            Dim resultadoConex As Secullum.Com8x.Comunicacao8x.ResultadoConectar = Conectar(objPRISMA, interropido)
            ' SE HÁ ERRO EXIBE A MENSAGEM
            If (interropido) Then
                Exit Sub
            End If
            If (resultadoConex <> Secullum.Com8x.Comunicacao8x.ResultadoConectar.RetornoOK) Then
                Mensagem(RetornaMensagemResultadoConectar(resultadoConex), MsgBoxStyle.Critical)
                Desconectar(objPRISMA)
                Exit Sub
            End If


            Dim resultado As Secullum.Com8x.Comunicacao8x.ResultadoComunicacao
            If ComunicarPeloServicoOnline Then
                ' interropido from the connect step is reused. Only the online path can set it
                ' here.
                resultado = ExecutarNoServidor(Function() ServicoOnline.EnviarEmpregador(Configs.Numero, dados), interropido)
            Else
                resultado = objPRISMA.EnviaEmpregador(dados)
            End If

            If (interropido) Then
                Exit Sub
            End If
            ' A successful send shows the confirmation. Any other result shows its mapped message.
            If (resultado <> Secullum.Com8x.Comunicacao8x.ResultadoComunicacao.RetornoOK) Then
                Mensagem(RetornaMensagemResultadoComunicacao(resultado), MsgBoxStyle.Critical)
            Else
                Mensagem("Empresa enviada com êxito", MsgBoxStyle.Information)
            End If


        Catch ex As System.Threading.ThreadAbortException
            Mensagem("Processo cancelado", MsgBoxStyle.Exclamation)
        Catch ex As Exception
            GravaErro(ex)
            Mensagem("Houve um erro desconhecido durante a comunicação. Consulte o log de erros para maiores detalhes.", MsgBoxStyle.Critical)
        Finally
            Desconectar(objPRISMA)
        End Try
    End Sub

    ''' <summary>
    ''' Called from the worker thread. Invoke waits for the UI thread, which gets to run it because
    ''' the Fazer* loop keeps calling DoEvents.
    ''' </summary>
    Private Sub AtualizaMensagemStatus(ByVal mensagem As String)
        Me.Invoke(Sub()
                      lblINFO.Text = mensagem
                  End Sub)
    End Sub

    ''' <summary>
    ''' Parses fun_sai.txt as fixed-width lines, and blank lines are skipped. Fields are name at
    ''' 0-49, PIS at 50-69, reference at 70-89, action at 90, biometrics flag at 91, second
    ''' reference at 92-111 and optional CPF from 112. Any line not excluding an employee must reach
    ''' 112 characters, or Substring throws up to EnviarFuncionarios.
    ''' </summary>
    Private Function LerArquivoFuncionarios() As IEnumerable(Of Secullum.Com8x.Comunicacao8x.sDadosUsuario)
        Dim funcionarios As New List(Of Secullum.Com8x.Comunicacao8x.sDadosUsuario)

        Using sr As New IO.StreamReader(Configs.AppPath & "fun_sai.txt", System.Text.Encoding.Default)
            Dim linha As String

            Do Until (sr.EndOfStream = True)
                linha = sr.ReadLine()
                If (String.IsNullOrEmpty(linha)) Then
                    Continue Do
                End If

                Dim funcionarioRead = New Secullum.Com8x.Comunicacao8x.sDadosUsuario
                ' nome do funcionário
                funcionarioRead.Nome = linha.Substring(0, 50).Trim

                ' código Pis com zeros à esquerda
                funcionarioRead.Pis = linha.Substring(50, 20).Trim.PadLeft(12, "0"c)

                ' número de referência
                funcionarioRead.Referencias = Secullum.Com8x.modPRINCIPAL.TiraZerosEsquerda(linha.Substring(70, 20).Trim)
                ' Starts with one reference. A non-empty second reference field raises the count
                ' to 2.
                funcionarioRead.QuantReferencias = 1

                ' tipo de ação (incluir, alterar, excluir)
                Select Case linha.Substring(90, 1)
                    ' Codes I, A and E map to include, alter and exclude. Any other code leaves
                    ' Acao at its default value.
                    Case "I"
                        funcionarioRead.Acao = Secullum.Com8x.Comunicacao8x.TipoAcaoUsuario.Incluir
                    Case "A"
                        funcionarioRead.Acao = Secullum.Com8x.Comunicacao8x.TipoAcaoUsuario.Alterar
                    Case "E"
                        funcionarioRead.Acao = Secullum.Com8x.Comunicacao8x.TipoAcaoUsuario.Excluir
                End Select

                ' Exclusions overwrite the reference with twenty nines and the name with "0". This
                ' is also why they never trip the empty-reference check in EnviarFuncionarios.
                If funcionarioRead.Acao = Secullum.Com8x.Comunicacao8x.TipoAcaoUsuario.Excluir Then
                    funcionarioRead.Referencias = "99999999999999999999"
                    funcionarioRead.Nome = "0"
                Else
                    If linha.Substring(92, 20).Trim <> String.Empty Then
                        ' The second reference is appended after a "}" separator with its leading
                        ' zeros removed. For example, references 123 and 0045 become "123}45" with
                        ' QuantReferencias 2.
                        funcionarioRead.Referencias &= "}" & Secullum.Com8x.modPRINCIPAL.TiraZerosEsquerda(linha.Substring(92, 20))
                        funcionarioRead.QuantReferencias += 1
                    End If
                End If

                ' se está habilitado o reconhecimento das digitais
                funcionarioRead.VerificaBiometria = linha.Substring(91, 1).Equals("S")

                ' The CPF is read only when the line goes past column 112. Otherwise it keeps its
                ' default value.
                If linha.Length > 112 Then
                    funcionarioRead.Cpf = linha.Substring(112, 20).Trim()
                End If

                funcionarios.Add(funcionarioRead)
            Loop

            sr.Close()

        End Using

        Return funcionarios
    End Function

    ''' <summary>
    ''' Overwrites envio_ok.txt with one PIS per line in the system's default encoding. An empty
    ''' list leaves the file empty.
    ''' </summary>
    Private Sub SalvarEnvioOK(ByVal listaPis As IEnumerable(Of String))
        Using sw As New IO.StreamWriter(Configs.AppPath & "envio_ok.txt", False, System.Text.Encoding.Default)
            For Each Pis As String In listaPis
                sw.WriteLine(Pis)
            Next
            sw.Close()
        End Using
    End Sub

    ''' <summary>
    ''' The event can come from outside the UI thread, so the label change goes through Invoke. It
    ''' replaces the "Sincronizando" text set by HabilitaCampos for USB links.
    ''' </summary>
    Private Sub objPRISMA_Sincronizou() Handles objPRISMA.Sincronizou
        Me.Invoke(Sub() lblCOMUNICANDO.Text = "Comunicando")
    End Sub
End Class

' Handles the events of a configuration form that reads settings from and writes them to a device
' through the form-level object objPRISMA. Its user-management part checks the entry panel against
' dtLISTA_USUARIOS, the user list received from the device, and deletes the selected grid user on
' the device. pnlUSUARIOS.Tag tells the check whether a user is being included ("I") or changed
' ("A"). Most control-change handlers set the form flag alterou_dados, which btnCONCLUIR reads
' before closing. The send, receive and status buttons run Enviar, Receber or ReceberStatus on
' thrCOMUNICACAO while the UI thread keeps pumping messages until that thread ends;
' btnCANCELAR_COMU aborts it.
Imports Galnelia
Imports Galnelia.Com8x
Imports Galnelia.Com8x.Comunicacao8x
Imports Galnelia.ControlsNet
Imports Ponto4Online

Partial Public Class frmCONFIG
    Inherits System.Windows.Forms.Form

#Region "Usuários"

    ''' <summary>
    ''' Returns False at the first failing check, after showing a message and focusing the field at
    ''' fault. It runs the format checks first, then the duplicate scan, then the permission prompt.
    ''' It also changes txtNOME and txtCARTAO_MENU in place, so the normalised values are what the
    ''' caller later reads.
    ''' </summary>
    Private Function ConsistirDadosUsuario() As Boolean

        ' Only "A" counts as changing an existing user; any other Tag, such as the "I" set by
        ' btnUSUARIO_INCLUIR, makes every existing row a possible conflict.
        Dim EhAlterar As Boolean = (pnlUSUARIOS.Tag.ToString = "A")

        ' Accents are removed before the empty test and before the name comparisons, so a name
        ' that differs from an existing one only in accents counts as a duplicate.
        txtNOME.Text = Tira_Acentos(txtNOME.Text)

        If String.IsNullOrEmpty(txtNOME.Text.Trim) Then
            Mensagem("Preencha o campo ""Nome"" corretamente.", MsgBoxStyle.Exclamation)
            txtNOME.Focus()
            Return False
        End If

        If Not ValidarCPF(mskCPF.Text) Then
            Mensagem("Preencha o campo ""CPF"" corretamente.", MsgBoxStyle.Exclamation)
            mskCPF.Focus()
            Return False
        End If

        ' The password must be exactly 6 characters long and must not parse to zero: "123456"
        ' passes, while "000000" and "12345" are rejected.
        If mskSENHA_ACESSO.Text.Length <> 6 OrElse Integer.Parse(mskSENHA_ACESSO.Text) = 0 Then

            Dim msg As New System.Text.StringBuilder
            msg.Append("Preencha o campo ""Senha Acesso"" corretamente.")
            msg.Append(Environment.NewLine)
            msg.Append("A senha deve conter 6 caracteres numéricos.")

            Mensagem(msg.ToString, MsgBoxStyle.Exclamation)
            mskSENHA_ACESSO.Focus()
            Return False

        End If

        ' Leading zeros are stripped here, and from each row's CartaoMenu in the loop, so "00123"
        ' and "123" count as the same card.
        txtCARTAO_MENU.Text = Com8x.TiraZerosEsquerda(txtCARTAO_MENU.Text)

        If Not VazioOuSoNumeros(txtCARTAO_MENU.Text) Then

            Dim msg As New System.Text.StringBuilder
            msg.Append("Preencha o campo ""Cartão Menu"" corretamente.")
            msg.Append(Environment.NewLine)
            msg.Append("O cartão deve ter apenas caracteres numéricos.")

            Mensagem(msg.ToString, MsgBoxStyle.Exclamation)
            txtCARTAO_MENU.Focus()
            Return False

        End If

        ' Scans every user already on the device; the first collision found stops the check.
        For Each item As DataRow In dtLISTA_USUARIOS.Rows

            If EhAlterar Then

                ' In change mode, the row whose Cpf equals the digits of mskCPF.Tag is treated as
                ' the user being edited, so its own unchanged name does not count as a duplicate.
                If item("Nome").ToString = txtNOME.Text AndAlso item("Cpf").ToString <> Com8x.Somente_Numeros(mskCPF.Tag) Then
                    Mensagem("Já existe um usuário cadastrado com este nome.", MsgBoxStyle.Exclamation)
                    txtNOME.Focus()
                    Return False
                End If

                ' Here the row is excluded through the password held in mskSENHA_ACESSO.Tag rather
                ' than the CPF tag: a row with the typed CPF conflicts only if its SenhaAcesso
                ' differs from that tag.
                If item("Cpf").ToString = Com8x.Somente_Numeros(mskCPF.Text) AndAlso item("SenhaAcesso").ToString <> mskSENHA_ACESSO.Tag Then
                    Mensagem("CPF já cadastrado para outro usuário.", MsgBoxStyle.Exclamation)
                    mskCPF.Focus()
                    Return False
                End If

                If item("SenhaAcesso").ToString = mskSENHA_ACESSO.Text AndAlso item("Cpf").ToString <> Com8x.Somente_Numeros(mskCPF.Tag) Then
                    Mensagem("Senha já cadastrada para outro usuário.", MsgBoxStyle.Exclamation)
                    mskSENHA_ACESSO.Focus()
                    Return False
                End If

                ' An empty card is never compared, so several users can have no card.
                If Not String.IsNullOrEmpty(txtCARTAO_MENU.Text.Trim) AndAlso Com8x.TiraZerosEsquerda(item("CartaoMenu").ToString) = txtCARTAO_MENU.Text AndAlso item("Cpf").ToString <> Com8x.Somente_Numeros(mskCPF.Tag) Then
                    Mensagem("Cartão já cadastrado para outro usuário.", MsgBoxStyle.Exclamation)
                    txtCARTAO_MENU.Focus()
                    Return False
                End If

            Else

                ' For a new user there is no row to exclude, so a match in any row is a conflict.
                If item("Nome").ToString = txtNOME.Text Then
                    Mensagem("Já existe um usuário cadastrado com este nome.", MsgBoxStyle.Exclamation)
                    txtNOME.Focus()
                    Return False
                End If

                If item("Cpf").ToString = Com8x.Somente_Numeros(mskCPF.Text) Then
                    Mensagem("CPF já cadastrado para outro usuário.", MsgBoxStyle.Exclamation)
                    mskCPF.Focus()
                    Return False
                End If

                If item("SenhaAcesso").ToString = mskSENHA_ACESSO.Text Then
                    Mensagem("Senha já cadastrada para outro usuário.", MsgBoxStyle.Exclamation)
                    mskSENHA_ACESSO.Focus()
                    Return False
                End If

                If Not String.IsNullOrEmpty(txtCARTAO_MENU.Text.Trim) AndAlso Com8x.TiraZerosEsquerda(item("CartaoMenu").ToString) = txtCARTAO_MENU.Text Then
                    Mensagem("Cartão já cadastrado para outro usuário.", MsgBoxStyle.Exclamation)
                    txtCARTAO_MENU.Focus()
                    Return False
                End If

            End If
        Next

        ' When all six permission boxes are unchecked, the user is asked; answering Yes still
        ' returns True and saves a user with no permissions.
        If Not chkCONFIGURACOES.Checked And Not chkEMPREGADOR.Checked And Not chkCOLABORADORES.Checked And Not chkEVENTOS.Checked And Not chkDATA_HORA.Checked And Not chkGERENCIAR_DADOS.Checked Then

            Dim estiloMsg As MsgBoxStyle = MsgBoxStyle.Question Or MsgBoxStyle.YesNo
            Dim resposta As MsgBoxResult = Mensagem("Nenhuma permissão foi dada a este usuário, deseja continuar?", estiloMsg)

            If resposta = MsgBoxResult.No Then
                Return False
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Asks for confirmation, points objPRISMA at the address in the form, builds a
    ''' DadosUsuarioHexa from the selected grid row, connects, sends the delete and reloads the list
    ''' only on success. Once inside the Try, every exit goes through the Finally that disconnects.
    ''' </summary>
    Private Sub ExcluirUsuario()

        ' Nothing to delete when no list has been received or no grid row is current.
        If dtLISTA_USUARIOS.Rows.Count = 0 OrElse dgvLISTA_USUARIO.CurrentRow Is Nothing Then
            Return
        End If

        Dim estiloMsg As MsgBoxStyle = MsgBoxStyle.Question Or MsgBoxStyle.YesNo
        Dim msg As New System.Text.StringBuilder
        msg.Append("Deseja excluir o usuário """)
        msg.Append(dgvLISTA_USUARIO.CurrentRow.Cells("Nome").Value)
        msg.Append("""?")

        ' Uses MsgBox directly with modPRINCIPAL.NomePersonalizado as the title, and treats any
        ' answer other than No as consent.
        If MsgBox(msg.ToString, estiloMsg, modPRINCIPAL.NomePersonalizado) = MsgBoxResult.No Then
            Return
        End If

        Dim resConectar As ResultadoConectar
        Dim resultado As ResultadoComunicacao
        Dim dadosUsuario As New DadosUsuarioHexa

        Try

            ' The connection settings are copied from the form on each call, so edits to the IP,
            ' port or credentials take effect without saving first.
            With objPRISMA
                .IPRemoto = txtIP.Text
                .PortaRemota = txtPORTA.Text
                .DesativarICMP = chkDESATIVAR_ICMP.Checked
                .Modelo = modPRINCIPAL.ModeloEquipamento
                .Usuario = txtUSUARIO.Text
                .SenhaUsuario = txtSENHA_USUARIO.Text
            End With

            Dim modoTcpSelecionado As ModoTcp

            ' The combo is read through Invoke, so the value comes from the control's owning
            ' thread whichever thread runs this method.
            Invoke(Sub() modoTcpSelecionado = cboMODO_TCP.SelectedValue)

            ' objPRISMA lives as long as the form, so the TCP mode and server IP are set on every
            ' call: a mode chosen earlier must not stay behind.
            objPRISMA.ModoComunicacaoTcp = modoTcpSelecionado
            objPRISMA.IpServidor = txtIP_SERVIDOR.Text

            ' The user to delete is described by the grid row as received from the device, not by
            ' the entry panel, which may hold unrelated edits.
            dadosUsuario.Nome = dgvLISTA_USUARIO.CurrentRow.Cells("Nome").Value
            dadosUsuario.CPF = dgvLISTA_USUARIO.CurrentRow.Cells("Cpf").Value
            dadosUsuario.SenhaAcesso = dgvLISTA_USUARIO.CurrentRow.Cells("SenhaAcesso").Value
            dadosUsuario.CartaoMenu = dgvLISTA_USUARIO.CurrentRow.Cells("CartaoMenu").Value
            ' The permission cells hold values that Boolean.Parse must accept, such as "True" or
            ' "False".
            dadosUsuario.Empregador = Boolean.Parse(dgvLISTA_USUARIO.CurrentRow.Cells("Empregador").Value)
            dadosUsuario.Colaboradores = Boolean.Parse(dgvLISTA_USUARIO.CurrentRow.Cells("Colaboradores").Value)
            dadosUsuario.Configuracoes = Boolean.Parse(dgvLISTA_USUARIO.CurrentRow.Cells("Configuracoes").Value)
            dadosUsuario.DataHora = Boolean.Parse(dgvLISTA_USUARIO.CurrentRow.Cells("DataHora").Value)
            dadosUsuario.Eventos = Boolean.Parse(dgvLISTA_USUARIO.CurrentRow.Cells("Eventos").Value)
            dadosUsuario.GerenciarDados = Boolean.Parse(dgvLISTA_USUARIO.CurrentRow.Cells("GerenciarDados").Value)

            ' A connection is opened for this single operation; on failure the result is turned
            ' into a message and the delete is not attempted.
            resConectar = objPRISMA.Conectar

            If (resConectar <> ResultadoConectar.Sucesso) Then

                Mensagem(RetornaMensagemResultadoConectar(resConectar), MsgBoxStyle.Critical)
                objPRISMA.Desconectar()
                Return

            End If

            resultado = objPRISMA.ExcluirUsuario(dadosUsuario)

            If resultado <> ResultadoComunicacao.Sucesso Then

                Mensagem(RetornaMensagemResultadoComunicacao(resultado), MsgBoxStyle.Critical)

            Else

                ' Reloading the list after a successful delete keeps the grid and dtLISTA_USUARIOS
                ' in step with the device, which the duplicate checks and the 8-user limit depend
                ' on.
                ListarUsuarios()

            End If

        Catch ex As Threading.ThreadAbortException
            ' ThreadAbortException is the exception that thrCOMUNICACAO.Abort in
            ' btnCANCELAR_COMU_Click raises on a running worker, so a cancel ends up here rather
            ' than in the generic handler.
            Mensagem("Processo cancelado", MsgBoxStyle.Exclamation)
        Catch ex As Exception
            ' Other failures are written to the error log by GravaErro and reported with a generic
            ' message.
            GravaErro(ex)
            Mensagem("Houve um erro desconhecido durante a comunicação. Consulte o log de erros para maiores detalhes.", MsgBoxStyle.Critical)
        Finally
            ' Disconnecting here also covers the paths that return early, are cancelled or fail.
            objPRISMA.Desconectar()
        End Try

    End Sub

    Private Sub btnUSUARIO_ALTERAR_Click(sender As Object, e As EventArgs) Handles btnUSUARIO_ALTERAR.Click
        CarregarDadosUsuario()
    End Sub

    Private Sub btnRECEBER_LISTA_USUARIOS_Click(sender As Object, e As EventArgs) Handles btnRECEBER_LISTA_USUARIOS.Click
        ListarUsuarios()
    End Sub

    Private Sub btnUSUARIO_INCLUIR_Click(sender As Object, e As EventArgs) Handles btnUSUARIO_INCLUIR.Click
        ' A table with no columns means the list was never received, so there is nothing to check
        ' duplicates against.
        If dtLISTA_USUARIOS.Columns.Count = 0 Then
            Mensagem("Para continuar o cadastro receba a lista de usuários através do botão ""Receber lista"".", MsgBoxStyle.Exclamation)
            btnRECEBER_LISTA_USUARIOS.Focus()
            Return
        End If

        ' The limit is 8 users; the test is for equality, so it relies on the list never holding
        ' more than 8 rows.
        If dtLISTA_USUARIOS.Rows.Count = 8 Then
            Mensagem("O limite máximo de usuários suportado pelo equipamento foi atingido.", MsgBoxStyle.Exclamation)
            Return
        End If

        LimparDadosUsuario()
        ' Marks the panel as including, so ConsistirDadosUsuario compares against every row with
        ' no exclusion.
        pnlUSUARIOS.Tag = "I"
        pnlUSUARIOS.Visible = True
        txtNOME.Focus()
    End Sub

    Private Sub btnUSUARIO_CANCELAR_Click(sender As Object, e As EventArgs) Handles btnUSUARIO_CANCELAR.Click
        pnlUSUARIOS.Visible = False
    End Sub

    ''' <summary>
    ''' Changing the device credentials marks the form as changed, like the other change handlers
    ''' below.
    ''' </summary>
    Private Sub txtUSUARIO_TextChanged(sender As Object, e As EventArgs) Handles txtUSUARIO.TextChanged
        alterou_dados = True
    End Sub

    Private Sub txtSENHA_USUARIO_TextChanged(sender As Object, e As EventArgs) Handles txtSENHA_USUARIO.TextChanged
        alterou_dados = True
    End Sub

#End Region

    'Eventos

    Private Sub frmCONFIG_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is refused while pnlCOMUNICANDO is visible.
        If pnlCOMUNICANDO.Visible Then e.Cancel = True
    End Sub

    Private Sub frmCONFIG_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Acerta as posições dos paineis e tamanho da tela
        AjustaTela()

        'Encha os combos com os dados que eles precisam
        EncheCombos()

        'Carrega os dados obtidos anteriormente
        CarregaDados()

        ' The Sincronizou event is only subscribed when communication goes through the online
        ' service.
        If modPRINCIPAL.ComunicarPeloServicoOnline Then
            AddHandler ClienteOnline.Sincronizou, AddressOf objPRISMA_Sincronizou
        End If

    End Sub

    Private Sub trkBIO_SENSIBILIDADE_Scroll(sender As System.Object, e As System.EventArgs) Handles trkBIO_SENSIBILIDADE.Scroll
        ' Each bar's label mirrors its value, and any move marks the form as changed.
        lblBIO_SENSIBILIDADE.Text = (trkBIO_SENSIBILIDADE.Value.ToString)
        alterou_dados = True
    End Sub

    Private Sub trkBIO_SEGURANCA_Scroll(sender As System.Object, e As System.EventArgs) Handles trkBIO_SEGURANCA.Scroll
        lblBIO_SEGURANCA.Text = (trkBIO_SEGURANCA.Value.ToString)
        alterou_dados = True
    End Sub

    Private Sub trkBIO_MODO_RAPIDO_Scroll(sender As System.Object, e As System.EventArgs) Handles trkBIO_MODO_RAPIDO.Scroll
        lblBIO_MODO_RAPIDO.Text = (trkBIO_MODO_RAPIDO.Value.ToString)
        alterou_dados = True
    End Sub

    Private Sub trkBIO_QUALIDADE_Scroll(sender As System.Object, e As System.EventArgs) Handles trkBIO_QUALIDADE.Scroll
        lblBIO_QUALIDADE.Text = (trkBIO_QUALIDADE.Value.ToString)
        alterou_dados = True
    End Sub

    Private Sub trkBIO_MIN_QUALIDADE_Scroll(sender As System.Object, e As System.EventArgs) Handles trkBIO_MIN_QUALIDADE.Scroll
        lblBIO_MIN_QUALIDADE.Text = (trkBIO_MIN_QUALIDADE.Value.ToString)
        alterou_dados = True
    End Sub

    Private Sub btnBIO_PADRAO_Click(sender As System.Object, e As System.EventArgs) Handles btnBIO_PADRAO.Click
        ' Setting TrackBar.Value in code does not raise Scroll, so the handlers are called by hand
        ' below to update the labels and set alterou_dados.
        trkBIO_SENSIBILIDADE.Value = 55
        trkBIO_SEGURANCA.Value = 54
        trkBIO_QUALIDADE.Value = 49
        trkBIO_MODO_RAPIDO.Value = 51
        trkBIO_MIN_QUALIDADE.Value = 70

        trkBIO_SENSIBILIDADE_Scroll(sender, e)
        trkBIO_SEGURANCA_Scroll(sender, e)
        trkBIO_QUALIDADE_Scroll(sender, e)
        trkBIO_MODO_RAPIDO_Scroll(sender, e)
        trkBIO_MIN_QUALIDADE_Scroll(sender, e)
    End Sub

    Private Sub btnVERAO_INI_Click(sender As System.Object, e As System.EventArgs) Handles btnVERAO_INI.Click

        ' The single calendar mc serves both dates; its Tag records which field gets the pick, and
        ' it opens on the field's date when that is valid, otherwise on today.
        If IsDate(mskVERAO_INI.Text) Then
            mc.SetDate(mskVERAO_INI.Text)
        Else
            mc.SetDate(Now.Date)
        End If

        mc.Tag = "ini"
        mc.Location = New Point(350, 234)
        mc.BringToFront()
        mc.Visible = True

    End Sub

    Private Sub btnVERAO_FIM_Click(sender As System.Object, e As System.EventArgs) Handles btnVERAO_FIM.Click

        If IsDate(mskVERAO_FIM.Text) Then
            mc.SetDate(mskVERAO_FIM.Text)
        Else
            mc.SetDate(Now.Date)
        End If

        mc.Tag = "fim"
        mc.Location = New Point(350, 261)
        mc.BringToFront()
        mc.Visible = True

    End Sub

    Private Sub mc_DateSelected(sender As Object, e As DateRangeEventArgs) Handles mc.DateSelected

        ' The chosen day is written as day/month/four-digit year; that text change also sets
        ' alterou_dados through the masked boxes' handlers.
        Select Case mc.Tag.ToString
            Case "ini"
                mskVERAO_INI.Text = mc.SelectionStart.ToString("dd/MM/yyyy")

            Case "fim"
                mskVERAO_FIM.Text = mc.SelectionStart.ToString("dd/MM/yyyy")
        End Select

        mc.Visible = False

    End Sub

    Private Sub chkCONEXAO_SEGURA_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkCONEXAO_SEGURA.CheckedChanged
        ' The secure-connection IP can be edited only while the option is checked.
        txtIP_CONEXAO_SEGURA.Enabled = chkCONEXAO_SEGURA.Checked
        alterou_dados = True
    End Sub

    Private Sub chkTECLADO_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkTECLADO.CheckedChanged
        ' Turning the keyboard off also clears and locks the key beep, so a beep can never stay
        ' set without a keyboard.
        If chkTECLADO.Checked Then
            chkBEEP_TECLADO.Enabled = True
        Else
            chkBEEP_TECLADO.Enabled = False
            chkBEEP_TECLADO.Checked = False
        End If
        alterou_dados = True
    End Sub

    Private Sub chkHORARIO_VERAO_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkHORARIO_VERAO.CheckedChanged

        If chkHORARIO_VERAO.Checked Then
            mskVERAO_INI.Enabled = True
            mskVERAO_FIM.Enabled = True
            btnVERAO_INI.Enabled = True
            btnVERAO_FIM.Enabled = True
        Else
            ' Clearing the dates raises their TextChanged handlers, which also mark the form as
            ' changed.
            mskVERAO_INI.Enabled = False
            mskVERAO_INI.Text = ""
            mskVERAO_FIM.Enabled = False
            mskVERAO_FIM.Text = ""
            btnVERAO_INI.Enabled = False
            btnVERAO_FIM.Enabled = False
        End If

        alterou_dados = True

    End Sub

    Private Sub btnCONCLUIR_Click(sender As System.Object, e As System.EventArgs) Handles btnCONCLUIR.Click

        ' SalvaDados and Close run only after the validation passes; answering No to the send
        ' prompt still saves locally and closes.
        If ConsisteDados(False) Then
            If alterou_dados Then
                If Mensagem("Algumas configurações foram alteradas. Deseja enviá-las agora ao equipamento?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                    ' btnENVIAR_Click runs its own validation and worker thread and also saves,
                    ' before SalvaDados is called again below.
                    btnENVIAR_Click(sender, e)
                End If
            End If
            SalvaDados()
            Me.Close()
        End If

    End Sub

    Private Sub btnCANCELAR_Click(sender As System.Object, e As System.EventArgs) Handles btnCANCELAR.Click
        Me.Close()
    End Sub

    Private Sub btnCANCELAR_COMU_Click(sender As System.Object, e As System.EventArgs) Handles btnCANCELAR_COMU.Click
        ' The thread is set to Nothing when each button handler finishes, so this does nothing
        ' when no exchange is running.
        If thrCOMUNICACAO IsNot Nothing AndAlso thrCOMUNICACAO.IsAlive() Then
            ' Abort raises ThreadAbortException on the worker; handlers such as the one in
            ' ExcluirUsuario catch that type to report the cancel.
            thrCOMUNICACAO.Abort()
        End If
    End Sub

    Private Sub btnFECHAR_AVISO_PRIMEIRA_VEZ_Click(sender As System.Object, e As System.EventArgs) Handles btnFECHAR_AVISO_PRIMEIRA_VEZ.Click
        pnlAVISO_PRIMEIRA_VEZ.Visible = False
    End Sub

    Private Sub btnRECEBER_STATUS_Click(sender As System.Object, e As System.EventArgs) Handles btnRECEBER_STATUS.Click

        If ConsisteDados(True) Then

            ' Fields are disabled and the grid is detached before the worker starts; the grid is
            ' reattached to dtSTATUS only after the worker has ended.
            HabilitaCampos(False)
            dgvSTATUS.DataSource = Nothing

            thrCOMUNICACAO = New System.Threading.Thread(AddressOf ReceberStatus)
            thrCOMUNICACAO.Start()
            ' Polling every 50 ms with DoEvents keeps the form painting and lets the cancel button
            ' be clicked, while this handler does not return until the worker ends.
            While thrCOMUNICACAO.IsAlive
                Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            End While

            thrCOMUNICACAO = Nothing

            dgvSTATUS.DataSource = dtSTATUS
            dgvSTATUS.Refresh()

            HabilitaCampos(True)

        End If

    End Sub

    Private Sub btnRECEBER_Click(sender As System.Object, e As System.EventArgs) Handles btnRECEBER.Click

        If ConsisteDados(True) Then
            ' The first-time notice is hidden once a receive is started.
            pnlAVISO_PRIMEIRA_VEZ.Visible = False
            HabilitaCampos(False)

            thrCOMUNICACAO = New Threading.Thread(AddressOf Receber)
            thrCOMUNICACAO.Start()
            While thrCOMUNICACAO.IsAlive
                Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            End While

            thrCOMUNICACAO = Nothing

            HabilitaCampos(True)
            ' The flag is cleared after receiving, so values loaded during the exchange are not
            ' treated as unsent edits.
            alterou_dados = False
        End If

    End Sub

    Private Sub btnENVIAR_Click(sender As System.Object, e As System.EventArgs) Handles btnENVIAR.Click

        If ConsisteDados(False) Then

            HabilitaCampos(False)

            thrCOMUNICACAO = New Threading.Thread(AddressOf Enviar)
            thrCOMUNICACAO.Start()
            While thrCOMUNICACAO.IsAlive
                Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            End While

            thrCOMUNICACAO = Nothing

            HabilitaCampos(True)
            ' After sending, the settings are saved locally and the form counts as unchanged.
            SalvaDados()
            alterou_dados = False
        End If

    End Sub

    Private Sub txtMSG_DISPLAY_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtMSG_DISPLAY.TextChanged
        alterou_dados = True
    End Sub

    Private Sub txtSENHA_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSENHA.TextChanged
        alterou_dados = True
    End Sub

    Private Sub nudVOLUME_ValueChanged(sender As System.Object, e As System.EventArgs) Handles nudVOLUME.ValueChanged
        alterou_dados = True
    End Sub

    Private Sub cboTIPO_CORTE_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboTIPO_CORTE.SelectedIndexChanged
        alterou_dados = True
    End Sub

    Private Sub cboLAYOUT_TECLADO_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboLAYOUT_TECLADO.SelectedIndexChanged
        alterou_dados = True
    End Sub

    Private Sub chkGER_INTELIGENTE_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkGER_INTELIGENTE.CheckedChanged
        alterou_dados = True
    End Sub

    Private Sub chkSTATUS_ON_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSTATUS_ON.CheckedChanged
        alterou_dados = True
    End Sub

    Private Sub chkEVENTOS_ON_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkEVENTOS_ON.CheckedChanged
        alterou_dados = True
    End Sub

    Private Sub txtIP_CONEXAO_SEGURA_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtIP_CONEXAO_SEGURA.TextChanged
        alterou_dados = True
    End Sub

    Private Sub cboVELOCIDADE_SERIAL_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboVELOCIDADE_SERIAL.SelectedIndexChanged
        alterou_dados = True
    End Sub

    Private Sub chkBEEP_TECLADO_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkBEEP_TECLADO.CheckedChanged
        alterou_dados = True
    End Sub

    Private Sub radBIO_EXTERNO_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radBIO_EXTERNO.CheckedChanged
        alterou_dados = True
    End Sub

    Private Sub radBIO_INTERNO_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radBIO_INTERNO.CheckedChanged
        alterou_dados = True
    End Sub

    Private Sub chkBIO_AUTO_ON_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkBIO_AUTO_ON.CheckedChanged
        alterou_dados = True
    End Sub

    Private Sub chkBIO_1N_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkBIO_1N.CheckedChanged
        alterou_dados = True
    End Sub

    Private Sub mskVERAO_INI_TextChanged(sender As System.Object, e As System.EventArgs) Handles mskVERAO_INI.TextChanged
        alterou_dados = True
    End Sub

    Private Sub mskVERAO_FIM_TextChanged(sender As System.Object, e As System.EventArgs) Handles mskVERAO_FIM.TextChanged
        alterou_dados = True
    End Sub

    Private Sub cboTIPO_COMUNICACAO_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboTIPO_COMUNICACAO.SelectedIndexChanged

        Dim TipoComSelect As TipoComunicacao = cboTIPO_COMUNICACAO.SelectedValue

        ' The IP, mask, gateway, DNS, MAC, ICMP and secure-connection controls are shown only for
        ' TCP.
        Dim eRede As Boolean = (TipoComSelect = TipoComunicacao.TCP)

        lblIP.Visible = eRede
        txtIP.Visible = eRede
        lblMASCARA.Visible = eRede
        txtMASCARA.Visible = eRede
        lblGATEWAY.Visible = eRede
        txtGATEWAY.Visible = eRede
        lblDNS.Visible = eRede
        txtDNS.Visible = eRede
        lblMAC.Visible = eRede
        txtMAC.Visible = eRede
        chkDESATIVAR_ICMP.Visible = eRede
        lblSEGURANCA.Visible = eRede
        chkCONEXAO_SEGURA.Visible = eRede
        txtIP_CONEXAO_SEGURA.Visible = eRede

        Select Case TipoComSelect
            Case TipoComunicacao.TCP
                ' For TCP the port sits 80 pixels below the IP field; for serial it moves into the
                ' IP field's place, filling the gap left by the hidden network fields. Other types
                ' leave it where it is.
                lblPORTA.Location = New Point(lblIP.Location.X, lblIP.Location.Y + 80)
                txtPORTA.Location = New Point(txtIP.Location.X, txtIP.Location.Y + 80)

            Case TipoComunicacao.SERIAL
                lblPORTA.Location = lblIP.Location
                txtPORTA.Location = txtIP.Location
        End Select

        ' Wi-Fi applies only to TCP, so any other type unchecks and locks it.
        If TipoComSelect = TipoComunicacao.TCP Then
            chkVIA_WIFI.Enabled = True
        Else
            chkVIA_WIFI.Checked = False
            chkVIA_WIFI.Enabled = False
        End If

    End Sub

End Class

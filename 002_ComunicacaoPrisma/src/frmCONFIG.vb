Imports Galnelia.Com8x
Imports System.Net.NetworkInformation
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCONFIG
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Copied into objPRISMA.DesativarICMP by ConfiguraObjetoPrisma before every connection, and
    ''' written to the .cfg under the key DesativarICMP.
    ''' </summary>
    Friend WithEvents chkDESATIVAR_ICMP As CheckBox
    Friend WithEvents lblSEGURANCA As Label
    ''' <summary>
    ''' Only loaded from and saved to the .cfg (key ComunicacaoViaWiFi); ConfiguraObjetoPrisma does
    ''' not pass it to objPRISMA.
    ''' </summary>
    Friend WithEvents chkVIA_WIFI As CheckBox
    Friend WithEvents lblAUTENTICACAO As Label
    Friend WithEvents lblUSUARIO As Label
    ''' <summary>
    ''' Shown only for the Hexa (AjustaTela); copied into objPRISMA.Usuario before each connection
    ''' and saved under the key Usuario.
    ''' </summary>
    Friend WithEvents txtUSUARIO As Secullum.ControlsNet.secTEXT
    Friend WithEvents lblSENHA_USUARIO As Label
    Friend WithEvents txtSENHA_USUARIO As Secullum.ControlsNet.secTEXT
    ''' <summary>
    ''' AjustaTela removes this page from tcCONFIGS for every model but the Hexa, so its controls
    ''' are then never shown.
    ''' </summary>
    Friend WithEvents tabUSUARIOS As TabPage
    ''' <summary>
    ''' Its Tag tells IncluirAlterarUsuario what to do: "A" (set by CarregarDadosUsuario) means the
    ''' panel edits the grid's current user, and any other value means a new user is being added.
    ''' </summary>
    Friend WithEvents pnlUSUARIOS As Secullum.ControlsNet.secPANEL
    Friend WithEvents chkGERENCIAR_DADOS As CheckBox
    Friend WithEvents btnUSUARIO_CANCELAR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents btnUSUARIO_CONCLUIR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents chkEVENTOS As CheckBox
    Friend WithEvents chkDATA_HORA As CheckBox
    Friend WithEvents chkCONFIGURACOES As CheckBox
    Friend WithEvents chkCOLABORADORES As CheckBox
    Friend WithEvents chkEMPREGADOR As CheckBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtCARTAO_MENU As Secullum.ControlsNet.secTEXT
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtNOME As Secullum.ControlsNet.secTEXT
    Friend WithEvents btnUSUARIO_EXCLUIR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents btnUSUARIO_ALTERAR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents btnUSUARIO_INCLUIR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents btnRECEBER_LISTA_USUARIOS As Secullum.ControlsNet.secBOTAO
    ''' <summary>
    ''' Bound to dtLISTA_USUARIOS by ListarUsuarios; CarregarDadosUsuario reads its cells by the
    ''' table's column names, so renaming a column there breaks the load here.
    ''' </summary>
    Friend WithEvents dgvLISTA_USUARIO As DataGridView
    ''' <summary>
    ''' Besides the CPF being typed, its Tag keeps the CPF the edited user had when loaded, which
    ''' IncluirAlterarUsuario compares with the typed one.
    ''' </summary>
    Friend WithEvents mskCPF As Secullum.ControlsNet.secMASKED
    Friend WithEvents mskSENHA_ACESSO As Secullum.ControlsNet.secMASKED
    ''' <summary>
    ''' Holds Comunicacao8x.TipoRecebimento values as Integer; RetornaConfigs stores the selected
    ''' value, and CarregaDados selects it again from the .cfg.
    ''' </summary>
    Friend WithEvents cboTIPO_RECEBIMENTO As Secullum.ControlsNet.secCOMBOBOX
    Friend WithEvents lblTIPO_RECEBIMENTO As Label
    Friend WithEvents lblULT_ENDERECO_MEMORIA As Label
    ''' <summary>
    ''' Must be empty or digits only, as checked by ConsisteDados; saved under
    ''' UltimoEnderecoMemoria.
    ''' </summary>
    Friend WithEvents txtULT_ENDERECO_MEMORIA As Secullum.ControlsNet.secTEXT
    ''' <summary>
    ''' Index 0 is Cliente and index 1 is Servidor; ConsisteDados and CarregaDados go by the index,
    ''' while ConfiguraObjetoPrisma and RetornaConfigs read the Integer value.
    ''' </summary>
    Friend WithEvents cboMODO_TCP As Secullum.ControlsNet.secCOMBOBOX
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    ''' <summary>
    ''' Checked with IpValido only when cboMODO_TCP is not on index 0, so in client mode any text is
    ''' accepted and saved.
    ''' </summary>
    Friend WithEvents txtIP_SERVIDOR As Secullum.ControlsNet.secTEXT
    Friend WithEvents lnkOBTER_IP As LinkLabel
    Friend WithEvents chkGRAVAR_LOGS As CheckBox

    ''' <summary>
    ''' WithEvents lets any method with a Handles objPRISMA clause receive this object's events.
    ''' Assigning a new instance moves those handlers to it, and setting the field to Nothing
    ''' detaches them, so the field must be assigned before any event is expected.
    ''' </summary>
    Friend WithEvents objPRISMA As Comunicacao8x
    ''' <summary>
    ''' Controls on this form belong to the thread that created them. Any work running on this
    ''' thread must reach them through Invoke or BeginInvoke, or WinForms raises a cross-thread
    ''' InvalidOperationException when debugging.
    ''' </summary>
    Private thrCOMUNICACAO As Thread
    ''' <summary>
    ''' Both DataTable fields start as Nothing. Any code reading them before they are assigned has
    ''' to check for that first.
    ''' </summary>
    Private dtSTATUS As DataTable
    ''' <summary>
    ''' A Boolean field starts as False, so the form begins in the unchanged state until something
    ''' sets it.
    ''' </summary>
    Private alterou_dados As Boolean
    ''' <summary>
    ''' EncheCombos gives it an empty table without columns, and ListarUsuarios replaces it with a
    ''' new table each time the list is received.
    ''' </summary>
    Private dtLISTA_USUARIOS As DataTable

    ''' <summary>
    ''' What the device says of its cut setting (no control shows it); the .cfg keeps it negated,
    ''' see SalvaDados.
    ''' </summary>
    Private nao_tem_configuracao_corte As Boolean

    ''' <summary>
    ''' The two kinds of communication the form shows: the network fields for TCP, none for serial.
    ''' </summary>
    Private Enum TipoComunicacao As Byte
        ''' <summary>
        ''' These values are what cboTIPO_COMUNICACAO holds, as Integer; they are not those of
        ''' Comunicacao8x.TipoComunicacao, which CarregaDados maps to them.
        ''' </summary>
        TCP = 0
        ''' <summary>
        ''' Every Comunicacao8x.TipoComunicacao other than TCPIP and GalneliaWeb is shown as this
        ''' one (see CarregaDados).
        ''' </summary>
        SERIAL = 1
    End Enum

    ''' <summary>
    ''' Adapts the window to the model and the options: title, status label position, version text,
    ''' panel positions, the Hexa-only authentication fields and users tab, and the text file
    ''' option.
    ''' </summary>
    Private Sub AjustaTela()

        ' A model that matches none of these four leaves the designer's title text.
        If ModeloEquipamento = Comunicacao8x.ModeloEquipamento.Primme Then
            lblTITULO.Text = "Primme |"
        ElseIf ModeloEquipamento = Comunicacao8x.ModeloEquipamento.SuperFacil Then
            lblTITULO.Text = "Super Fácil |"
        ElseIf ModeloEquipamento = Comunicacao8x.ModeloEquipamento.PrimmeSuperFacil Then
            lblTITULO.Text = "Primme Super Fácil |"
        ElseIf ModeloEquipamento = Comunicacao8x.ModeloEquipamento.Hexa Then
            lblTITULO.Text = "Hexa |"
        End If

        ' A custom name replaces the model name in the title and also becomes the window caption.
        If NomePersonalizado <> String.Empty Then
            lblTITULO.Text = NomePersonalizado & " |"
            Me.Text = NomePersonalizado
        End If

        ' A title of 23 or more characters leaves no room for the status label.
        If lblTITULO.Text.Length >= 23 Then
            lblSTATUS.Visible = False
            If lblTITULO.Text.EndsWith("|") Then
                ' Removing 2 characters drops the " |" pair. Example: a custom name of 21
                ' characters gives a title of 23 ("name |"), so the status label is hidden and the
                ' title goes back to the bare name, while "Primme Super Fácil |" has 20 characters
                ' and keeps the status.
                lblTITULO.Text = lblTITULO.Text.Substring(0, lblTITULO.Text.Length - 2)
            End If
        End If
        ' The status label is moved to the title's right edge, keeping its own vertical position,
        ' so it follows a title of any width.
        lblSTATUS.Location = New Point(lblTITULO.Location.X + lblTITULO.Width, lblSTATUS.Location.Y)

        ' The designer text is a format string taking the major and minor version as {0} and {1};
        ' once formatted it has no placeholders left.
        lblVERSAO.Text = String.Format(lblVERSAO.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor)

        ' The designer leaves both panels outside the window.
        CentralizaObjeto(pnlCOMUNICANDO, Me)
        CentralizaObjeto(pnlAVISO_PRIMEIRA_VEZ, Me)

        ' Only the Hexa has operator users; the communication user is one of them (name of 16
        ' characters, password of 6 digits).
        Dim ehHexa As Boolean = (ModeloEquipamento = Comunicacao8x.ModeloEquipamento.Hexa)
        lblAUTENTICACAO.Visible = ehHexa
        lblUSUARIO.Visible = ehHexa
        txtUSUARIO.Visible = ehHexa
        lblSENHA_USUARIO.Visible = ehHexa
        txtSENHA_USUARIO.Visible = ehHexa
        ' The designer puts the block past the tab's bottom edge: the tab scrolls to it.
        tabCOMUNICACAO.AutoScroll = ehHexa
        ' Removing the page (instead of hiding it) is how a TabControl hides a tab; its controls
        ' stay on the form and are still read by RetornaConfigs.
        If Not ehHexa Then tcCONFIGS.TabPages.Remove(tabUSUARIOS)

        ' Only hides the option; RetornaConfigs still reads the check box and SalvaDados still
        ' writes its value.
        If SemEnvioArquivo Then
            chkENVIO_ARQ_TEXTO.Visible = False
            lblENVIO_ARQ_TEXTO.Visible = False
        End If

        dgvSTATUS.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

    End Sub

    ''' <summary>
    ''' Column 0 of each combo holds the stored value (what Procura_Item_Combo looks for), column 1
    ''' the caption. The members are set before DataSource, so the SelectedIndexChanged handlers
    ''' never see a DataRowView as SelectedValue.
    ''' </summary>
    Private Sub PreencheCombo(ByVal combo As Secullum.ControlsNet.secCOMBOBOX, ByVal ParamArray itens() As Object)

        ' Expects pairs of (value, caption) with at least one pair; the value column takes the
        ' type of the first value, so every value of one combo must have that type or the Rows.Add
        ' below fails, and an odd count makes itens(i + 1) run past the array.
        Dim dt As New DataTable
        dt.Columns.Add("valor", itens(0).GetType)
        dt.Columns.Add("descricao", GetType(String))

        ' Steps by 2 over the pairs: for ("0", "Total", "1", "Parcial") the rows are ("0",
        ' "Total") and ("1", "Parcial").
        For i As Integer = 0 To itens.Length - 1 Step 2
            dt.Rows.Add(itens(i), itens(i + 1))
        Next

        combo.DisplayMember = "descricao"
        combo.ValueMember = "valor"
        combo.DataSource = dt

    End Sub

    Private Sub EncheCombos()

        ' Integers, so SelectedValue returns an Integer that ConsisteDados compares directly with
        ' TipoComunicacao.TCP.
        PreencheCombo(cboTIPO_COMUNICACAO, CInt(TipoComunicacao.TCP), "TCP-IP", CInt(TipoComunicacao.SERIAL), "Serial")

        ' Index 0 is the mode without a server (cboMODO_TCP_SelectedIndexChanged).
        PreencheCombo(cboMODO_TCP, CInt(Comunicacao8x.ModoTcp.Cliente), "Cliente", CInt(Comunicacao8x.ModoTcp.Servidor), "Servidor")

        PreencheCombo(cboTIPO_RECEBIMENTO, CInt(Comunicacao8x.TipoRecebimento.Inicial), "NSR",
                      CInt(Comunicacao8x.TipoRecebimento.Alternativa), "Alternativa",
                      CInt(Comunicacao8x.TipoRecebimento.Endereco), "Endereço de memória")

        ' String values, so RetornaConfigs stores "0" or "1" in TipoCorte; Procura_Item_Combo gets
        ' the same text back from the device or the .cfg.
        PreencheCombo(cboTIPO_CORTE, "0", "Total", "1", "Parcial")

        PreencheCombo(cboLAYOUT_TECLADO, "0", "ABNT2", "1", "Americano (US)")

        ' Value and caption are the same text, so the stored speed is the string shown.
        PreencheCombo(cboVELOCIDADE_SERIAL, "9600", "9600", "19200", "19200", "38400", "38400", "57600", "57600", "115200", "115200")

        PreencheCombo(cboTIPO_LEITORA, "0", "Código de barras", "1", "Proximidade", "2", "Smart Card")

        ' The order is that of ConverterTipoBiometria(Integer): index 1 to 6 give M, L, B, F, H, G
        ' and index 0 gives D.
        PreencheCombo(cboMODULO_BIOMETRICO, CInt(Comunicacao8x.TipoBiometria.SemBiometria), "Sem biometria",
                      CInt(Comunicacao8x.TipoBiometria.Morpho), "Morpho",
                      CInt(Comunicacao8x.TipoBiometria.LCap), "LCap",
                      CInt(Comunicacao8x.TipoBiometria.Biosec), "Biosec",
                      CInt(Comunicacao8x.TipoBiometria.Futronics), "Futronics",
                      CInt(Comunicacao8x.TipoBiometria.U_are_U_4500), "U.are.U 4500",
                      CInt(Comunicacao8x.TipoBiometria.Suprema), "Suprema")

        ' No columns until the list is received (btnUSUARIO_INCLUIR_Click).
        dtLISTA_USUARIOS = New DataTable

    End Sub

    ''' <summary>
    ''' Loads the connection fields from Configs, then every setting from the .cfg when it can be
    ''' read, or the form's own defaults when it cannot; then fills the device settings, creates
    ''' objPRISMA and resets the change flag. The flag is reset last because each fill above fires
    ''' change handlers.
    ''' </summary>
    Private Sub CarregaDados()

        Dim cfg As New ConfiguracoesEquipamento
        ' ValueType, not Object: VB copies a boxed structure held in an Object when passing it,
        ' and SetValue below must change this one.
        Dim dados As ValueType = New Comunicacao8x.sDadosConfigs
        ' Its summer time dates stay Date.MinValue unless the .cfg enables them, which
        ' PreencheConfigs reads as no summer time.
        Dim dataHora As New Comunicacao8x.sDadosDataHora

        ' Configs provides the number, IP and communication type; SalvaDados writes back the IP
        ' and type from Configs, not from the form.
        txtNUMERO.Text = Configs.Numero
        txtIP.Text = Configs.IP

        If Configs.TipoComu = Comunicacao8x.TipoComunicacao.TCPIP OrElse Configs.TipoComu = Comunicacao8x.TipoComunicacao.GalneliaWeb Then
            cboTIPO_COMUNICACAO.SelectedValue = CInt(TipoComunicacao.TCP)
        Else
            cboTIPO_COMUNICACAO.SelectedValue = CInt(TipoComunicacao.SERIAL)
        End If

        ' On False the Else branch below takes the first-use path; on True every field of cfg is
        ' used.
        If CarregarConfiguracoesEquipamento(cfg) Then

            ' sDadosConfigs has the fields of ConfiguracoesEquipamento, same names and types.
            For Each campo As Reflection.FieldInfo In GetType(ConfiguracoesEquipamento).GetFields()
                ' GetField returns Nothing for a name sDadosConfigs lacks, so any field added to
                ' ConfiguracoesEquipamento without a twin of the same name and type makes this
                ' line throw.
                GetType(Comunicacao8x.sDadosConfigs).GetField(campo.Name).SetValue(dados, campo.GetValue(cfg))
            Next

            If cfg.HabilitaHorarioVerao Then
                ' A date that is not exactly dd/MM/yyyy becomes Date.MinValue here, so it then
                ' shows as no summer time in PreencheConfigs.
                dataHora.VeraoInicio = ConverteData(cfg.HorarioVeraoInicio)
                dataHora.VeraoFim = ConverteData(cfg.HorarioVeraoFim)
            End If

            ' What only this program keeps; the device's own settings go through PreencheConfigs.
            txtPORTA.Text = cfg.PortaTcp
            ' Any value other than Servidor selects index 0 (Cliente); Val of empty or non-numeric
            ' text gives 0.
            cboMODO_TCP.SelectedIndex = If(Val(cfg.ModoTcp) = Comunicacao8x.ModoTcp.Servidor, 1, 0)
            ' After the mode, whose handler clears the server IP and forces the ICMP option.
            txtIP_SERVIDOR.Text = cfg.IpServidor
            chkDESATIVAR_ICMP.Checked = cfg.DesativarIcmp
            chkVIA_WIFI.Checked = cfg.ComunicandoViaWiFi
            txtUSUARIO.Text = cfg.Usuario
            txtSENHA_USUARIO.Text = cfg.SenhaUsuario
            chkGRAVAR_LOGS.Checked = cfg.GravarLogs
            chkENVIO_ARQ_TEXTO.Checked = cfg.SalvarEnvioEmArquivoTexto
            txtULT_NSR.Text = cfg.UltimoNsr
            txtULT_ENDERECO_MEMORIA.Text = cfg.UltimoEnderecoMemoria
            ' TipoRecebimento is only kept by this program, so it comes straight from the .cfg and
            ' is not in PreencheConfigs.
            Procura_Item_Combo(cboTIPO_RECEBIMENTO, cfg.TipoRecebimento)

        Else

            ' No .cfg yet: the designer's values and the biometric defaults are shown.
            pnlAVISO_PRIMEIRA_VEZ.Visible = True
            ' Called with no sender or arguments, so that handler must not use them; it puts the
            ' biometric defaults in the controls before RetornaConfigs reads them back.
            btnBIO_PADRAO_Click(Nothing, Nothing)
            ' On this path the values PreencheConfigs writes back are the ones just read from the
            ' controls, so the form shows the designer values plus the biometric defaults.
            dados = RetornaConfigs()

        End If

        ' The boxed dados is converted back to sDadosConfigs for the ByVal parameter; dataHora has
        ' no summer time on the first-use path.
        PreencheConfigs(dados, dataHora)

        ' Assigned only after the fields are filled; from here on the handlers with Handles
        ' objPRISMA receive this instance's events.
        objPRISMA = CriaObjetoPrisma()

        ' Filling the fields fired their change handlers.
        alterou_dados = False

    End Sub

    ''' <summary>
    ''' Fills the device's settings (not the connection ones); runs on the UI thread.
    ''' </summary>
    Private Sub PreencheConfigs(ByVal c As Comunicacao8x.sDadosConfigs, ByVal h As Comunicacao8x.sDadosDataHora)

        ' Used both on load (CarregaDados) and after a receive (Receber, through Invoke), so it
        ' writes every device setting the form shows, including ones the device leaves at default.
        txtSERIAL_REP.Text = c.Serial
        txtMSG_DISPLAY.Text = c.MensagemDisplay
        txtSENHA.Text = c.SenhaMenu
        ' NumericUpDown.Value throws ArgumentOutOfRangeException for a number outside Minimum to
        ' Maximum, so an out-of-range volume stops the fill here.
        nudVOLUME.Value = c.Volume
        Procura_Item_Combo(cboTIPO_CORTE, c.TipoCorte)
        Procura_Item_Combo(cboLAYOUT_TECLADO, c.LayoutTeclado)
        chkGER_INTELIGENTE.Checked = c.GerenciamentoInteligente
        chkSTATUS_ON.Checked = c.StatusOn
        chkEVENTOS_ON.Checked = c.EventosOn

        txtMASCARA.Text = c.MascaraSubrede
        txtGATEWAY.Text = c.Gateway
        txtDNS.Text = c.Dns
        txtMAC.Text = c.EnderecoMac
        chkCONEXAO_SEGURA.Checked = c.ConexaoSegura
        txtIP_CONEXAO_SEGURA.Text = c.IpConexaoSegura
        Procura_Item_Combo(cboVELOCIDADE_SERIAL, c.VelocidadeComunicacaoSerial)

        Procura_Item_Combo(cboTIPO_LEITORA, c.TipoLeitora)
        ' The combo holds Integers; the module is passed as text to Procura_Item_Combo.
        Procura_Item_Combo(cboMODULO_BIOMETRICO, c.ModuloBiometrico.ToString)
        chkTECLADO.Checked = c.HabilitaTeclado
        ' After the keyboard, whose handler clears the beep.
        chkBEEP_TECLADO.Checked = c.HabilitaBeepTeclado

        ' TrackBar.Value also throws ArgumentOutOfRangeException outside the bar's Minimum to
        ' Maximum, so each biometric value must fit its bar's range.
        trkBIO_SENSIBILIDADE.Value = c.BioSensibilidade
        trkBIO_SEGURANCA.Value = c.BioSeguranca
        trkBIO_QUALIDADE.Value = c.BioQualidade
        trkBIO_MIN_QUALIDADE.Value = c.BioMinimoQualidade
        trkBIO_MODO_RAPIDO.Value = c.BioModoRapido
        ' Setting Value does not raise Scroll, which refreshes the labels.
        trkBIO_SENSIBILIDADE_Scroll(Nothing, Nothing)
        trkBIO_SEGURANCA_Scroll(Nothing, Nothing)
        trkBIO_QUALIDADE_Scroll(Nothing, Nothing)
        trkBIO_MIN_QUALIDADE_Scroll(Nothing, Nothing)
        trkBIO_MODO_RAPIDO_Scroll(Nothing, Nothing)
        ' Both buttons are set, so the pair ends up opposite whatever their order or grouping.
        radBIO_EXTERNO.Checked = c.BioAmbienteExterno
        radBIO_INTERNO.Checked = Not c.BioAmbienteExterno
        chkBIO_AUTO_ON.Checked = c.BioAutoOn
        chkBIO_1N.Checked = c.Bio1N

        ' Summer time is the clock's: no start date means none.
        chkHORARIO_VERAO.Checked = (h.VeraoInicio <> Date.MinValue)
        If chkHORARIO_VERAO.Checked Then
            ' Only filled when enabled; otherwise the masked boxes keep their previous text, and
            ' RetornaConfigs ignores it while the box is unchecked.
            mskVERAO_INI.Text = h.VeraoInicio.ToString("dd/MM/yyyy")
            mskVERAO_FIM.Text = h.VeraoFim.ToString("dd/MM/yyyy")
        End If

        ' The cut type and the display message share one place: a clock without printer, or
        ' without the cut setting, shows the message.
        nao_tem_configuracao_corte = c.NaoTemConfiguracaoCorte
        ' Example: with a printer and the cut setting present, temCorte is True and the cut combo
        ' is shown; if SemImpressora or nao_tem_configuracao_corte is True, the message box and
        ' its label take that place instead.
        Dim temCorte As Boolean = Not (SemImpressora OrElse nao_tem_configuracao_corte)
        lblTipoCorte.Visible = temCorte
        cboTIPO_CORTE.Visible = temCorte
        lblTIPO_CORTE.Visible = Not temCorte
        txtMSG_DISPLAY.Visible = Not temCorte

    End Sub

    ''' <summary>
    ''' Reads every setting from the form; runs on the UI thread.
    ''' </summary>
    Private Function RetornaConfigs() As Comunicacao8x.sDadosConfigs

        ' Starts from a new structure, so every field not set below keeps its default value.
        Dim c As New Comunicacao8x.sDadosConfigs

        c.Serial = txtSERIAL_REP.Text
        c.MensagemDisplay = txtMSG_DISPLAY.Text
        c.SenhaMenu = txtSENHA.Text
        ' The Decimal of the NumericUpDown is converted implicitly to the field's type.
        c.Volume = nudVOLUME.Value
        c.TipoCorte = cboTIPO_CORTE.SelectedValue
        c.LayoutTeclado = cboLAYOUT_TECLADO.SelectedValue
        c.GerenciamentoInteligente = chkGER_INTELIGENTE.Checked
        c.StatusOn = chkSTATUS_ON.Checked
        c.EventosOn = chkEVENTOS_ON.Checked
        ' The last NSR is read from the form here, but PreencheConfigs never writes it; it comes
        ' from the .cfg only.
        c.UltimoNsr = txtULT_NSR.Text

        c.PortaTcp = txtPORTA.Text
        c.MascaraSubrede = txtMASCARA.Text
        c.Gateway = txtGATEWAY.Text
        c.Dns = txtDNS.Text
        c.EnderecoMac = txtMAC.Text
        c.ConexaoSegura = chkCONEXAO_SEGURA.Checked
        c.IpConexaoSegura = txtIP_CONEXAO_SEGURA.Text
        c.VelocidadeComunicacaoSerial = cboVELOCIDADE_SERIAL.SelectedValue

        c.TipoLeitora = cboTIPO_LEITORA.SelectedValue
        ' The combo's Integer value (a Comunicacao8x.TipoBiometria); SalvaDados writes the letter
        ' code from the index instead.
        c.ModuloBiometrico = cboMODULO_BIOMETRICO.SelectedValue
        c.HabilitaTeclado = chkTECLADO.Checked
        c.HabilitaBeepTeclado = chkBEEP_TECLADO.Checked
        c.BioSensibilidade = trkBIO_SENSIBILIDADE.Value
        c.BioSeguranca = trkBIO_SEGURANCA.Value
        c.BioQualidade = trkBIO_QUALIDADE.Value
        c.BioMinimoQualidade = trkBIO_MIN_QUALIDADE.Value
        c.BioModoRapido = trkBIO_MODO_RAPIDO.Value
        c.BioAmbienteExterno = radBIO_EXTERNO.Checked
        c.BioAutoOn = chkBIO_AUTO_ON.Checked
        c.Bio1N = chkBIO_1N.Checked

        c.HabilitaHorarioVerao = chkHORARIO_VERAO.Checked
        ' With summer time off both dates are empty, which ConverteData turns into Date.MinValue
        ' in Enviar, meaning none.
        c.HorarioVeraoInicio = If(chkHORARIO_VERAO.Checked, mskVERAO_INI.Text, "")
        c.HorarioVeraoFim = If(chkHORARIO_VERAO.Checked, mskVERAO_FIM.Text, "")

        c.SalvarEnvioEmArquivoTexto = chkENVIO_ARQ_TEXTO.Checked
        c.DesativarIcmp = chkDESATIVAR_ICMP.Checked
        ' No control edits this flag, so the value last received from the device or the .cfg is
        ' passed on unchanged.
        c.NaoTemConfiguracaoCorte = nao_tem_configuracao_corte
        c.ComunicandoViaWiFi = chkVIA_WIFI.Checked
        c.Usuario = txtUSUARIO.Text
        c.SenhaUsuario = txtSENHA_USUARIO.Text
        c.UltimoEnderecoMemoria = txtULT_ENDERECO_MEMORIA.Text
        c.TipoRecebimento = cboTIPO_RECEBIMENTO.SelectedValue
        ' The Integer value of the combo, which SalvaDados then writes as a number.
        c.ModoTcp = cboMODO_TCP.SelectedValue
        c.IpServidor = txtIP_SERVIDOR.Text
        c.GravarLogs = chkGRAVAR_LOGS.Checked

        Return c

    End Function

    ''' <summary>
    ''' Checks the fields one by one and stops at the first bad one, showing its message, tab and
    ''' control. With soConexao True only the TCP port and server IP are checked, the fields needed
    ''' to connect.
    ''' </summary>
    Private Function ConsisteDados(ByVal soConexao As Boolean) As Boolean

        Dim porta As UShort

        If cboTIPO_COMUNICACAO.SelectedValue = TipoComunicacao.TCP Then
            ' UShort.TryParse accepts 0 to 65535 and the zero test drops 0, so 1 to 65535 pass;
            ' empty text, "abc" or "65536" fail.
            If Not UShort.TryParse(txtPORTA.Text, porta) OrElse porta = 0 Then Return CampoInvalido("Porta TCP-IP", tabCOMUNICACAO, txtPORTA)
            ' Only the server mode (index 1) needs a server IP.
            If cboMODO_TCP.SelectedIndex <> 0 AndAlso Not IpValido(txtIP_SERVIDOR.Text) Then Return CampoInvalido("IP do Servidor", tabCOMUNICACAO, txtIP_SERVIDOR)
        End If

        If soConexao Then Return True

        ' Fields after this line are checked only for a full check (soConexao False).
        If chkCONEXAO_SEGURA.Checked AndAlso Not IpValido(txtIP_CONEXAO_SEGURA.Text) Then Return CampoInvalido("IP da Conexão Segura", tabCOMUNICACAO, txtIP_CONEXAO_SEGURA)
        If Not VazioOuSoNumeros(txtSENHA.Text) Then Return CampoInvalido("Senha do Menu", tabGERAL, txtSENHA)
        If Not VazioOuSoNumeros(txtULT_NSR.Text) Then Return CampoInvalido("Último NSR coletado", tabGERAL, txtULT_NSR)
        If Not VazioOuSoNumeros(txtULT_ENDERECO_MEMORIA.Text) Then Return CampoInvalido("Último Endereço de memória", tabGERAL, txtULT_ENDERECO_MEMORIA)

        If chkHORARIO_VERAO.Checked Then
            ' An unreadable start date gives Date.MinValue and is reported as the start field.
            If ConverteData(mskVERAO_INI.Text) = Date.MinValue Then Return CampoInvalido("Início do Horário de Verão", tabVERAO, mskVERAO_INI)
            ' The end must come after the start.
            If ConverteData(mskVERAO_FIM.Text) <= ConverteData(mskVERAO_INI.Text) Then Return CampoInvalido("Fim do Horário de Verão", tabVERAO, mskVERAO_FIM)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Always returns False, so callers can Return its result directly; the tab is selected before
    ''' Focus because a control on a page that is not shown cannot take focus.
    ''' </summary>
    Private Function CampoInvalido(ByVal campo As String, ByVal aba As TabPage, ByVal controle As Control) As Boolean
        Mensagem(String.Format("Preencha o campo ""{0}"" corretamente.", campo), MsgBoxStyle.Exclamation)
        tcCONFIGS.SelectedTab = aba
        controle.Focus()
        Return False
    End Function

    Private Function IpValido(ByVal ip As String) As Boolean
        Dim endereco As System.Net.IPAddress = Nothing
        Return System.Text.RegularExpressions.Regex.IsMatch(ip, "^\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}$") AndAlso System.Net.IPAddress.TryParse(ip, endereco)
    End Function

    ''' <summary>
    ''' The dates are kept as dd/MM/yyyy; anything else gives Date.MinValue (no date).
    ''' </summary>
    Private Function ConverteData(ByVal texto As String) As Date
        Dim data As Date
        ' InvariantCulture makes "/" a literal slash; on failure TryParseExact leaves data at its
        ' default, Date.MinValue, and an impossible day such as the 31st of February fails the
        ' same way.
        Date.TryParseExact(texto, "dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, data)
        Return data
    End Function

    ''' <summary>
    ''' Writes the whole .cfg, since SalvaValorConfig can only replace keys that are already there.
    ''' </summary>
    Private Sub SalvaDados()

        ' The form is read once, so every key below comes from the same snapshot of the controls.
        Dim c As Comunicacao8x.sDadosConfigs = RetornaConfigs()

        ' False overwrites the file; Encoding.Default is the system's default encoding, so
        ' accented text reads back correctly only when the reader decodes it the same way.
        Using sw As New IO.StreamWriter(RetornaNomeArquivoConfigs(), False, System.Text.Encoding.Default)
            sw.WriteLine("SerialEquipamento=" & c.Serial)
            ' The number comes from txtNUMERO, which sDadosConfigs does not carry.
            sw.WriteLine("NumeroEquipamento=" & txtNUMERO.Text)
            sw.WriteLine("MensagemDisplay=" & c.MensagemDisplay)
            ' The menu password is the only value passed through EncryptData before writing.
            sw.WriteLine("SenhaMenu=" & EncryptData(c.SenhaMenu))
            sw.WriteLine("Volume=" & c.Volume.ToString)
            sw.WriteLine("TipoCorte=" & c.TipoCorte)
            sw.WriteLine("LayoutTeclado=" & c.LayoutTeclado)
            sw.WriteLine("GerenciamentoInteligente=" & c.GerenciamentoInteligente.ToString)
            sw.WriteLine("StatusOn=" & c.StatusOn.ToString)
            sw.WriteLine("EventosOn=" & c.EventosOn.ToString)
            sw.WriteLine("UltimoNSR=" & c.UltimoNsr)
            ' The communication type as Comunicacao8x.TipoComunicacao and the IP of the command line.
            sw.WriteLine("TipoComunicacao=" & CInt(Configs.TipoComu).ToString)
            sw.WriteLine("IPEquipamento=" & Configs.IP)
            sw.WriteLine("PortaTCP=" & c.PortaTcp)
            sw.WriteLine("MascaraSubrede=" & c.MascaraSubrede)
            sw.WriteLine("Gateway=" & c.Gateway)
            sw.WriteLine("Dns=" & c.Dns)
            sw.WriteLine("Mac=" & c.EnderecoMac)
            sw.WriteLine("ConexaoSegura=" & c.ConexaoSegura.ToString)
            sw.WriteLine("IpConexaoSegura=" & c.IpConexaoSegura)
            sw.WriteLine("VelocidadeComunicacaoSerial=" & c.VelocidadeComunicacaoSerial)
            sw.WriteLine("TipoLeitora=" & c.TipoLeitora)
            ' The letter code that CriaObjetoPrisma reads.
            sw.WriteLine("ModuloBiometrico=" & ConverterTipoBiometria(cboMODULO_BIOMETRICO.SelectedIndex))
            sw.WriteLine("HabilitaTeclado=" & c.HabilitaTeclado.ToString)
            sw.WriteLine("HabilitaBeepTeclado=" & c.HabilitaBeepTeclado.ToString)
            sw.WriteLine("BioSensibilidade=" & c.BioSensibilidade.ToString)
            sw.WriteLine("BioSeguranca=" & c.BioSeguranca.ToString)
            sw.WriteLine("BioQualidade=" & c.BioQualidade.ToString)
            sw.WriteLine("BioMinQualidade=" & c.BioMinimoQualidade.ToString)
            sw.WriteLine("BioModoRapido=" & c.BioModoRapido.ToString)
            sw.WriteLine("BioAmbienteExterno=" & c.BioAmbienteExterno.ToString)
            sw.WriteLine("BioAutoOn=" & c.BioAutoOn.ToString)
            sw.WriteLine("Bio1N=" & c.Bio1N.ToString)
            sw.WriteLine("HabilitaHorarioVerao=" & c.HabilitaHorarioVerao.ToString)
            sw.WriteLine("HorarioVeraoInicio=" & c.HorarioVeraoInicio)
            sw.WriteLine("HorarioVeraoFim=" & c.HorarioVeraoFim)
            sw.WriteLine("SalvarEnvioTexto=" & c.SalvarEnvioEmArquivoTexto.ToString)
            sw.WriteLine("DesativarICMP=" & c.DesativarIcmp.ToString)
            ' CarregarConfiguracoesEquipamento reads this key negated.
            sw.WriteLine("NaoTemConfiguracaoCorte=" & (Not c.NaoTemConfiguracaoCorte).ToString)
            sw.WriteLine("ComunicacaoViaWiFi=" & c.ComunicandoViaWiFi.ToString)
            sw.WriteLine("Usuario=" & c.Usuario)
            sw.WriteLine("SenhaUsuario=" & c.SenhaUsuario)
            sw.WriteLine("UltimoEnderecoMemoria=" & c.UltimoEnderecoMemoria)
            sw.WriteLine("TipoRecebimento=" & c.TipoRecebimento)
            ' A number: the other forms convert it with CByte.
            sw.WriteLine("ModoTcp=" & c.ModoTcp)
            sw.WriteLine("IpServidor=" & c.IpServidor)
            sw.WriteLine("GravarLogs=" & c.GravarLogs.ToString)
            sw.Close()
        End Using

    End Sub

    ''' <summary>
    ''' False puts the form in the communicating state: tabs and action buttons off, the cancel
    ''' button of the communication on and the communication panel shown; True undoes it.
    ''' </summary>
    Private Sub HabilitaCampos(ByVal habilitar As Boolean)

        tcCONFIGS.Enabled = habilitar
        btnENVIAR.Enabled = habilitar
        btnRECEBER.Enabled = habilitar
        btnCONCLUIR.Enabled = habilitar
        btnCANCELAR.Enabled = habilitar

        ' The communication's cancel button is the only one enabled while communicating.
        btnCANCELAR_COMU.Enabled = Not habilitar
        ' FormClosing refuses to close while the panel is shown.
        pnlCOMUNICANDO.Visible = Not habilitar

        ' For USB the label shows "Sincronizando" until Sincronizou sets it back.
        If Not habilitar AndAlso Configs.TipoComu = Comunicacao8x.TipoComunicacao.USB Then
            lblCOMUNICANDO.Text = "Sincronizando"
        End If

    End Sub

    ''' <summary>
    ''' The connection settings as the form shows them; runs on the UI thread.
    ''' </summary>
    Private Sub ConfiguraObjetoPrisma()

        ' Called before every connection so that edits made since the last one reach the object.
        objPRISMA.IPRemoto = txtIP.Text
        ' Val reads leading digits, so "3000x" gives 3000 and text with no leading digit gives 0.
        objPRISMA.PortaRemota = Val(txtPORTA.Text)
        objPRISMA.DesativarICMP = chkDESATIVAR_ICMP.Checked
        objPRISMA.Modelo = ModeloEquipamento
        objPRISMA.Usuario = txtUSUARIO.Text
        objPRISMA.SenhaUsuario = txtSENHA_USUARIO.Text

        ' The Integer of the combo, a Comunicacao8x.ModoTcp value.
        objPRISMA.ModoComunicacaoTcp = cboMODO_TCP.SelectedValue
        objPRISMA.IpServidor = txtIP_SERVIDOR.Text

    End Sub

    ''' <summary>
    ''' Runs away from the UI thread: form values are read and written only through Invoke. The
    ''' settings are received, then the date and time, and only when both succeed are they shown on
    ''' the form.
    ''' </summary>
    Private Sub Receber()

        Dim dados As New Comunicacao8x.sDadosConfigs
        Dim dataHora As New Comunicacao8x.sDadosDataHora
        Dim resultadoConectar As Comunicacao8x.ResultadoConectar
        Dim resultado As Comunicacao8x.ResultadoComunicacao
        Dim erroServidor As Boolean

        Try

            ' Invoke waits for the UI thread to run the call, so objPRISMA is configured before
            ' Conectar below.
            Invoke(Sub() ConfiguraObjetoPrisma())

            resultadoConectar = Conectar(objPRISMA, erroServidor)
            ' On a server error the method returns with no message of its own; Finally still
            ' disconnects.
            If erroServidor Then Return

            If resultadoConectar <> Comunicacao8x.ResultadoConectar.Sucesso Then
                Mensagem(RetornaMensagemResultadoConectar(resultadoConectar), MsgBoxStyle.Critical)
                Return
            End If

            If ComunicarPeloServicoOnline Then
                ' A lambda captures the local itself, so a ByRef fill of dados inside it shows in
                ' dados below.
                resultado = ExecutarNoServidor(Function() ServicoOnline.RecebeConfiguracoes(dados), erroServidor)
                ' The date and time are only asked for after the settings succeed; a failure in
                ' either leaves resultado other than Sucesso and the form unchanged.
                If resultado = Comunicacao8x.ResultadoComunicacao.Sucesso Then
                    resultado = ExecutarNoServidor(Function() ServicoOnline.ReceberDataHora(dataHora), erroServidor)
                End If
            Else
                resultado = objPRISMA.RecebeConfiguracoes(dados)
                If resultado = Comunicacao8x.ResultadoComunicacao.Sucesso Then
                    resultado = objPRISMA.RecebeDataEHora(dataHora)
                End If
            End If

            ' ExecutarNoServidor can set erroServidor as well, which again ends the method without
            ' a message here.
            If erroServidor Then Return

            If resultado <> Comunicacao8x.ResultadoComunicacao.Sucesso Then
                Mensagem(RetornaMensagemResultadoComunicacao(resultado), MsgBoxStyle.Critical)
            Else
                ' The fill is marshalled to the UI thread with the received data as arguments, and
                ' only on full success, so a failed receive leaves the form as it was.
                Invoke(New dlgPreencheConfigs(AddressOf PreencheConfigs), dados, dataHora)
                Mensagem("Configurações recebidas com êxito", MsgBoxStyle.Information)
            End If

        Catch ex As ThreadAbortException
            Mensagem("Processo cancelado", MsgBoxStyle.Exclamation)
        Catch ex As Exception
            GravaErro(ex)
            Mensagem("Houve um erro desconhecido durante a comunicação. Consulte o log de erros para maiores detalhes.", MsgBoxStyle.Critical)
        Finally
            ' Finally runs on every path, including the early Returns, so Desconectar is called
            ' even when the connection failed.
            Desconectar(objPRISMA)
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of Receber: reads the form through Invoke, connects, sends the settings and then the
    ''' clock with summer time, and reports the first failure.
    ''' </summary>
    Private Sub Enviar()

        Dim dados As Comunicacao8x.sDadosConfigs
        Dim dataHora As New Comunicacao8x.sDadosDataHora
        Dim resultadoConectar As Comunicacao8x.ResultadoConectar
        Dim resultado As Comunicacao8x.ResultadoComunicacao
        Dim erroServidor As Boolean

        Try

            Invoke(Sub() ConfiguraObjetoPrisma())
            ' Invoke returns Object, converted implicitly back to sDadosConfigs; the controls are
            ' read on the UI thread that owns them.
            dados = Invoke(New dlgRetornaConfigs(AddressOf RetornaConfigs))

            ' The summer time goes with the clock, as in frmENVIAR; no date means none.
            dataHora.DataHora = Now
            dataHora.VeraoInicio = ConverteData(dados.HorarioVeraoInicio)
            dataHora.VeraoFim = ConverteData(dados.HorarioVeraoFim)

            resultadoConectar = Conectar(objPRISMA, erroServidor)
            If erroServidor Then Return

            If resultadoConectar <> Comunicacao8x.ResultadoConectar.Sucesso Then
                Mensagem(RetornaMensagemResultadoConectar(resultadoConectar), MsgBoxStyle.Critical)
                Return
            End If

            If ComunicarPeloServicoOnline Then
                resultado = ExecutarNoServidor(Function() ServicoOnline.EnviaConfiguracoes(dados), erroServidor)
                If resultado = Comunicacao8x.ResultadoComunicacao.Sucesso Then
                    ' The service needs the device number, which the direct call does not take.
                    resultado = ExecutarNoServidor(Function() ServicoOnline.EnviarDataHora(Configs.Numero, dataHora), erroServidor)
                End If
            Else
                resultado = objPRISMA.EnviaConfiguracoes(dados)
                If resultado = Comunicacao8x.ResultadoComunicacao.Sucesso Then
                    resultado = objPRISMA.EnviaDataEHora(dataHora)
                End If
            End If

            If erroServidor Then Return

            If resultado <> Comunicacao8x.ResultadoComunicacao.Sucesso Then
                Mensagem(RetornaMensagemResultadoComunicacao(resultado), MsgBoxStyle.Critical)
            Else
                Mensagem("Configurações enviadas com êxito", MsgBoxStyle.Information)
            End If

        Catch ex As ThreadAbortException
            Mensagem("Processo cancelado", MsgBoxStyle.Exclamation)
        Catch ex As Exception
            GravaErro(ex)
            Mensagem("Houve um erro desconhecido durante a comunicação. Consulte o log de erros para maiores detalhes.", MsgBoxStyle.Critical)
        Finally
            Desconectar(objPRISMA)
        End Try

    End Sub

    ''' <summary>
    ''' Fills dtSTATUS from the "Descrição=Valor" lines of the device; the caller binds the grid.
    ''' </summary>
    Private Sub ReceberStatus()

        ' Starts empty so that a call leaving it unchanged gives an empty status table instead of
        ' an error.
        Dim status As String = ""
        Dim resultadoConectar As Comunicacao8x.ResultadoConectar
        Dim resultado As Comunicacao8x.ResultadoComunicacao
        Dim erroServidor As Boolean

        Try

            Invoke(Sub() ConfiguraObjetoPrisma())

            resultadoConectar = Conectar(objPRISMA, erroServidor)
            If erroServidor Then Return

            If resultadoConectar <> Comunicacao8x.ResultadoConectar.Sucesso Then
                Mensagem(RetornaMensagemResultadoConectar(resultadoConectar), MsgBoxStyle.Critical)
                Return
            End If

            If ComunicarPeloServicoOnline Then
                resultado = ExecutarNoServidor(Function() ServicoOnline.ReceberStatus(Configs.Numero, Comunicacao8x.TipoStatus.Completo, status), erroServidor)
            Else
                resultado = objPRISMA.RecebeStatus(Comunicacao8x.TipoStatus.Completo, status)
            End If

            If erroServidor Then Return

            If resultado <> Comunicacao8x.ResultadoComunicacao.Sucesso Then
                Mensagem(RetornaMensagemResultadoComunicacao(resultado), MsgBoxStyle.Critical)
                Return
            End If

            Dim dt As New DataTable
            dt.Columns.Add("Descrição", GetType(String))
            dt.Columns.Add("Valor", GetType(String))

            ' Splitting on CR and LF separately, with empties removed, handles CRLF, LF and CR
            ' line ends alike.
            For Each linha As String In status.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim p As Integer = linha.IndexOf("="c)
                ' Split at the first "=": "A=B=C" gives description "A" and value "B=C"; lines
                ' without "=" are skipped.
                If p > -1 Then dt.Rows.Add(linha.Substring(0, p), linha.Substring(p + 1))
            Next

            ' Assigned only after a successful receive; on any failure dtSTATUS keeps its previous
            ' table, or Nothing the first time.
            dtSTATUS = dt

        Catch ex As ThreadAbortException
            Mensagem("Processo cancelado", MsgBoxStyle.Exclamation)
        Catch ex As Exception
            GravaErro(ex)
            Mensagem("Houve um erro desconhecido durante a comunicação. Consulte o log de erros para maiores detalhes.", MsgBoxStyle.Critical)
        Finally
            Desconectar(objPRISMA)
        End Try

    End Sub

#Region "Usuários"

    ''' <summary>
    ''' The operator users go straight to the device (the service has no call for them), like
    ''' ExcluirUsuario.
    ''' </summary>
    Private Sub ListarUsuarios()

        Dim lista() As Comunicacao8x.DadosUsuarioHexa = Nothing
        Dim resConectar As Comunicacao8x.ResultadoConectar
        Dim resultado As Comunicacao8x.ResultadoComunicacao

        Try

            ' Unlike Receber, everything here runs on the calling thread without Invoke, and it
            ' sets the grid directly, so it must be called on the UI thread.
            ConfiguraObjetoPrisma()

            ' Connects through objPRISMA directly, not through the Conectar helper, so no
            ' erroServidor path exists here.
            resConectar = objPRISMA.Conectar()
            If resConectar <> Comunicacao8x.ResultadoConectar.Sucesso Then
                Mensagem(RetornaMensagemResultadoConectar(resConectar), MsgBoxStyle.Critical)
                Return
            End If

            resultado = objPRISMA.ReceberListaUsuarios(lista)
            If resultado <> Comunicacao8x.ResultadoComunicacao.Sucesso Then
                Mensagem(RetornaMensagemResultadoComunicacao(resultado), MsgBoxStyle.Critical)
                Return
            End If

            ' The column names are those that ExcluirUsuario and ConsistirDadosUsuario read.
            Dim dt As New DataTable
            ' String columns first and Boolean columns after, in the same order as the values in
            ' Rows.Add below.
            For Each coluna As String In {"Nome", "Cpf", "SenhaAcesso", "CartaoMenu"}
                dt.Columns.Add(coluna, GetType(String))
            Next
            For Each coluna As String In {"Empregador", "Colaboradores", "Configuracoes", "DataHora", "Eventos", "GerenciarDados"}
                dt.Columns.Add(coluna, GetType(Boolean))
            Next

            For Each usuario As Comunicacao8x.DadosUsuarioHexa In lista
                dt.Rows.Add(usuario.Nome, usuario.CPF, usuario.SenhaAcesso, usuario.CartaoMenu, usuario.Empregador,
                            usuario.Colaboradores, usuario.Configuracoes, usuario.DataHora, usuario.Eventos, usuario.GerenciarDados)
            Next

            dtLISTA_USUARIOS = dt
            ' Columns are generated when the table is bound, so they can only be hidden or renamed
            ' after this line.
            dgvLISTA_USUARIO.DataSource = dtLISTA_USUARIOS
            ' The password column is hidden in the grid but stays in the table, where
            ' CarregarDadosUsuario reads it.
            dgvLISTA_USUARIO.Columns("SenhaAcesso").Visible = False
            dgvLISTA_USUARIO.Columns("Cpf").HeaderText = "CPF"
            dgvLISTA_USUARIO.Columns("CartaoMenu").HeaderText = "Cartão Menu"

        Catch ex As Exception
            GravaErro(ex)
            Mensagem("Houve um erro desconhecido durante a comunicação. Consulte o log de erros para maiores detalhes.", MsgBoxStyle.Critical)
        Finally
            ' Disconnects on every path, including a failed connection.
            objPRISMA.Desconectar()
        End Try

    End Sub

    Private Sub CarregarDadosUsuario()

        ' An empty or unselected list leaves the panel closed.
        If dgvLISTA_USUARIO.CurrentRow Is Nothing Then Return

        With dgvLISTA_USUARIO.CurrentRow
            ' Cells are read by the column names set in ListarUsuarios; the Boolean cells below
            ' are converted implicitly to Checked.
            txtNOME.Text = .Cells("Nome").Value.ToString
            mskCPF.Text = .Cells("Cpf").Value.ToString
            mskSENHA_ACESSO.Text = .Cells("SenhaAcesso").Value.ToString
            txtCARTAO_MENU.Text = .Cells("CartaoMenu").Value.ToString
            chkEMPREGADOR.Checked = .Cells("Empregador").Value
            chkCOLABORADORES.Checked = .Cells("Colaboradores").Value
            chkCONFIGURACOES.Checked = .Cells("Configuracoes").Value
            chkDATA_HORA.Checked = .Cells("DataHora").Value
            chkEVENTOS.Checked = .Cells("Eventos").Value
            chkGERENCIAR_DADOS.Checked = .Cells("GerenciarDados").Value

            ' ConsistirDadosUsuario recognises the edited user by these.
            mskCPF.Tag = .Cells("Cpf").Value.ToString
            mskSENHA_ACESSO.Tag = .Cells("SenhaAcesso").Value.ToString
        End With

        ' "A" makes IncluirAlterarUsuario treat the panel as an edit of this user.
        pnlUSUARIOS.Tag = "A"
        pnlUSUARIOS.Visible = True
        txtNOME.Focus()

    End Sub

    ''' <summary>
    ''' Prepares the panel for a new user: empty fields, every permission on, and no previous CPF or
    ''' password in the Tags. It does not set pnlUSUARIOS.Tag; the caller does.
    ''' </summary>
    Private Sub LimparDadosUsuario()

        txtNOME.Text = ""
        mskCPF.Text = ""
        mskCPF.Tag = Nothing
        mskSENHA_ACESSO.Text = ""
        mskSENHA_ACESSO.Tag = Nothing
        txtCARTAO_MENU.Text = ""

        chkEMPREGADOR.Checked = True
        chkCOLABORADORES.Checked = True
        chkCONFIGURACOES.Checked = True
        chkDATA_HORA.Checked = True
        chkEVENTOS.Checked = True
        chkGERENCIAR_DADOS.Checked = True

    End Sub

    Private Sub IncluirAlterarUsuario()

        Dim resConectar As Comunicacao8x.ResultadoConectar
        ' Starts as Sucesso so that, when there is no user to delete, the inclusion below still
        ' runs.
        Dim resultado As Comunicacao8x.ResultadoComunicacao = Comunicacao8x.ResultadoComunicacao.Sucesso
        Dim usuario As New Comunicacao8x.DadosUsuarioHexa

        usuario.Nome = txtNOME.Text
        ' Only the digits are sent, so the mask characters never reach the device.
        usuario.CPF = Somente_Numeros(mskCPF.Text)
        usuario.SenhaAcesso = mskSENHA_ACESSO.Text
        usuario.CartaoMenu = txtCARTAO_MENU.Text
        usuario.Empregador = chkEMPREGADOR.Checked
        usuario.Colaboradores = chkCOLABORADORES.Checked
        usuario.Configuracoes = chkCONFIGURACOES.Checked
        usuario.DataHora = chkDATA_HORA.Checked
        usuario.Eventos = chkEVENTOS.Checked
        usuario.GerenciarDados = chkGERENCIAR_DADOS.Checked

        Try

            ConfiguraObjetoPrisma()

            resConectar = objPRISMA.Conectar()
            If resConectar <> Comunicacao8x.ResultadoConectar.Sucesso Then
                Mensagem(RetornaMensagemResultadoConectar(resConectar), MsgBoxStyle.Critical)
                Return
            End If

            ' An edit with the same CPF is a plain change. Example: editing a user and changing
            ' only the name calls AlterarUsuario; changing the CPF deletes the user under the old
            ' CPF and then includes the new data.
            If pnlUSUARIOS.Tag.ToString = "A" AndAlso usuario.CPF = Somente_Numeros(mskCPF.Tag) Then
                resultado = objPRISMA.AlterarUsuario(usuario)
            Else
                ' The device finds a user by CPF, so a changed CPF replaces the old user.
                If pnlUSUARIOS.Tag.ToString = "A" Then
                    Dim anterior As New Comunicacao8x.DadosUsuarioHexa
                    anterior.CPF = Somente_Numeros(mskCPF.Tag)
                    resultado = objPRISMA.ExcluirUsuario(anterior)
                End If
                ' The inclusion runs only if there was no deletion or the deletion succeeded.
                If resultado = Comunicacao8x.ResultadoComunicacao.Sucesso Then
                    resultado = objPRISMA.IncluirUsuario(usuario)
                End If
            End If

            If resultado <> Comunicacao8x.ResultadoComunicacao.Sucesso Then
                Mensagem(RetornaMensagemResultadoComunicacao(resultado), MsgBoxStyle.Critical)
            Else
                pnlUSUARIOS.Visible = False
                ' ListarUsuarios configures and connects again on its own and disconnects in its
                ' own Finally, before this method's Finally disconnects once more.
                ListarUsuarios()
            End If

        Catch ex As Exception
            GravaErro(ex)
            Mensagem("Houve um erro desconhecido durante a comunicação. Consulte o log de erros para maiores detalhes.", MsgBoxStyle.Critical)
        Finally
            objPRISMA.Desconectar()
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Invoke makes the device thread wait until the label shows "Comunicando", replacing the
    ''' "Sincronizando" that HabilitaCampos puts there for USB.
    ''' </summary>
    Private Sub objPRISMA_Sincronizou() Handles objPRISMA.Sincronizou
        ' Raised on the thread that talks to the device.
        Invoke(Sub() lblCOMUNICANDO.Text = "Comunicando")
    End Sub

End Class

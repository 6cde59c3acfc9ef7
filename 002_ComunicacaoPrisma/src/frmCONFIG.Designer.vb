Partial Class frmCONFIG
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCONFIG))
        Me.lblSTATUS = New System.Windows.Forms.Label()
        Me.lblTITULO = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnCANCELAR = New Galnelia.ControlsNet.secBOTAO()
        Me.btnCONCLUIR = New Galnelia.ControlsNet.secBOTAO()
        Me.tcCONFIGS = New System.Windows.Forms.TabControl()
        Me.tabGERAL = New System.Windows.Forms.TabPage()
        Me.cboTIPO_RECEBIMENTO = New Galnelia.ControlsNet.secCOMBOBOX()
        Me.lblTIPO_RECEBIMENTO = New System.Windows.Forms.Label()
        Me.lblULT_ENDERECO_MEMORIA = New System.Windows.Forms.Label()
        Me.txtULT_ENDERECO_MEMORIA = New Galnelia.ControlsNet.secTEXT()
        Me.lblENVIO_ARQ_TEXTO = New System.Windows.Forms.Label()
        Me.chkENVIO_ARQ_TEXTO = New System.Windows.Forms.CheckBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txtULT_NSR = New Galnelia.ControlsNet.secTEXT()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.lblGERAIS = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lblSerial = New System.Windows.Forms.Label()
        Me.txtSERIAL_REP = New Galnelia.ControlsNet.secTEXT()
        Me.cboLAYOUT_TECLADO = New Galnelia.ControlsNet.secCOMBOBOX()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtSENHA = New Galnelia.ControlsNet.secTEXT()
        Me.chkGER_INTELIGENTE = New System.Windows.Forms.CheckBox()
        Me.chkEVENTOS_ON = New System.Windows.Forms.CheckBox()
        Me.nudVOLUME = New System.Windows.Forms.NumericUpDown()
        Me.lblVOLUME = New System.Windows.Forms.Label()
        Me.cboTIPO_CORTE = New Galnelia.ControlsNet.secCOMBOBOX()
        Me.lblTipoCorte = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkSTATUS_ON = New System.Windows.Forms.CheckBox()
        Me.txtNUMERO = New Galnelia.ControlsNet.secTEXT()
        Me.lblTIPO_CORTE = New System.Windows.Forms.Label()
        Me.txtMSG_DISPLAY = New Galnelia.ControlsNet.secTEXT()
        Me.tabCOMUNICACAO = New System.Windows.Forms.TabPage()
        Me.chkGRAVAR_LOGS = New System.Windows.Forms.CheckBox()
        Me.lnkOBTER_IP = New System.Windows.Forms.LinkLabel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtIP_SERVIDOR = New Galnelia.ControlsNet.secTEXT()
        Me.cboMODO_TCP = New Galnelia.ControlsNet.secCOMBOBOX()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblAUTENTICACAO = New System.Windows.Forms.Label()
        Me.lblUSUARIO = New System.Windows.Forms.Label()
        Me.txtUSUARIO = New Galnelia.ControlsNet.secTEXT()
        Me.lblSENHA_USUARIO = New System.Windows.Forms.Label()
        Me.txtSENHA_USUARIO = New Galnelia.ControlsNet.secTEXT()
        Me.chkVIA_WIFI = New System.Windows.Forms.CheckBox()
        Me.lblSEGURANCA = New System.Windows.Forms.Label()
        Me.chkDESATIVAR_ICMP = New System.Windows.Forms.CheckBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtIP_CONEXAO_SEGURA = New Galnelia.ControlsNet.secTEXT()
        Me.chkCONEXAO_SEGURA = New System.Windows.Forms.CheckBox()
        Me.cboVELOCIDADE_SERIAL = New Galnelia.ControlsNet.secCOMBOBOX()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblMAC = New System.Windows.Forms.Label()
        Me.txtMAC = New Galnelia.ControlsNet.secTEXT()
        Me.lblPORTA = New System.Windows.Forms.Label()
        Me.txtPORTA = New Galnelia.ControlsNet.secTEXT()
        Me.lblDNS = New System.Windows.Forms.Label()
        Me.lblGATEWAY = New System.Windows.Forms.Label()
        Me.lblMASCARA = New System.Windows.Forms.Label()
        Me.lblIP = New System.Windows.Forms.Label()
        Me.txtDNS = New Galnelia.ControlsNet.secTEXT()
        Me.txtGATEWAY = New Galnelia.ControlsNet.secTEXT()
        Me.txtMASCARA = New Galnelia.ControlsNet.secTEXT()
        Me.txtIP = New Galnelia.ControlsNet.secTEXT()
        Me.cboTIPO_COMUNICACAO = New Galnelia.ControlsNet.secCOMBOBOX()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tabPERIFERICOS = New System.Windows.Forms.TabPage()
        Me.cboMODULO_BIOMETRICO = New Galnelia.ControlsNet.secCOMBOBOX()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.chkBEEP_TECLADO = New System.Windows.Forms.CheckBox()
        Me.chkTECLADO = New System.Windows.Forms.CheckBox()
        Me.cboTIPO_LEITORA = New Galnelia.ControlsNet.secCOMBOBOX()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.tabBIOMETRIA = New System.Windows.Forms.TabPage()
        Me.btnBIO_PADRAO = New Galnelia.ControlsNet.secBOTAO()
        Me.lblBIO_MODO_RAPIDO = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.trkBIO_MODO_RAPIDO = New System.Windows.Forms.TrackBar()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.radBIO_INTERNO = New System.Windows.Forms.RadioButton()
        Me.radBIO_EXTERNO = New System.Windows.Forms.RadioButton()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.chkBIO_1N = New System.Windows.Forms.CheckBox()
        Me.chkBIO_AUTO_ON = New System.Windows.Forms.CheckBox()
        Me.lblBIO_MIN_QUALIDADE = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.trkBIO_MIN_QUALIDADE = New System.Windows.Forms.TrackBar()
        Me.lblBIO_QUALIDADE = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.trkBIO_QUALIDADE = New System.Windows.Forms.TrackBar()
        Me.lblBIO_SEGURANCA = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.trkBIO_SEGURANCA = New System.Windows.Forms.TrackBar()
        Me.lblBIO_SENSIBILIDADE = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.trkBIO_SENSIBILIDADE = New System.Windows.Forms.TrackBar()
        Me.tabVERAO = New System.Windows.Forms.TabPage()
        Me.chkHORARIO_VERAO = New System.Windows.Forms.CheckBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.btnVERAO_FIM = New Galnelia.ControlsNet.secFLATBOTAO()
        Me.mskVERAO_FIM = New Galnelia.ControlsNet.secMASKED()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.btnVERAO_INI = New Galnelia.ControlsNet.secFLATBOTAO()
        Me.mskVERAO_INI = New Galnelia.ControlsNet.secMASKED()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.tabSTATUS = New System.Windows.Forms.TabPage()
        Me.btnRECEBER_STATUS = New Galnelia.ControlsNet.secBOTAO()
        Me.dgvSTATUS = New System.Windows.Forms.DataGridView()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.tabUSUARIOS = New System.Windows.Forms.TabPage()
        Me.pnlUSUARIOS = New Galnelia.ControlsNet.secPANEL()
        Me.mskSENHA_ACESSO = New Galnelia.ControlsNet.secMASKED()
        Me.mskCPF = New Galnelia.ControlsNet.secMASKED()
        Me.chkGERENCIAR_DADOS = New System.Windows.Forms.CheckBox()
        Me.btnUSUARIO_CANCELAR = New Galnelia.ControlsNet.secBOTAO()
        Me.btnUSUARIO_CONCLUIR = New Galnelia.ControlsNet.secBOTAO()
        Me.chkEVENTOS = New System.Windows.Forms.CheckBox()
        Me.chkDATA_HORA = New System.Windows.Forms.CheckBox()
        Me.chkCONFIGURACOES = New System.Windows.Forms.CheckBox()
        Me.chkCOLABORADORES = New System.Windows.Forms.CheckBox()
        Me.chkEMPREGADOR = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtCARTAO_MENU = New Galnelia.ControlsNet.secTEXT()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtNOME = New Galnelia.ControlsNet.secTEXT()
        Me.btnUSUARIO_EXCLUIR = New Galnelia.ControlsNet.secBOTAO()
        Me.btnUSUARIO_ALTERAR = New Galnelia.ControlsNet.secBOTAO()
        Me.btnUSUARIO_INCLUIR = New Galnelia.ControlsNet.secBOTAO()
        Me.btnRECEBER_LISTA_USUARIOS = New Galnelia.ControlsNet.secBOTAO()
        Me.dgvLISTA_USUARIO = New System.Windows.Forms.DataGridView()
        Me.mc = New System.Windows.Forms.MonthCalendar()
        Me.btnENVIAR = New Galnelia.ControlsNet.secFLATBOTAO()
        Me.btnRECEBER = New Galnelia.ControlsNet.secFLATBOTAO()
        Me.pnlCOMUNICANDO = New Galnelia.ControlsNet.secPANEL()
        Me.btnCANCELAR_COMU = New Galnelia.ControlsNet.secBOTAO()
        Me.prbCOMUNICANDO = New System.Windows.Forms.ProgressBar()
        Me.lblCOMUNICANDO = New System.Windows.Forms.Label()
        Me.pnlAVISO_PRIMEIRA_VEZ = New Galnelia.ControlsNet.secPANEL()
        Me.btnFECHAR_AVISO_PRIMEIRA_VEZ = New Galnelia.ControlsNet.secBOTAO()
        Me.SecPANEL1 = New Galnelia.ControlsNet.secPANEL()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lblVERSAO = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tcCONFIGS.SuspendLayout()
        Me.tabGERAL.SuspendLayout()
        CType(Me.nudVOLUME, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCOMUNICACAO.SuspendLayout()
        Me.tabPERIFERICOS.SuspendLayout()
        Me.tabBIOMETRIA.SuspendLayout()
        CType(Me.trkBIO_MODO_RAPIDO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkBIO_MIN_QUALIDADE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkBIO_QUALIDADE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkBIO_SEGURANCA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkBIO_SENSIBILIDADE, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabVERAO.SuspendLayout()
        Me.tabSTATUS.SuspendLayout()
        CType(Me.dgvSTATUS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabUSUARIOS.SuspendLayout()
        Me.pnlUSUARIOS.SuspendLayout()
        CType(Me.dgvLISTA_USUARIO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCOMUNICANDO.SuspendLayout()
        Me.pnlAVISO_PRIMEIRA_VEZ.SuspendLayout()
        Me.SecPANEL1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblSTATUS
        '
        Me.lblSTATUS.AutoSize = True
        Me.lblSTATUS.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSTATUS.Location = New System.Drawing.Point(134, 30)
        Me.lblSTATUS.Name = "lblSTATUS"
        Me.lblSTATUS.Size = New System.Drawing.Size(89, 13)
        Me.lblSTATUS.TabIndex = 37
        Me.lblSTATUS.Text = "Configurações"
        '
        'lblTITULO
        '
        Me.lblTITULO.AutoSize = True
        Me.lblTITULO.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTITULO.Location = New System.Drawing.Point(50, 26)
        Me.lblTITULO.Name = "lblTITULO"
        Me.lblTITULO.Size = New System.Drawing.Size(78, 18)
        Me.lblTITULO.TabIndex = 36
        Me.lblTITULO.Text = "Prisma |"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = My.Resources.Resources.iEQUIPS
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 35
        Me.PictureBox1.TabStop = False
        '
        'btnCANCELAR
        '
        Me.btnCANCELAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCANCELAR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCANCELAR.Location = New System.Drawing.Point(102, 544)
        Me.btnCANCELAR.Name = "btnCANCELAR"
        Me.btnCANCELAR.Size = New System.Drawing.Size(84, 20)
        Me.btnCANCELAR.TabIndex = 39
        Me.btnCANCELAR.Text = "Cancelar"
        Me.btnCANCELAR.UseVisualStyleBackColor = True
        '
        'btnCONCLUIR
        '
        Me.btnCONCLUIR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCONCLUIR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCONCLUIR.Location = New System.Drawing.Point(12, 544)
        Me.btnCONCLUIR.Name = "btnCONCLUIR"
        Me.btnCONCLUIR.Size = New System.Drawing.Size(84, 20)
        Me.btnCONCLUIR.TabIndex = 38
        Me.btnCONCLUIR.Text = "Concluir"
        Me.btnCONCLUIR.UseVisualStyleBackColor = True
        '
        'tcCONFIGS
        '
        Me.tcCONFIGS.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcCONFIGS.Controls.Add(Me.tabGERAL)
        Me.tcCONFIGS.Controls.Add(Me.tabCOMUNICACAO)
        Me.tcCONFIGS.Controls.Add(Me.tabPERIFERICOS)
        Me.tcCONFIGS.Controls.Add(Me.tabBIOMETRIA)
        Me.tcCONFIGS.Controls.Add(Me.tabVERAO)
        Me.tcCONFIGS.Controls.Add(Me.tabSTATUS)
        Me.tcCONFIGS.Controls.Add(Me.tabUSUARIOS)
        Me.tcCONFIGS.Location = New System.Drawing.Point(12, 59)
        Me.tcCONFIGS.Name = "tcCONFIGS"
        Me.tcCONFIGS.SelectedIndex = 0
        Me.tcCONFIGS.Size = New System.Drawing.Size(615, 479)
        Me.tcCONFIGS.TabIndex = 0
        '
        'tabGERAL
        '
        Me.tabGERAL.BackColor = System.Drawing.Color.White
        Me.tabGERAL.Controls.Add(Me.cboTIPO_RECEBIMENTO)
        Me.tabGERAL.Controls.Add(Me.lblTIPO_RECEBIMENTO)
        Me.tabGERAL.Controls.Add(Me.lblULT_ENDERECO_MEMORIA)
        Me.tabGERAL.Controls.Add(Me.txtULT_ENDERECO_MEMORIA)
        Me.tabGERAL.Controls.Add(Me.lblENVIO_ARQ_TEXTO)
        Me.tabGERAL.Controls.Add(Me.chkENVIO_ARQ_TEXTO)
        Me.tabGERAL.Controls.Add(Me.Label35)
        Me.tabGERAL.Controls.Add(Me.txtULT_NSR)
        Me.tabGERAL.Controls.Add(Me.Label34)
        Me.tabGERAL.Controls.Add(Me.lblGERAIS)
        Me.tabGERAL.Controls.Add(Me.Label18)
        Me.tabGERAL.Controls.Add(Me.lblSerial)
        Me.tabGERAL.Controls.Add(Me.txtSERIAL_REP)
        Me.tabGERAL.Controls.Add(Me.cboLAYOUT_TECLADO)
        Me.tabGERAL.Controls.Add(Me.Label13)
        Me.tabGERAL.Controls.Add(Me.Label12)
        Me.tabGERAL.Controls.Add(Me.txtSENHA)
        Me.tabGERAL.Controls.Add(Me.chkGER_INTELIGENTE)
        Me.tabGERAL.Controls.Add(Me.chkEVENTOS_ON)
        Me.tabGERAL.Controls.Add(Me.nudVOLUME)
        Me.tabGERAL.Controls.Add(Me.lblVOLUME)
        Me.tabGERAL.Controls.Add(Me.cboTIPO_CORTE)
        Me.tabGERAL.Controls.Add(Me.lblTipoCorte)
        Me.tabGERAL.Controls.Add(Me.Label8)
        Me.tabGERAL.Controls.Add(Me.chkSTATUS_ON)
        Me.tabGERAL.Controls.Add(Me.txtNUMERO)
        Me.tabGERAL.Controls.Add(Me.lblTIPO_CORTE)
        Me.tabGERAL.Controls.Add(Me.txtMSG_DISPLAY)
        Me.tabGERAL.Location = New System.Drawing.Point(4, 22)
        Me.tabGERAL.Name = "tabGERAL"
        Me.tabGERAL.Padding = New System.Windows.Forms.Padding(3)
        Me.tabGERAL.Size = New System.Drawing.Size(607, 453)
        Me.tabGERAL.TabIndex = 1
        Me.tabGERAL.Text = "Geral"
        '
        'cboTIPO_RECEBIMENTO
        '
        Me.cboTIPO_RECEBIMENTO.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTIPO_RECEBIMENTO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cboTIPO_RECEBIMENTO.FormattingEnabled = True
        Me.cboTIPO_RECEBIMENTO.Location = New System.Drawing.Point(260, 406)
        Me.cboTIPO_RECEBIMENTO.Name = "cboTIPO_RECEBIMENTO"
        Me.cboTIPO_RECEBIMENTO.Size = New System.Drawing.Size(227, 21)
        Me.cboTIPO_RECEBIMENTO.TabIndex = 35
        Me.cboTIPO_RECEBIMENTO.Visible = False
        '
        'lblTIPO_RECEBIMENTO
        '
        Me.lblTIPO_RECEBIMENTO.AutoSize = True
        Me.lblTIPO_RECEBIMENTO.Location = New System.Drawing.Point(35, 414)
        Me.lblTIPO_RECEBIMENTO.Name = "lblTIPO_RECEBIMENTO"
        Me.lblTIPO_RECEBIMENTO.Size = New System.Drawing.Size(129, 13)
        Me.lblTIPO_RECEBIMENTO.TabIndex = 36
        Me.lblTIPO_RECEBIMENTO.Text = "Filtro usado na coleta"
        Me.lblTIPO_RECEBIMENTO.Visible = False
        '
        'lblULT_ENDERECO_MEMORIA
        '
        Me.lblULT_ENDERECO_MEMORIA.AutoSize = True
        Me.lblULT_ENDERECO_MEMORIA.Location = New System.Drawing.Point(35, 387)
        Me.lblULT_ENDERECO_MEMORIA.Name = "lblULT_ENDERECO_MEMORIA"
        Me.lblULT_ENDERECO_MEMORIA.Size = New System.Drawing.Size(173, 13)
        Me.lblULT_ENDERECO_MEMORIA.TabIndex = 34
        Me.lblULT_ENDERECO_MEMORIA.Text = "Último Endereço de memória"
        Me.lblULT_ENDERECO_MEMORIA.Visible = False
        '
        'txtULT_ENDERECO_MEMORIA
        '
        Me.txtULT_ENDERECO_MEMORIA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtULT_ENDERECO_MEMORIA.Location = New System.Drawing.Point(261, 379)
        Me.txtULT_ENDERECO_MEMORIA.MaxLength = 9
        Me.txtULT_ENDERECO_MEMORIA.Name = "txtULT_ENDERECO_MEMORIA"
        Me.txtULT_ENDERECO_MEMORIA.Size = New System.Drawing.Size(137, 21)
        Me.txtULT_ENDERECO_MEMORIA.TabIndex = 33
        Me.txtULT_ENDERECO_MEMORIA.Visible = False
        '
        'lblENVIO_ARQ_TEXTO
        '
        Me.lblENVIO_ARQ_TEXTO.AutoSize = True
        Me.lblENVIO_ARQ_TEXTO.Location = New System.Drawing.Point(277, 296)
        Me.lblENVIO_ARQ_TEXTO.Name = "lblENVIO_ARQ_TEXTO"
        Me.lblENVIO_ARQ_TEXTO.Size = New System.Drawing.Size(303, 13)
        Me.lblENVIO_ARQ_TEXTO.TabIndex = 32
        Me.lblENVIO_ARQ_TEXTO.Text = "Usado para enviar arquivos via USB ou WebService"
        '
        'chkENVIO_ARQ_TEXTO
        '
        Me.chkENVIO_ARQ_TEXTO.AutoSize = True
        Me.chkENVIO_ARQ_TEXTO.Location = New System.Drawing.Point(261, 276)
        Me.chkENVIO_ARQ_TEXTO.Name = "chkENVIO_ARQ_TEXTO"
        Me.chkENVIO_ARQ_TEXTO.Size = New System.Drawing.Size(268, 17)
        Me.chkENVIO_ARQ_TEXTO.TabIndex = 8
        Me.chkENVIO_ARQ_TEXTO.TabStop = False
        Me.chkENVIO_ARQ_TEXTO.Text = "Salvar envio de dados em arquivos textos"
        Me.chkENVIO_ARQ_TEXTO.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(34, 360)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(123, 13)
        Me.Label35.TabIndex = 31
        Me.Label35.Text = "Último NSR coletado"
        '
        'txtULT_NSR
        '
        Me.txtULT_NSR.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtULT_NSR.Location = New System.Drawing.Point(261, 352)
        Me.txtULT_NSR.MaxLength = 9
        Me.txtULT_NSR.Name = "txtULT_NSR"
        Me.txtULT_NSR.Size = New System.Drawing.Size(137, 21)
        Me.txtULT_NSR.TabIndex = 9
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(21, 329)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(98, 13)
        Me.Label34.TabIndex = 29
        Me.Label34.Text = "Coleta do AFD"
        '
        'lblGERAIS
        '
        Me.lblGERAIS.AutoSize = True
        Me.lblGERAIS.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGERAIS.Location = New System.Drawing.Point(22, 121)
        Me.lblGERAIS.Name = "lblGERAIS"
        Me.lblGERAIS.Size = New System.Drawing.Size(49, 13)
        Me.lblGERAIS.TabIndex = 28
        Me.lblGERAIS.Text = "Gerais"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(22, 27)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(90, 13)
        Me.Label18.TabIndex = 27
        Me.Label18.Text = "Informações"
        '
        'lblSerial
        '
        Me.lblSerial.AutoSize = True
        Me.lblSerial.Location = New System.Drawing.Point(35, 82)
        Me.lblSerial.Name = "lblSerial"
        Me.lblSerial.Size = New System.Drawing.Size(133, 13)
        Me.lblSerial.TabIndex = 26
        Me.lblSerial.Text = "Número Serial do REP"
        '
        'txtSERIAL_REP
        '
        Me.txtSERIAL_REP.Enabled = False
        Me.txtSERIAL_REP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtSERIAL_REP.Location = New System.Drawing.Point(262, 74)
        Me.txtSERIAL_REP.MaxLength = 17
        Me.txtSERIAL_REP.Name = "txtSERIAL_REP"
        Me.txtSERIAL_REP.Size = New System.Drawing.Size(182, 21)
        Me.txtSERIAL_REP.TabIndex = 1
        '
        'cboLAYOUT_TECLADO
        '
        Me.cboLAYOUT_TECLADO.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLAYOUT_TECLADO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cboLAYOUT_TECLADO.FormattingEnabled = True
        Me.cboLAYOUT_TECLADO.Location = New System.Drawing.Point(261, 226)
        Me.cboLAYOUT_TECLADO.Name = "cboLAYOUT_TECLADO"
        Me.cboLAYOUT_TECLADO.Size = New System.Drawing.Size(138, 21)
        Me.cboLAYOUT_TECLADO.TabIndex = 6
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(34, 234)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(138, 13)
        Me.Label13.TabIndex = 23
        Me.Label13.Text = "Layout do Teclado USB"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(34, 153)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(95, 13)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "Senha do Menu"
        '
        'txtSENHA
        '
        Me.txtSENHA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtSENHA.Location = New System.Drawing.Point(261, 145)
        Me.txtSENHA.MaxLength = 9
        Me.txtSENHA.Name = "txtSENHA"
        Me.txtSENHA.Size = New System.Drawing.Size(138, 21)
        Me.txtSENHA.TabIndex = 3
        Me.txtSENHA.UseSystemPasswordChar = True
        '
        'chkGER_INTELIGENTE
        '
        Me.chkGER_INTELIGENTE.AutoSize = True
        Me.chkGER_INTELIGENTE.Location = New System.Drawing.Point(455, 207)
        Me.chkGER_INTELIGENTE.Name = "chkGER_INTELIGENTE"
        Me.chkGER_INTELIGENTE.Size = New System.Drawing.Size(225, 17)
        Me.chkGER_INTELIGENTE.TabIndex = 7
        Me.chkGER_INTELIGENTE.TabStop = False
        Me.chkGER_INTELIGENTE.Text = "Habilitar gerenciamento inteligente"
        Me.chkGER_INTELIGENTE.UseVisualStyleBackColor = True
        Me.chkGER_INTELIGENTE.Visible = False
        '
        'chkEVENTOS_ON
        '
        Me.chkEVENTOS_ON.AutoSize = True
        Me.chkEVENTOS_ON.Location = New System.Drawing.Point(261, 253)
        Me.chkEVENTOS_ON.Name = "chkEVENTOS_ON"
        Me.chkEVENTOS_ON.Size = New System.Drawing.Size(163, 17)
        Me.chkEVENTOS_ON.TabIndex = 7
        Me.chkEVENTOS_ON.TabStop = False
        Me.chkEVENTOS_ON.Text = "Reportar eventos online"
        Me.chkEVENTOS_ON.UseVisualStyleBackColor = True
        '
        'nudVOLUME
        '
        Me.nudVOLUME.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.nudVOLUME.Location = New System.Drawing.Point(261, 172)
        Me.nudVOLUME.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.nudVOLUME.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudVOLUME.Name = "nudVOLUME"
        Me.nudVOLUME.Size = New System.Drawing.Size(42, 21)
        Me.nudVOLUME.TabIndex = 4
        Me.nudVOLUME.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'lblVOLUME
        '
        Me.lblVOLUME.AutoSize = True
        Me.lblVOLUME.Location = New System.Drawing.Point(34, 179)
        Me.lblVOLUME.Name = "lblVOLUME"
        Me.lblVOLUME.Size = New System.Drawing.Size(49, 13)
        Me.lblVOLUME.TabIndex = 13
        Me.lblVOLUME.Text = "Volume"
        '
        'cboTIPO_CORTE
        '
        Me.cboTIPO_CORTE.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTIPO_CORTE.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cboTIPO_CORTE.FormattingEnabled = True
        Me.cboTIPO_CORTE.Location = New System.Drawing.Point(261, 199)
        Me.cboTIPO_CORTE.Name = "cboTIPO_CORTE"
        Me.cboTIPO_CORTE.Size = New System.Drawing.Size(138, 21)
        Me.cboTIPO_CORTE.TabIndex = 5
        '
        'lblTipoCorte
        '
        Me.lblTipoCorte.AutoSize = True
        Me.lblTipoCorte.Location = New System.Drawing.Point(34, 207)
        Me.lblTipoCorte.Name = "lblTipoCorte"
        Me.lblTipoCorte.Size = New System.Drawing.Size(85, 13)
        Me.lblTipoCorte.TabIndex = 11
        Me.lblTipoCorte.Text = "Tipo de Corte"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(35, 55)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(148, 13)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Número do Equipamento"
        '
        'chkSTATUS_ON
        '
        Me.chkSTATUS_ON.AutoSize = True
        Me.chkSTATUS_ON.Location = New System.Drawing.Point(455, 188)
        Me.chkSTATUS_ON.Name = "chkSTATUS_ON"
        Me.chkSTATUS_ON.Size = New System.Drawing.Size(230, 17)
        Me.chkSTATUS_ON.TabIndex = 9
        Me.chkSTATUS_ON.TabStop = False
        Me.chkSTATUS_ON.Text = "Enviar informações de status online"
        Me.chkSTATUS_ON.UseVisualStyleBackColor = True
        Me.chkSTATUS_ON.Visible = False
        '
        'txtNUMERO
        '
        Me.txtNUMERO.Enabled = False
        Me.txtNUMERO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtNUMERO.Location = New System.Drawing.Point(262, 47)
        Me.txtNUMERO.MaxLength = 3
        Me.txtNUMERO.Name = "txtNUMERO"
        Me.txtNUMERO.Size = New System.Drawing.Size(61, 21)
        Me.txtNUMERO.TabIndex = 0
        Me.txtNUMERO.Text = "1"
        '
        'lblTIPO_CORTE
        '
        Me.lblTIPO_CORTE.AutoSize = True
        Me.lblTIPO_CORTE.Location = New System.Drawing.Point(33, 207)
        Me.lblTIPO_CORTE.Name = "lblTIPO_CORTE"
        Me.lblTIPO_CORTE.Size = New System.Drawing.Size(132, 13)
        Me.lblTIPO_CORTE.TabIndex = 17
        Me.lblTIPO_CORTE.Text = "Mensagem do Display"
        '
        'txtMSG_DISPLAY
        '
        Me.txtMSG_DISPLAY.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtMSG_DISPLAY.Location = New System.Drawing.Point(261, 199)
        Me.txtMSG_DISPLAY.MaxLength = 40
        Me.txtMSG_DISPLAY.Name = "txtMSG_DISPLAY"
        Me.txtMSG_DISPLAY.Size = New System.Drawing.Size(183, 21)
        Me.txtMSG_DISPLAY.TabIndex = 5
        Me.txtMSG_DISPLAY.Text = " -=  PRISMA =- "
        '
        'tabCOMUNICACAO
        '
        Me.tabCOMUNICACAO.BackColor = System.Drawing.Color.White
        Me.tabCOMUNICACAO.Controls.Add(Me.chkGRAVAR_LOGS)
        Me.tabCOMUNICACAO.Controls.Add(Me.lnkOBTER_IP)
        Me.tabCOMUNICACAO.Controls.Add(Me.Label10)
        Me.tabCOMUNICACAO.Controls.Add(Me.txtIP_SERVIDOR)
        Me.tabCOMUNICACAO.Controls.Add(Me.cboMODO_TCP)
        Me.tabCOMUNICACAO.Controls.Add(Me.Label9)
        Me.tabCOMUNICACAO.Controls.Add(Me.lblAUTENTICACAO)
        Me.tabCOMUNICACAO.Controls.Add(Me.lblUSUARIO)
        Me.tabCOMUNICACAO.Controls.Add(Me.txtUSUARIO)
        Me.tabCOMUNICACAO.Controls.Add(Me.lblSENHA_USUARIO)
        Me.tabCOMUNICACAO.Controls.Add(Me.txtSENHA_USUARIO)
        Me.tabCOMUNICACAO.Controls.Add(Me.chkVIA_WIFI)
        Me.tabCOMUNICACAO.Controls.Add(Me.lblSEGURANCA)
        Me.tabCOMUNICACAO.Controls.Add(Me.chkDESATIVAR_ICMP)
        Me.tabCOMUNICACAO.Controls.Add(Me.Label29)
        Me.tabCOMUNICACAO.Controls.Add(Me.txtIP_CONEXAO_SEGURA)
        Me.tabCOMUNICACAO.Controls.Add(Me.chkCONEXAO_SEGURA)
        Me.tabCOMUNICACAO.Controls.Add(Me.cboVELOCIDADE_SERIAL)
        Me.tabCOMUNICACAO.Controls.Add(Me.Label16)
        Me.tabCOMUNICACAO.Controls.Add(Me.lblMAC)
        Me.tabCOMUNICACAO.Controls.Add(Me.txtMAC)
        Me.tabCOMUNICACAO.Controls.Add(Me.lblPORTA)
        Me.tabCOMUNICACAO.Controls.Add(Me.txtPORTA)
        Me.tabCOMUNICACAO.Controls.Add(Me.lblDNS)
        Me.tabCOMUNICACAO.Controls.Add(Me.lblGATEWAY)
        Me.tabCOMUNICACAO.Controls.Add(Me.lblMASCARA)
        Me.tabCOMUNICACAO.Controls.Add(Me.lblIP)
        Me.tabCOMUNICACAO.Controls.Add(Me.txtDNS)
        Me.tabCOMUNICACAO.Controls.Add(Me.txtGATEWAY)
        Me.tabCOMUNICACAO.Controls.Add(Me.txtMASCARA)
        Me.tabCOMUNICACAO.Controls.Add(Me.txtIP)
        Me.tabCOMUNICACAO.Controls.Add(Me.cboTIPO_COMUNICACAO)
        Me.tabCOMUNICACAO.Controls.Add(Me.Label2)
        Me.tabCOMUNICACAO.Location = New System.Drawing.Point(4, 22)
        Me.tabCOMUNICACAO.Name = "tabCOMUNICACAO"
        Me.tabCOMUNICACAO.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCOMUNICACAO.Size = New System.Drawing.Size(607, 453)
        Me.tabCOMUNICACAO.TabIndex = 0
        Me.tabCOMUNICACAO.Text = "Comunicação"
        '
        'chkGRAVAR_LOGS
        '
        Me.chkGRAVAR_LOGS.AutoSize = True
        Me.chkGRAVAR_LOGS.Location = New System.Drawing.Point(242, 319)
        Me.chkGRAVAR_LOGS.Name = "chkGRAVAR_LOGS"
        Me.chkGRAVAR_LOGS.Size = New System.Drawing.Size(308, 17)
        Me.chkGRAVAR_LOGS.TabIndex = 41
        Me.chkGRAVAR_LOGS.TabStop = False
        Me.chkGRAVAR_LOGS.Text = "Gravar fluxo de comunicação em arquivo de logs"
        Me.chkGRAVAR_LOGS.UseVisualStyleBackColor = True
        '
        'lnkOBTER_IP
        '
        Me.lnkOBTER_IP.AutoSize = True
        Me.lnkOBTER_IP.Location = New System.Drawing.Point(415, 139)
        Me.lnkOBTER_IP.Name = "lnkOBTER_IP"
        Me.lnkOBTER_IP.Size = New System.Drawing.Size(88, 13)
        Me.lnkOBTER_IP.TabIndex = 40
        Me.lnkOBTER_IP.TabStop = True
        Me.lnkOBTER_IP.Text = "Obter IP Local"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(40, 140)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(90, 13)
        Me.Label10.TabIndex = 39
        Me.Label10.Text = "IP do Servidor"
        '
        'txtIP_SERVIDOR
        '
        Me.txtIP_SERVIDOR.Enabled = False
        Me.txtIP_SERVIDOR.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtIP_SERVIDOR.Location = New System.Drawing.Point(242, 132)
        Me.txtIP_SERVIDOR.MaxLength = 15
        Me.txtIP_SERVIDOR.Name = "txtIP_SERVIDOR"
        Me.txtIP_SERVIDOR.Size = New System.Drawing.Size(153, 21)
        Me.txtIP_SERVIDOR.TabIndex = 38
        '
        'cboMODO_TCP
        '
        Me.cboMODO_TCP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMODO_TCP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cboMODO_TCP.FormattingEnabled = True
        Me.cboMODO_TCP.Location = New System.Drawing.Point(242, 105)
        Me.cboMODO_TCP.Name = "cboMODO_TCP"
        Me.cboMODO_TCP.Size = New System.Drawing.Size(153, 21)
        Me.cboMODO_TCP.TabIndex = 36
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(40, 113)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(81, 13)
        Me.Label9.TabIndex = 37
        Me.Label9.Text = "Modo TCP-IP"
        '
        'lblAUTENTICACAO
        '
        Me.lblAUTENTICACAO.AutoSize = True
        Me.lblAUTENTICACAO.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAUTENTICACAO.Location = New System.Drawing.Point(22, 409)
        Me.lblAUTENTICACAO.Name = "lblAUTENTICACAO"
        Me.lblAUTENTICACAO.Size = New System.Drawing.Size(92, 13)
        Me.lblAUTENTICACAO.TabIndex = 35
        Me.lblAUTENTICACAO.Text = "Autenticação"
        Me.lblAUTENTICACAO.Visible = False
        '
        'lblUSUARIO
        '
        Me.lblUSUARIO.AutoSize = True
        Me.lblUSUARIO.Location = New System.Drawing.Point(40, 446)
        Me.lblUSUARIO.Name = "lblUSUARIO"
        Me.lblUSUARIO.Size = New System.Drawing.Size(50, 13)
        Me.lblUSUARIO.TabIndex = 34
        Me.lblUSUARIO.Text = "Usuário"
        Me.lblUSUARIO.Visible = False
        '
        'txtUSUARIO
        '
        Me.txtUSUARIO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtUSUARIO.Location = New System.Drawing.Point(242, 438)
        Me.txtUSUARIO.MaxLength = 16
        Me.txtUSUARIO.Name = "txtUSUARIO"
        Me.txtUSUARIO.Size = New System.Drawing.Size(153, 21)
        Me.txtUSUARIO.TabIndex = 31
        Me.txtUSUARIO.Visible = False
        '
        'lblSENHA_USUARIO
        '
        Me.lblSENHA_USUARIO.AutoSize = True
        Me.lblSENHA_USUARIO.Location = New System.Drawing.Point(40, 473)
        Me.lblSENHA_USUARIO.Name = "lblSENHA_USUARIO"
        Me.lblSENHA_USUARIO.Size = New System.Drawing.Size(43, 13)
        Me.lblSENHA_USUARIO.TabIndex = 33
        Me.lblSENHA_USUARIO.Text = "Senha"
        Me.lblSENHA_USUARIO.Visible = False
        '
        'txtSENHA_USUARIO
        '
        Me.txtSENHA_USUARIO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtSENHA_USUARIO.Location = New System.Drawing.Point(242, 465)
        Me.txtSENHA_USUARIO.MaxLength = 6
        Me.txtSENHA_USUARIO.Name = "txtSENHA_USUARIO"
        Me.txtSENHA_USUARIO.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSENHA_USUARIO.Size = New System.Drawing.Size(153, 21)
        Me.txtSENHA_USUARIO.TabIndex = 32
        Me.txtSENHA_USUARIO.Visible = False
        '
        'chkVIA_WIFI
        '
        Me.chkVIA_WIFI.AutoSize = True
        Me.chkVIA_WIFI.Location = New System.Drawing.Point(415, 55)
        Me.chkVIA_WIFI.Name = "chkVIA_WIFI"
        Me.chkVIA_WIFI.Size = New System.Drawing.Size(156, 17)
        Me.chkVIA_WIFI.TabIndex = 1
        Me.chkVIA_WIFI.TabStop = False
        Me.chkVIA_WIFI.Text = "Comunicação via Wi-Fi"
        Me.chkVIA_WIFI.UseVisualStyleBackColor = True
        '
        'lblSEGURANCA
        '
        Me.lblSEGURANCA.AutoSize = True
        Me.lblSEGURANCA.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSEGURANCA.Location = New System.Drawing.Point(22, 345)
        Me.lblSEGURANCA.Name = "lblSEGURANCA"
        Me.lblSEGURANCA.Size = New System.Drawing.Size(76, 13)
        Me.lblSEGURANCA.TabIndex = 30
        Me.lblSEGURANCA.Text = "Segurança"
        '
        'chkDESATIVAR_ICMP
        '
        Me.chkDESATIVAR_ICMP.AutoSize = True
        Me.chkDESATIVAR_ICMP.Location = New System.Drawing.Point(242, 295)
        Me.chkDESATIVAR_ICMP.Name = "chkDESATIVAR_ICMP"
        Me.chkDESATIVAR_ICMP.Size = New System.Drawing.Size(294, 17)
        Me.chkDESATIVAR_ICMP.TabIndex = 7
        Me.chkDESATIVAR_ICMP.TabStop = False
        Me.chkDESATIVAR_ICMP.Text = "Desativar verificação ICMP neste equipamento"
        Me.chkDESATIVAR_ICMP.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(22, 28)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(93, 13)
        Me.Label29.TabIndex = 28
        Me.Label29.Text = "Comunicação"
        '
        'txtIP_CONEXAO_SEGURA
        '
        Me.txtIP_CONEXAO_SEGURA.Enabled = False
        Me.txtIP_CONEXAO_SEGURA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtIP_CONEXAO_SEGURA.Location = New System.Drawing.Point(242, 370)
        Me.txtIP_CONEXAO_SEGURA.MaxLength = 15
        Me.txtIP_CONEXAO_SEGURA.Name = "txtIP_CONEXAO_SEGURA"
        Me.txtIP_CONEXAO_SEGURA.Size = New System.Drawing.Size(153, 21)
        Me.txtIP_CONEXAO_SEGURA.TabIndex = 9
        '
        'chkCONEXAO_SEGURA
        '
        Me.chkCONEXAO_SEGURA.AutoSize = True
        Me.chkCONEXAO_SEGURA.Location = New System.Drawing.Point(43, 372)
        Me.chkCONEXAO_SEGURA.Name = "chkCONEXAO_SEGURA"
        Me.chkCONEXAO_SEGURA.Size = New System.Drawing.Size(156, 17)
        Me.chkCONEXAO_SEGURA.TabIndex = 8
        Me.chkCONEXAO_SEGURA.TabStop = False
        Me.chkCONEXAO_SEGURA.Text = "IP da Conexão Segura"
        Me.chkCONEXAO_SEGURA.UseVisualStyleBackColor = True
        '
        'cboVELOCIDADE_SERIAL
        '
        Me.cboVELOCIDADE_SERIAL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVELOCIDADE_SERIAL.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cboVELOCIDADE_SERIAL.FormattingEnabled = True
        Me.cboVELOCIDADE_SERIAL.Location = New System.Drawing.Point(236, 427)
        Me.cboVELOCIDADE_SERIAL.Name = "cboVELOCIDADE_SERIAL"
        Me.cboVELOCIDADE_SERIAL.Size = New System.Drawing.Size(122, 21)
        Me.cboVELOCIDADE_SERIAL.TabIndex = 10
        Me.cboVELOCIDADE_SERIAL.Visible = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(34, 435)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(186, 13)
        Me.Label16.TabIndex = 15
        Me.Label16.Text = "Velocidade Comunicação Serial"
        Me.Label16.Visible = False
        '
        'lblMAC
        '
        Me.lblMAC.AutoSize = True
        Me.lblMAC.Location = New System.Drawing.Point(40, 276)
        Me.lblMAC.Name = "lblMAC"
        Me.lblMAC.Size = New System.Drawing.Size(33, 13)
        Me.lblMAC.TabIndex = 14
        Me.lblMAC.Text = "MAC"
        '
        'txtMAC
        '
        Me.txtMAC.Enabled = False
        Me.txtMAC.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtMAC.Location = New System.Drawing.Point(242, 268)
        Me.txtMAC.MaxLength = 17
        Me.txtMAC.Name = "txtMAC"
        Me.txtMAC.Size = New System.Drawing.Size(153, 21)
        Me.txtMAC.TabIndex = 6
        '
        'lblPORTA
        '
        Me.lblPORTA.AutoSize = True
        Me.lblPORTA.Location = New System.Drawing.Point(40, 168)
        Me.lblPORTA.Name = "lblPORTA"
        Me.lblPORTA.Size = New System.Drawing.Size(81, 13)
        Me.lblPORTA.TabIndex = 12
        Me.lblPORTA.Text = "Porta TCP-IP"
        '
        'txtPORTA
        '
        Me.txtPORTA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtPORTA.Location = New System.Drawing.Point(242, 160)
        Me.txtPORTA.MaxLength = 5
        Me.txtPORTA.Name = "txtPORTA"
        Me.txtPORTA.Size = New System.Drawing.Size(153, 21)
        Me.txtPORTA.TabIndex = 2
        '
        'lblDNS
        '
        Me.lblDNS.AutoSize = True
        Me.lblDNS.Location = New System.Drawing.Point(40, 249)
        Me.lblDNS.Name = "lblDNS"
        Me.lblDNS.Size = New System.Drawing.Size(32, 13)
        Me.lblDNS.TabIndex = 10
        Me.lblDNS.Text = "DNS"
        '
        'lblGATEWAY
        '
        Me.lblGATEWAY.AutoSize = True
        Me.lblGATEWAY.Location = New System.Drawing.Point(40, 222)
        Me.lblGATEWAY.Name = "lblGATEWAY"
        Me.lblGATEWAY.Size = New System.Drawing.Size(57, 13)
        Me.lblGATEWAY.TabIndex = 9
        Me.lblGATEWAY.Text = "Gateway"
        '
        'lblMASCARA
        '
        Me.lblMASCARA.AutoSize = True
        Me.lblMASCARA.Location = New System.Drawing.Point(40, 195)
        Me.lblMASCARA.Name = "lblMASCARA"
        Me.lblMASCARA.Size = New System.Drawing.Size(131, 13)
        Me.lblMASCARA.TabIndex = 8
        Me.lblMASCARA.Text = "Máscara de Sub Rede"
        '
        'lblIP
        '
        Me.lblIP.AutoSize = True
        Me.lblIP.Location = New System.Drawing.Point(40, 86)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(19, 13)
        Me.lblIP.TabIndex = 7
        Me.lblIP.Text = "IP"
        '
        'txtDNS
        '
        Me.txtDNS.Enabled = False
        Me.txtDNS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtDNS.Location = New System.Drawing.Point(242, 241)
        Me.txtDNS.MaxLength = 15
        Me.txtDNS.Name = "txtDNS"
        Me.txtDNS.Size = New System.Drawing.Size(153, 21)
        Me.txtDNS.TabIndex = 5
        '
        'txtGATEWAY
        '
        Me.txtGATEWAY.Enabled = False
        Me.txtGATEWAY.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtGATEWAY.Location = New System.Drawing.Point(242, 214)
        Me.txtGATEWAY.MaxLength = 15
        Me.txtGATEWAY.Name = "txtGATEWAY"
        Me.txtGATEWAY.Size = New System.Drawing.Size(153, 21)
        Me.txtGATEWAY.TabIndex = 4
        '
        'txtMASCARA
        '
        Me.txtMASCARA.Enabled = False
        Me.txtMASCARA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtMASCARA.Location = New System.Drawing.Point(242, 187)
        Me.txtMASCARA.MaxLength = 15
        Me.txtMASCARA.Name = "txtMASCARA"
        Me.txtMASCARA.Size = New System.Drawing.Size(153, 21)
        Me.txtMASCARA.TabIndex = 3
        '
        'txtIP
        '
        Me.txtIP.Enabled = False
        Me.txtIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtIP.Location = New System.Drawing.Point(242, 78)
        Me.txtIP.MaxLength = 15
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(153, 21)
        Me.txtIP.TabIndex = 1
        '
        'cboTIPO_COMUNICACAO
        '
        Me.cboTIPO_COMUNICACAO.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTIPO_COMUNICACAO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cboTIPO_COMUNICACAO.FormattingEnabled = True
        Me.cboTIPO_COMUNICACAO.Location = New System.Drawing.Point(242, 51)
        Me.cboTIPO_COMUNICACAO.Name = "cboTIPO_COMUNICACAO"
        Me.cboTIPO_COMUNICACAO.Size = New System.Drawing.Size(153, 21)
        Me.cboTIPO_COMUNICACAO.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(40, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(130, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Tipo de Comunicação"
        '
        'tabPERIFERICOS
        '
        Me.tabPERIFERICOS.BackColor = System.Drawing.Color.White
        Me.tabPERIFERICOS.Controls.Add(Me.cboMODULO_BIOMETRICO)
        Me.tabPERIFERICOS.Controls.Add(Me.Label38)
        Me.tabPERIFERICOS.Controls.Add(Me.chkBEEP_TECLADO)
        Me.tabPERIFERICOS.Controls.Add(Me.chkTECLADO)
        Me.tabPERIFERICOS.Controls.Add(Me.cboTIPO_LEITORA)
        Me.tabPERIFERICOS.Controls.Add(Me.Label20)
        Me.tabPERIFERICOS.Controls.Add(Me.Label25)
        Me.tabPERIFERICOS.Location = New System.Drawing.Point(4, 22)
        Me.tabPERIFERICOS.Name = "tabPERIFERICOS"
        Me.tabPERIFERICOS.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPERIFERICOS.Size = New System.Drawing.Size(607, 453)
        Me.tabPERIFERICOS.TabIndex = 3
        Me.tabPERIFERICOS.Text = "Periféricos"
        '
        'cboMODULO_BIOMETRICO
        '
        Me.cboMODULO_BIOMETRICO.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMODULO_BIOMETRICO.Enabled = False
        Me.cboMODULO_BIOMETRICO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cboMODULO_BIOMETRICO.FormattingEnabled = True
        Me.cboMODULO_BIOMETRICO.Location = New System.Drawing.Point(181, 161)
        Me.cboMODULO_BIOMETRICO.Name = "cboMODULO_BIOMETRICO"
        Me.cboMODULO_BIOMETRICO.Size = New System.Drawing.Size(165, 21)
        Me.cboMODULO_BIOMETRICO.TabIndex = 41
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(30, 169)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(112, 13)
        Me.Label38.TabIndex = 42
        Me.Label38.Text = "Módulo Biométrico"
        '
        'chkBEEP_TECLADO
        '
        Me.chkBEEP_TECLADO.AutoSize = True
        Me.chkBEEP_TECLADO.Location = New System.Drawing.Point(181, 220)
        Me.chkBEEP_TECLADO.Name = "chkBEEP_TECLADO"
        Me.chkBEEP_TECLADO.Size = New System.Drawing.Size(145, 17)
        Me.chkBEEP_TECLADO.TabIndex = 2
        Me.chkBEEP_TECLADO.TabStop = False
        Me.chkBEEP_TECLADO.Text = "Emitir som ao digitar"
        Me.chkBEEP_TECLADO.UseVisualStyleBackColor = True
        '
        'chkTECLADO
        '
        Me.chkTECLADO.AutoSize = True
        Me.chkTECLADO.Checked = True
        Me.chkTECLADO.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTECLADO.Location = New System.Drawing.Point(483, 82)
        Me.chkTECLADO.Name = "chkTECLADO"
        Me.chkTECLADO.Size = New System.Drawing.Size(118, 17)
        Me.chkTECLADO.TabIndex = 1
        Me.chkTECLADO.TabStop = False
        Me.chkTECLADO.Text = "Habilitar teclado"
        Me.chkTECLADO.UseVisualStyleBackColor = True
        Me.chkTECLADO.Visible = False
        '
        'cboTIPO_LEITORA
        '
        Me.cboTIPO_LEITORA.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTIPO_LEITORA.Enabled = False
        Me.cboTIPO_LEITORA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cboTIPO_LEITORA.FormattingEnabled = True
        Me.cboTIPO_LEITORA.Location = New System.Drawing.Point(181, 134)
        Me.cboTIPO_LEITORA.Name = "cboTIPO_LEITORA"
        Me.cboTIPO_LEITORA.Size = New System.Drawing.Size(165, 21)
        Me.cboTIPO_LEITORA.TabIndex = 0
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(30, 142)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(92, 13)
        Me.Label20.TabIndex = 40
        Me.Label20.Text = "Tipo de Leitora"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(20, 71)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(78, 13)
        Me.Label25.TabIndex = 38
        Me.Label25.Text = "Periféricos"
        '
        'tabBIOMETRIA
        '
        Me.tabBIOMETRIA.BackColor = System.Drawing.Color.White
        Me.tabBIOMETRIA.Controls.Add(Me.btnBIO_PADRAO)
        Me.tabBIOMETRIA.Controls.Add(Me.lblBIO_MODO_RAPIDO)
        Me.tabBIOMETRIA.Controls.Add(Me.Label22)
        Me.tabBIOMETRIA.Controls.Add(Me.trkBIO_MODO_RAPIDO)
        Me.tabBIOMETRIA.Controls.Add(Me.Label21)
        Me.tabBIOMETRIA.Controls.Add(Me.radBIO_INTERNO)
        Me.tabBIOMETRIA.Controls.Add(Me.radBIO_EXTERNO)
        Me.tabBIOMETRIA.Controls.Add(Me.Label28)
        Me.tabBIOMETRIA.Controls.Add(Me.Label27)
        Me.tabBIOMETRIA.Controls.Add(Me.chkBIO_1N)
        Me.tabBIOMETRIA.Controls.Add(Me.chkBIO_AUTO_ON)
        Me.tabBIOMETRIA.Controls.Add(Me.lblBIO_MIN_QUALIDADE)
        Me.tabBIOMETRIA.Controls.Add(Me.Label26)
        Me.tabBIOMETRIA.Controls.Add(Me.trkBIO_MIN_QUALIDADE)
        Me.tabBIOMETRIA.Controls.Add(Me.lblBIO_QUALIDADE)
        Me.tabBIOMETRIA.Controls.Add(Me.Label24)
        Me.tabBIOMETRIA.Controls.Add(Me.trkBIO_QUALIDADE)
        Me.tabBIOMETRIA.Controls.Add(Me.lblBIO_SEGURANCA)
        Me.tabBIOMETRIA.Controls.Add(Me.Label19)
        Me.tabBIOMETRIA.Controls.Add(Me.trkBIO_SEGURANCA)
        Me.tabBIOMETRIA.Controls.Add(Me.lblBIO_SENSIBILIDADE)
        Me.tabBIOMETRIA.Controls.Add(Me.Label32)
        Me.tabBIOMETRIA.Controls.Add(Me.trkBIO_SENSIBILIDADE)
        Me.tabBIOMETRIA.Location = New System.Drawing.Point(4, 22)
        Me.tabBIOMETRIA.Name = "tabBIOMETRIA"
        Me.tabBIOMETRIA.Padding = New System.Windows.Forms.Padding(3)
        Me.tabBIOMETRIA.Size = New System.Drawing.Size(607, 453)
        Me.tabBIOMETRIA.TabIndex = 2
        Me.tabBIOMETRIA.Text = "Biometria"
        '
        'btnBIO_PADRAO
        '
        Me.btnBIO_PADRAO.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBIO_PADRAO.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBIO_PADRAO.Location = New System.Drawing.Point(38, 224)
        Me.btnBIO_PADRAO.Name = "btnBIO_PADRAO"
        Me.btnBIO_PADRAO.Size = New System.Drawing.Size(109, 20)
        Me.btnBIO_PADRAO.TabIndex = 5
        Me.btnBIO_PADRAO.Text = "Mostrar Padrão"
        Me.btnBIO_PADRAO.UseVisualStyleBackColor = True
        '
        'lblBIO_MODO_RAPIDO
        '
        Me.lblBIO_MODO_RAPIDO.AutoSize = True
        Me.lblBIO_MODO_RAPIDO.Location = New System.Drawing.Point(277, 192)
        Me.lblBIO_MODO_RAPIDO.Name = "lblBIO_MODO_RAPIDO"
        Me.lblBIO_MODO_RAPIDO.Size = New System.Drawing.Size(21, 13)
        Me.lblBIO_MODO_RAPIDO.TabIndex = 65
        Me.lblBIO_MODO_RAPIDO.Text = "51"
        Me.lblBIO_MODO_RAPIDO.Visible = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(35, 192)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(80, 13)
        Me.Label22.TabIndex = 64
        Me.Label22.Text = "Modo Rápido"
        Me.Label22.Visible = False
        '
        'trkBIO_MODO_RAPIDO
        '
        Me.trkBIO_MODO_RAPIDO.BackColor = System.Drawing.Color.White
        Me.trkBIO_MODO_RAPIDO.Location = New System.Drawing.Point(316, 192)
        Me.trkBIO_MODO_RAPIDO.Maximum = 53
        Me.trkBIO_MODO_RAPIDO.Name = "trkBIO_MODO_RAPIDO"
        Me.trkBIO_MODO_RAPIDO.Size = New System.Drawing.Size(164, 45)
        Me.trkBIO_MODO_RAPIDO.TabIndex = 4
        Me.trkBIO_MODO_RAPIDO.TickStyle = System.Windows.Forms.TickStyle.None
        Me.trkBIO_MODO_RAPIDO.Visible = False
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(23, 334)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(50, 13)
        Me.Label21.TabIndex = 79
        Me.Label21.Text = "Outras"
        '
        'radBIO_INTERNO
        '
        Me.radBIO_INTERNO.AutoSize = True
        Me.radBIO_INTERNO.Location = New System.Drawing.Point(280, 300)
        Me.radBIO_INTERNO.Name = "radBIO_INTERNO"
        Me.radBIO_INTERNO.Size = New System.Drawing.Size(125, 17)
        Me.radBIO_INTERNO.TabIndex = 7
        Me.radBIO_INTERNO.Text = "Ambiente Interno"
        Me.radBIO_INTERNO.UseVisualStyleBackColor = True
        '
        'radBIO_EXTERNO
        '
        Me.radBIO_EXTERNO.AutoSize = True
        Me.radBIO_EXTERNO.Checked = True
        Me.radBIO_EXTERNO.Location = New System.Drawing.Point(38, 300)
        Me.radBIO_EXTERNO.Name = "radBIO_EXTERNO"
        Me.radBIO_EXTERNO.Size = New System.Drawing.Size(127, 17)
        Me.radBIO_EXTERNO.TabIndex = 6
        Me.radBIO_EXTERNO.TabStop = True
        Me.radBIO_EXTERNO.Text = "Ambiente Externo"
        Me.radBIO_EXTERNO.UseVisualStyleBackColor = True
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(23, 272)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(187, 13)
        Me.Label28.TabIndex = 76
        Me.Label28.Text = "Condições de Luminosidade"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(23, 26)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(147, 13)
        Me.Label27.TabIndex = 75
        Me.Label27.Text = "Captura e Verificação"
        '
        'chkBIO_1N
        '
        Me.chkBIO_1N.AutoSize = True
        Me.chkBIO_1N.Checked = True
        Me.chkBIO_1N.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBIO_1N.Location = New System.Drawing.Point(37, 384)
        Me.chkBIO_1N.Name = "chkBIO_1N"
        Me.chkBIO_1N.Size = New System.Drawing.Size(97, 17)
        Me.chkBIO_1N.TabIndex = 9
        Me.chkBIO_1N.TabStop = False
        Me.chkBIO_1N.Text = "Habilitar 1:N"
        Me.chkBIO_1N.UseVisualStyleBackColor = True
        '
        'chkBIO_AUTO_ON
        '
        Me.chkBIO_AUTO_ON.AutoSize = True
        Me.chkBIO_AUTO_ON.Location = New System.Drawing.Point(37, 361)
        Me.chkBIO_AUTO_ON.Name = "chkBIO_AUTO_ON"
        Me.chkBIO_AUTO_ON.Size = New System.Drawing.Size(123, 17)
        Me.chkBIO_AUTO_ON.TabIndex = 8
        Me.chkBIO_AUTO_ON.TabStop = False
        Me.chkBIO_AUTO_ON.Text = "Habilitar Auto On"
        Me.chkBIO_AUTO_ON.UseVisualStyleBackColor = True
        '
        'lblBIO_MIN_QUALIDADE
        '
        Me.lblBIO_MIN_QUALIDADE.AutoSize = True
        Me.lblBIO_MIN_QUALIDADE.Location = New System.Drawing.Point(277, 160)
        Me.lblBIO_MIN_QUALIDADE.Name = "lblBIO_MIN_QUALIDADE"
        Me.lblBIO_MIN_QUALIDADE.Size = New System.Drawing.Size(21, 13)
        Me.lblBIO_MIN_QUALIDADE.TabIndex = 68
        Me.lblBIO_MIN_QUALIDADE.Text = "70"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(35, 160)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(194, 13)
        Me.Label26.TabIndex = 67
        Me.Label26.Text = "Qualidade Mínima para Cadastro"
        '
        'trkBIO_MIN_QUALIDADE
        '
        Me.trkBIO_MIN_QUALIDADE.BackColor = System.Drawing.Color.White
        Me.trkBIO_MIN_QUALIDADE.Location = New System.Drawing.Point(316, 160)
        Me.trkBIO_MIN_QUALIDADE.Maximum = 100
        Me.trkBIO_MIN_QUALIDADE.Name = "trkBIO_MIN_QUALIDADE"
        Me.trkBIO_MIN_QUALIDADE.Size = New System.Drawing.Size(164, 45)
        Me.trkBIO_MIN_QUALIDADE.TabIndex = 3
        Me.trkBIO_MIN_QUALIDADE.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'lblBIO_QUALIDADE
        '
        Me.lblBIO_QUALIDADE.AutoSize = True
        Me.lblBIO_QUALIDADE.Location = New System.Drawing.Point(277, 128)
        Me.lblBIO_QUALIDADE.Name = "lblBIO_QUALIDADE"
        Me.lblBIO_QUALIDADE.Size = New System.Drawing.Size(21, 13)
        Me.lblBIO_QUALIDADE.TabIndex = 62
        Me.lblBIO_QUALIDADE.Text = "49"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(35, 128)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(138, 13)
        Me.Label24.TabIndex = 61
        Me.Label24.Text = "Qualidade do Cadastro"
        '
        'trkBIO_QUALIDADE
        '
        Me.trkBIO_QUALIDADE.BackColor = System.Drawing.Color.White
        Me.trkBIO_QUALIDADE.Location = New System.Drawing.Point(316, 128)
        Me.trkBIO_QUALIDADE.Maximum = 51
        Me.trkBIO_QUALIDADE.Name = "trkBIO_QUALIDADE"
        Me.trkBIO_QUALIDADE.Size = New System.Drawing.Size(164, 45)
        Me.trkBIO_QUALIDADE.TabIndex = 2
        Me.trkBIO_QUALIDADE.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'lblBIO_SEGURANCA
        '
        Me.lblBIO_SEGURANCA.AutoSize = True
        Me.lblBIO_SEGURANCA.Location = New System.Drawing.Point(277, 96)
        Me.lblBIO_SEGURANCA.Name = "lblBIO_SEGURANCA"
        Me.lblBIO_SEGURANCA.Size = New System.Drawing.Size(21, 13)
        Me.lblBIO_SEGURANCA.TabIndex = 59
        Me.lblBIO_SEGURANCA.Text = "54"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(35, 96)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(152, 13)
        Me.Label19.TabIndex = 58
        Me.Label19.Text = "Segurança da Verificação"
        '
        'trkBIO_SEGURANCA
        '
        Me.trkBIO_SEGURANCA.BackColor = System.Drawing.Color.White
        Me.trkBIO_SEGURANCA.Location = New System.Drawing.Point(316, 96)
        Me.trkBIO_SEGURANCA.Maximum = 55
        Me.trkBIO_SEGURANCA.Name = "trkBIO_SEGURANCA"
        Me.trkBIO_SEGURANCA.Size = New System.Drawing.Size(164, 45)
        Me.trkBIO_SEGURANCA.TabIndex = 1
        Me.trkBIO_SEGURANCA.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'lblBIO_SENSIBILIDADE
        '
        Me.lblBIO_SENSIBILIDADE.AutoSize = True
        Me.lblBIO_SENSIBILIDADE.Location = New System.Drawing.Point(277, 64)
        Me.lblBIO_SENSIBILIDADE.Name = "lblBIO_SENSIBILIDADE"
        Me.lblBIO_SENSIBILIDADE.Size = New System.Drawing.Size(21, 13)
        Me.lblBIO_SENSIBILIDADE.TabIndex = 56
        Me.lblBIO_SENSIBILIDADE.Text = "55"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(35, 64)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(82, 13)
        Me.Label32.TabIndex = 55
        Me.Label32.Text = "Sensibilidade"
        '
        'trkBIO_SENSIBILIDADE
        '
        Me.trkBIO_SENSIBILIDADE.BackColor = System.Drawing.Color.White
        Me.trkBIO_SENSIBILIDADE.Location = New System.Drawing.Point(316, 64)
        Me.trkBIO_SENSIBILIDADE.Maximum = 55
        Me.trkBIO_SENSIBILIDADE.Name = "trkBIO_SENSIBILIDADE"
        Me.trkBIO_SENSIBILIDADE.Size = New System.Drawing.Size(164, 45)
        Me.trkBIO_SENSIBILIDADE.TabIndex = 0
        Me.trkBIO_SENSIBILIDADE.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'tabVERAO
        '
        Me.tabVERAO.BackColor = System.Drawing.Color.White
        Me.tabVERAO.Controls.Add(Me.chkHORARIO_VERAO)
        Me.tabVERAO.Controls.Add(Me.Label33)
        Me.tabVERAO.Controls.Add(Me.btnVERAO_FIM)
        Me.tabVERAO.Controls.Add(Me.mskVERAO_FIM)
        Me.tabVERAO.Controls.Add(Me.Label31)
        Me.tabVERAO.Controls.Add(Me.btnVERAO_INI)
        Me.tabVERAO.Controls.Add(Me.mskVERAO_INI)
        Me.tabVERAO.Controls.Add(Me.Label30)
        Me.tabVERAO.Location = New System.Drawing.Point(4, 22)
        Me.tabVERAO.Name = "tabVERAO"
        Me.tabVERAO.Padding = New System.Windows.Forms.Padding(3)
        Me.tabVERAO.Size = New System.Drawing.Size(607, 453)
        Me.tabVERAO.TabIndex = 4
        Me.tabVERAO.Text = "Horário de Verão"
        '
        'chkHORARIO_VERAO
        '
        Me.chkHORARIO_VERAO.AutoSize = True
        Me.chkHORARIO_VERAO.Location = New System.Drawing.Point(44, 124)
        Me.chkHORARIO_VERAO.Name = "chkHORARIO_VERAO"
        Me.chkHORARIO_VERAO.Size = New System.Drawing.Size(173, 17)
        Me.chkHORARIO_VERAO.TabIndex = 0
        Me.chkHORARIO_VERAO.TabStop = False
        Me.chkHORARIO_VERAO.Text = "Habilitar horário de verão"
        Me.chkHORARIO_VERAO.UseVisualStyleBackColor = True
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(62, 188)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(146, 13)
        Me.Label33.TabIndex = 130
        Me.Label33.Text = "Fim do Horário de Verão"
        '
        'btnVERAO_FIM
        '
        Me.btnVERAO_FIM.BackColor = System.Drawing.Color.Transparent
        Me.btnVERAO_FIM.BackgroundImage = My.Resources.Resources.btCAL
        Me.btnVERAO_FIM.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnVERAO_FIM.Enabled = False
        Me.btnVERAO_FIM.FlatAppearance.BorderSize = 0
        Me.btnVERAO_FIM.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.btnVERAO_FIM.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnVERAO_FIM.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVERAO_FIM.Location = New System.Drawing.Point(336, 180)
        Me.btnVERAO_FIM.Name = "btnVERAO_FIM"
        Me.btnVERAO_FIM.Size = New System.Drawing.Size(21, 21)
        Me.btnVERAO_FIM.TabIndex = 129
        Me.btnVERAO_FIM.TabStop = False
        Me.btnVERAO_FIM.UseVisualStyleBackColor = False
        '
        'mskVERAO_FIM
        '
        Me.mskVERAO_FIM.Enabled = False
        Me.mskVERAO_FIM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.mskVERAO_FIM.Location = New System.Drawing.Point(254, 180)
        Me.mskVERAO_FIM.Mask = "##/##/####"
        Me.mskVERAO_FIM.Name = "mskVERAO_FIM"
        Me.mskVERAO_FIM.Size = New System.Drawing.Size(76, 21)
        Me.mskVERAO_FIM.TabIndex = 2
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(62, 161)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(157, 13)
        Me.Label31.TabIndex = 127
        Me.Label31.Text = "Início do Horário de Verão"
        '
        'btnVERAO_INI
        '
        Me.btnVERAO_INI.BackColor = System.Drawing.Color.Transparent
        Me.btnVERAO_INI.BackgroundImage = My.Resources.Resources.btCAL
        Me.btnVERAO_INI.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnVERAO_INI.Enabled = False
        Me.btnVERAO_INI.FlatAppearance.BorderSize = 0
        Me.btnVERAO_INI.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.btnVERAO_INI.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnVERAO_INI.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVERAO_INI.Location = New System.Drawing.Point(336, 153)
        Me.btnVERAO_INI.Name = "btnVERAO_INI"
        Me.btnVERAO_INI.Size = New System.Drawing.Size(21, 21)
        Me.btnVERAO_INI.TabIndex = 126
        Me.btnVERAO_INI.TabStop = False
        Me.btnVERAO_INI.UseVisualStyleBackColor = False
        '
        'mskVERAO_INI
        '
        Me.mskVERAO_INI.Enabled = False
        Me.mskVERAO_INI.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.mskVERAO_INI.Location = New System.Drawing.Point(254, 153)
        Me.mskVERAO_INI.Mask = "##/##/####"
        Me.mskVERAO_INI.Name = "mskVERAO_INI"
        Me.mskVERAO_INI.Size = New System.Drawing.Size(76, 21)
        Me.mskVERAO_INI.TabIndex = 1
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(21, 89)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(118, 13)
        Me.Label30.TabIndex = 76
        Me.Label30.Text = "Horário de Verão"
        '
        'tabSTATUS
        '
        Me.tabSTATUS.BackColor = System.Drawing.Color.White
        Me.tabSTATUS.Controls.Add(Me.btnRECEBER_STATUS)
        Me.tabSTATUS.Controls.Add(Me.dgvSTATUS)
        Me.tabSTATUS.Controls.Add(Me.Label36)
        Me.tabSTATUS.Location = New System.Drawing.Point(4, 22)
        Me.tabSTATUS.Name = "tabSTATUS"
        Me.tabSTATUS.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSTATUS.Size = New System.Drawing.Size(607, 453)
        Me.tabSTATUS.TabIndex = 5
        Me.tabSTATUS.Text = "Status"
        '
        'btnRECEBER_STATUS
        '
        Me.btnRECEBER_STATUS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRECEBER_STATUS.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRECEBER_STATUS.Location = New System.Drawing.Point(453, 39)
        Me.btnRECEBER_STATUS.Name = "btnRECEBER_STATUS"
        Me.btnRECEBER_STATUS.Size = New System.Drawing.Size(113, 20)
        Me.btnRECEBER_STATUS.TabIndex = 79
        Me.btnRECEBER_STATUS.Text = "Receber Status"
        Me.btnRECEBER_STATUS.UseVisualStyleBackColor = True
        '
        'dgvSTATUS
        '
        Me.dgvSTATUS.AllowUserToAddRows = False
        Me.dgvSTATUS.AllowUserToDeleteRows = False
        Me.dgvSTATUS.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSTATUS.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvSTATUS.BackgroundColor = System.Drawing.Color.White
        Me.dgvSTATUS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvSTATUS.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Navy
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSTATUS.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvSTATUS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSTATUS.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(231, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvSTATUS.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvSTATUS.GridColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.dgvSTATUS.Location = New System.Drawing.Point(36, 65)
        Me.dgvSTATUS.Name = "dgvSTATUS"
        Me.dgvSTATUS.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSTATUS.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvSTATUS.RowHeadersVisible = False
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.dgvSTATUS.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvSTATUS.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvSTATUS.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.dgvSTATUS.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSTATUS.Size = New System.Drawing.Size(530, 373)
        Me.dgvSTATUS.TabIndex = 78
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(33, 43)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(157, 13)
        Me.Label36.TabIndex = 77
        Me.Label36.Text = "Status do equipamento"
        '
        'tabUSUARIOS
        '
        Me.tabUSUARIOS.BackColor = System.Drawing.Color.White
        Me.tabUSUARIOS.Controls.Add(Me.pnlUSUARIOS)
        Me.tabUSUARIOS.Controls.Add(Me.btnUSUARIO_EXCLUIR)
        Me.tabUSUARIOS.Controls.Add(Me.btnUSUARIO_ALTERAR)
        Me.tabUSUARIOS.Controls.Add(Me.btnUSUARIO_INCLUIR)
        Me.tabUSUARIOS.Controls.Add(Me.btnRECEBER_LISTA_USUARIOS)
        Me.tabUSUARIOS.Controls.Add(Me.dgvLISTA_USUARIO)
        Me.tabUSUARIOS.Location = New System.Drawing.Point(4, 22)
        Me.tabUSUARIOS.Name = "tabUSUARIOS"
        Me.tabUSUARIOS.Size = New System.Drawing.Size(607, 453)
        Me.tabUSUARIOS.TabIndex = 6
        Me.tabUSUARIOS.Text = "Usuários"
        '
        'pnlUSUARIOS
        '
        Me.pnlUSUARIOS.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.pnlUSUARIOS.Controls.Add(Me.mskSENHA_ACESSO)
        Me.pnlUSUARIOS.Controls.Add(Me.mskCPF)
        Me.pnlUSUARIOS.Controls.Add(Me.chkGERENCIAR_DADOS)
        Me.pnlUSUARIOS.Controls.Add(Me.btnUSUARIO_CANCELAR)
        Me.pnlUSUARIOS.Controls.Add(Me.btnUSUARIO_CONCLUIR)
        Me.pnlUSUARIOS.Controls.Add(Me.chkEVENTOS)
        Me.pnlUSUARIOS.Controls.Add(Me.chkDATA_HORA)
        Me.pnlUSUARIOS.Controls.Add(Me.chkCONFIGURACOES)
        Me.pnlUSUARIOS.Controls.Add(Me.chkCOLABORADORES)
        Me.pnlUSUARIOS.Controls.Add(Me.chkEMPREGADOR)
        Me.pnlUSUARIOS.Controls.Add(Me.Label7)
        Me.pnlUSUARIOS.Controls.Add(Me.Label6)
        Me.pnlUSUARIOS.Controls.Add(Me.txtCARTAO_MENU)
        Me.pnlUSUARIOS.Controls.Add(Me.Label5)
        Me.pnlUSUARIOS.Controls.Add(Me.Label4)
        Me.pnlUSUARIOS.Controls.Add(Me.Label1)
        Me.pnlUSUARIOS.Controls.Add(Me.Label3)
        Me.pnlUSUARIOS.Controls.Add(Me.txtNOME)
        Me.pnlUSUARIOS.Location = New System.Drawing.Point(143, 52)
        Me.pnlUSUARIOS.Name = "pnlUSUARIOS"
        Me.pnlUSUARIOS.Size = New System.Drawing.Size(371, 340)
        Me.pnlUSUARIOS.TabIndex = 86
        Me.pnlUSUARIOS.Visible = False
        '
        'mskSENHA_ACESSO
        '
        Me.mskSENHA_ACESSO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.mskSENHA_ACESSO.Location = New System.Drawing.Point(175, 90)
        Me.mskSENHA_ACESSO.Mask = "999999"
        Me.mskSENHA_ACESSO.Name = "mskSENHA_ACESSO"
        Me.mskSENHA_ACESSO.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.mskSENHA_ACESSO.PromptChar = Global.Microsoft.VisualBasic.ChrW(32)
        Me.mskSENHA_ACESSO.Size = New System.Drawing.Size(177, 21)
        Me.mskSENHA_ACESSO.TabIndex = 31
        '
        'mskCPF
        '
        Me.mskCPF.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.mskCPF.Location = New System.Drawing.Point(175, 63)
        Me.mskCPF.Mask = "###,###,###-##"
        Me.mskCPF.Name = "mskCPF"
        Me.mskCPF.Size = New System.Drawing.Size(177, 21)
        Me.mskCPF.TabIndex = 30
        '
        'chkGERENCIAR_DADOS
        '
        Me.chkGERENCIAR_DADOS.AutoSize = True
        Me.chkGERENCIAR_DADOS.Checked = True
        Me.chkGERENCIAR_DADOS.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGERENCIAR_DADOS.Location = New System.Drawing.Point(175, 267)
        Me.chkGERENCIAR_DADOS.Name = "chkGERENCIAR_DADOS"
        Me.chkGERENCIAR_DADOS.Size = New System.Drawing.Size(120, 17)
        Me.chkGERENCIAR_DADOS.TabIndex = 44
        Me.chkGERENCIAR_DADOS.TabStop = False
        Me.chkGERENCIAR_DADOS.Text = "Gerenciar dados"
        Me.chkGERENCIAR_DADOS.UseVisualStyleBackColor = True
        '
        'btnUSUARIO_CANCELAR
        '
        Me.btnUSUARIO_CANCELAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUSUARIO_CANCELAR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUSUARIO_CANCELAR.Location = New System.Drawing.Point(107, 306)
        Me.btnUSUARIO_CANCELAR.Name = "btnUSUARIO_CANCELAR"
        Me.btnUSUARIO_CANCELAR.Size = New System.Drawing.Size(84, 20)
        Me.btnUSUARIO_CANCELAR.TabIndex = 34
        Me.btnUSUARIO_CANCELAR.Text = "Cancelar"
        Me.btnUSUARIO_CANCELAR.UseVisualStyleBackColor = True
        '
        'btnUSUARIO_CONCLUIR
        '
        Me.btnUSUARIO_CONCLUIR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUSUARIO_CONCLUIR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUSUARIO_CONCLUIR.Location = New System.Drawing.Point(17, 306)
        Me.btnUSUARIO_CONCLUIR.Name = "btnUSUARIO_CONCLUIR"
        Me.btnUSUARIO_CONCLUIR.Size = New System.Drawing.Size(84, 20)
        Me.btnUSUARIO_CONCLUIR.TabIndex = 33
        Me.btnUSUARIO_CONCLUIR.Text = "Concluir"
        Me.btnUSUARIO_CONCLUIR.UseVisualStyleBackColor = True
        '
        'chkEVENTOS
        '
        Me.chkEVENTOS.AutoSize = True
        Me.chkEVENTOS.Checked = True
        Me.chkEVENTOS.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEVENTOS.Location = New System.Drawing.Point(175, 244)
        Me.chkEVENTOS.Name = "chkEVENTOS"
        Me.chkEVENTOS.Size = New System.Drawing.Size(71, 17)
        Me.chkEVENTOS.TabIndex = 43
        Me.chkEVENTOS.TabStop = False
        Me.chkEVENTOS.Text = "Eventos"
        Me.chkEVENTOS.UseVisualStyleBackColor = True
        '
        'chkDATA_HORA
        '
        Me.chkDATA_HORA.AutoSize = True
        Me.chkDATA_HORA.Checked = True
        Me.chkDATA_HORA.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDATA_HORA.Location = New System.Drawing.Point(175, 221)
        Me.chkDATA_HORA.Name = "chkDATA_HORA"
        Me.chkDATA_HORA.Size = New System.Drawing.Size(94, 17)
        Me.chkDATA_HORA.TabIndex = 42
        Me.chkDATA_HORA.TabStop = False
        Me.chkDATA_HORA.Text = "Data e hora"
        Me.chkDATA_HORA.UseVisualStyleBackColor = True
        '
        'chkCONFIGURACOES
        '
        Me.chkCONFIGURACOES.AutoSize = True
        Me.chkCONFIGURACOES.Checked = True
        Me.chkCONFIGURACOES.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCONFIGURACOES.Location = New System.Drawing.Point(175, 198)
        Me.chkCONFIGURACOES.Name = "chkCONFIGURACOES"
        Me.chkCONFIGURACOES.Size = New System.Drawing.Size(108, 17)
        Me.chkCONFIGURACOES.TabIndex = 41
        Me.chkCONFIGURACOES.TabStop = False
        Me.chkCONFIGURACOES.Text = "Configurações"
        Me.chkCONFIGURACOES.UseVisualStyleBackColor = True
        '
        'chkCOLABORADORES
        '
        Me.chkCOLABORADORES.AutoSize = True
        Me.chkCOLABORADORES.Checked = True
        Me.chkCOLABORADORES.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCOLABORADORES.Location = New System.Drawing.Point(175, 175)
        Me.chkCOLABORADORES.Name = "chkCOLABORADORES"
        Me.chkCOLABORADORES.Size = New System.Drawing.Size(110, 17)
        Me.chkCOLABORADORES.TabIndex = 40
        Me.chkCOLABORADORES.TabStop = False
        Me.chkCOLABORADORES.Text = "Colaboradores"
        Me.chkCOLABORADORES.UseVisualStyleBackColor = True
        '
        'chkEMPREGADOR
        '
        Me.chkEMPREGADOR.AutoSize = True
        Me.chkEMPREGADOR.Checked = True
        Me.chkEMPREGADOR.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEMPREGADOR.Location = New System.Drawing.Point(175, 152)
        Me.chkEMPREGADOR.Name = "chkEMPREGADOR"
        Me.chkEMPREGADOR.Size = New System.Drawing.Size(96, 17)
        Me.chkEMPREGADOR.TabIndex = 39
        Me.chkEMPREGADOR.TabStop = False
        Me.chkEMPREGADOR.Text = "Empregador"
        Me.chkEMPREGADOR.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(13, 152)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(143, 13)
        Me.Label7.TabIndex = 38
        Me.Label7.Text = "Permissões WebService"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 125)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 13)
        Me.Label6.TabIndex = 37
        Me.Label6.Text = "Cartão Menu"
        '
        'txtCARTAO_MENU
        '
        Me.txtCARTAO_MENU.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtCARTAO_MENU.Location = New System.Drawing.Point(175, 117)
        Me.txtCARTAO_MENU.MaxLength = 20
        Me.txtCARTAO_MENU.Name = "txtCARTAO_MENU"
        Me.txtCARTAO_MENU.Size = New System.Drawing.Size(177, 21)
        Me.txtCARTAO_MENU.TabIndex = 32
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(14, 98)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 13)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "Senha Acesso"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 71)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 13)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "CPF"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(121, 13)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Dados do Usuário"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "Nome"
        '
        'txtNOME
        '
        Me.txtNOME.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtNOME.Location = New System.Drawing.Point(175, 36)
        Me.txtNOME.MaxLength = 16
        Me.txtNOME.Name = "txtNOME"
        Me.txtNOME.Size = New System.Drawing.Size(177, 21)
        Me.txtNOME.TabIndex = 29
        '
        'btnUSUARIO_EXCLUIR
        '
        Me.btnUSUARIO_EXCLUIR.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUSUARIO_EXCLUIR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUSUARIO_EXCLUIR.Location = New System.Drawing.Point(15, 116)
        Me.btnUSUARIO_EXCLUIR.Name = "btnUSUARIO_EXCLUIR"
        Me.btnUSUARIO_EXCLUIR.Size = New System.Drawing.Size(88, 20)
        Me.btnUSUARIO_EXCLUIR.TabIndex = 84
        Me.btnUSUARIO_EXCLUIR.Text = "Excluir"
        Me.btnUSUARIO_EXCLUIR.UseVisualStyleBackColor = True
        '
        'btnUSUARIO_ALTERAR
        '
        Me.btnUSUARIO_ALTERAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUSUARIO_ALTERAR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUSUARIO_ALTERAR.Location = New System.Drawing.Point(15, 90)
        Me.btnUSUARIO_ALTERAR.Name = "btnUSUARIO_ALTERAR"
        Me.btnUSUARIO_ALTERAR.Size = New System.Drawing.Size(88, 20)
        Me.btnUSUARIO_ALTERAR.TabIndex = 83
        Me.btnUSUARIO_ALTERAR.Text = "Alterar"
        Me.btnUSUARIO_ALTERAR.UseVisualStyleBackColor = True
        '
        'btnUSUARIO_INCLUIR
        '
        Me.btnUSUARIO_INCLUIR.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUSUARIO_INCLUIR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUSUARIO_INCLUIR.Location = New System.Drawing.Point(15, 64)
        Me.btnUSUARIO_INCLUIR.Name = "btnUSUARIO_INCLUIR"
        Me.btnUSUARIO_INCLUIR.Size = New System.Drawing.Size(88, 20)
        Me.btnUSUARIO_INCLUIR.TabIndex = 82
        Me.btnUSUARIO_INCLUIR.Text = "Incluir"
        Me.btnUSUARIO_INCLUIR.UseVisualStyleBackColor = True
        '
        'btnRECEBER_LISTA_USUARIOS
        '
        Me.btnRECEBER_LISTA_USUARIOS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRECEBER_LISTA_USUARIOS.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRECEBER_LISTA_USUARIOS.Location = New System.Drawing.Point(457, 38)
        Me.btnRECEBER_LISTA_USUARIOS.Name = "btnRECEBER_LISTA_USUARIOS"
        Me.btnRECEBER_LISTA_USUARIOS.Size = New System.Drawing.Size(113, 20)
        Me.btnRECEBER_LISTA_USUARIOS.TabIndex = 81
        Me.btnRECEBER_LISTA_USUARIOS.Text = "Receber lista"
        Me.btnRECEBER_LISTA_USUARIOS.UseVisualStyleBackColor = True
        '
        'dgvLISTA_USUARIO
        '
        Me.dgvLISTA_USUARIO.AllowUserToAddRows = False
        Me.dgvLISTA_USUARIO.AllowUserToDeleteRows = False
        Me.dgvLISTA_USUARIO.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvLISTA_USUARIO.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvLISTA_USUARIO.BackgroundColor = System.Drawing.Color.White
        Me.dgvLISTA_USUARIO.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvLISTA_USUARIO.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.Navy
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvLISTA_USUARIO.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvLISTA_USUARIO.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLISTA_USUARIO.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(231, Byte), Integer))
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvLISTA_USUARIO.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgvLISTA_USUARIO.GridColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.dgvLISTA_USUARIO.Location = New System.Drawing.Point(109, 64)
        Me.dgvLISTA_USUARIO.MultiSelect = False
        Me.dgvLISTA_USUARIO.Name = "dgvLISTA_USUARIO"
        Me.dgvLISTA_USUARIO.ReadOnly = True
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvLISTA_USUARIO.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvLISTA_USUARIO.RowHeadersVisible = False
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.dgvLISTA_USUARIO.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.dgvLISTA_USUARIO.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvLISTA_USUARIO.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.dgvLISTA_USUARIO.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvLISTA_USUARIO.Size = New System.Drawing.Size(462, 313)
        Me.dgvLISTA_USUARIO.TabIndex = 81
        Me.dgvLISTA_USUARIO.TabStop = False
        '
        'mc
        '
        Me.mc.Location = New System.Drawing.Point(629, 212)
        Me.mc.Name = "mc"
        Me.mc.TabIndex = 72
        Me.mc.Visible = False
        '
        'btnENVIAR
        '
        Me.btnENVIAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnENVIAR.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnENVIAR.FlatAppearance.BorderSize = 0
        Me.btnENVIAR.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.btnENVIAR.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnENVIAR.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnENVIAR.Image = My.Resources.Resources.enviar
        Me.btnENVIAR.Location = New System.Drawing.Point(413, 12)
        Me.btnENVIAR.Name = "btnENVIAR"
        Me.btnENVIAR.Size = New System.Drawing.Size(104, 32)
        Me.btnENVIAR.TabIndex = 42
        Me.btnENVIAR.TabStop = False
        Me.btnENVIAR.Text = "Enviar"
        Me.btnENVIAR.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnENVIAR.UseVisualStyleBackColor = True
        '
        'btnRECEBER
        '
        Me.btnRECEBER.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRECEBER.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRECEBER.FlatAppearance.BorderSize = 0
        Me.btnRECEBER.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.btnRECEBER.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnRECEBER.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRECEBER.Image = My.Resources.Resources.receber
        Me.btnRECEBER.Location = New System.Drawing.Point(523, 12)
        Me.btnRECEBER.Name = "btnRECEBER"
        Me.btnRECEBER.Size = New System.Drawing.Size(104, 32)
        Me.btnRECEBER.TabIndex = 41
        Me.btnRECEBER.TabStop = False
        Me.btnRECEBER.Text = "Receber"
        Me.btnRECEBER.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRECEBER.UseVisualStyleBackColor = True
        '
        'pnlCOMUNICANDO
        '
        Me.pnlCOMUNICANDO.Controls.Add(Me.btnCANCELAR_COMU)
        Me.pnlCOMUNICANDO.Controls.Add(Me.prbCOMUNICANDO)
        Me.pnlCOMUNICANDO.Controls.Add(Me.lblCOMUNICANDO)
        Me.pnlCOMUNICANDO.Location = New System.Drawing.Point(629, 67)
        Me.pnlCOMUNICANDO.Name = "pnlCOMUNICANDO"
        Me.pnlCOMUNICANDO.Size = New System.Drawing.Size(290, 124)
        Me.pnlCOMUNICANDO.TabIndex = 73
        Me.pnlCOMUNICANDO.Visible = False
        '
        'btnCANCELAR_COMU
        '
        Me.btnCANCELAR_COMU.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCANCELAR_COMU.Location = New System.Drawing.Point(103, 90)
        Me.btnCANCELAR_COMU.Name = "btnCANCELAR_COMU"
        Me.btnCANCELAR_COMU.Size = New System.Drawing.Size(84, 20)
        Me.btnCANCELAR_COMU.TabIndex = 80
        Me.btnCANCELAR_COMU.Text = "Cancelar"
        Me.btnCANCELAR_COMU.UseVisualStyleBackColor = True
        '
        'prbCOMUNICANDO
        '
        Me.prbCOMUNICANDO.Location = New System.Drawing.Point(21, 56)
        Me.prbCOMUNICANDO.MarqueeAnimationSpeed = 40
        Me.prbCOMUNICANDO.Name = "prbCOMUNICANDO"
        Me.prbCOMUNICANDO.Size = New System.Drawing.Size(246, 21)
        Me.prbCOMUNICANDO.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.prbCOMUNICANDO.TabIndex = 79
        '
        'lblCOMUNICANDO
        '
        Me.lblCOMUNICANDO.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCOMUNICANDO.Location = New System.Drawing.Point(3, 16)
        Me.lblCOMUNICANDO.Name = "lblCOMUNICANDO"
        Me.lblCOMUNICANDO.Size = New System.Drawing.Size(284, 29)
        Me.lblCOMUNICANDO.TabIndex = 78
        Me.lblCOMUNICANDO.Text = "Comunicando"
        Me.lblCOMUNICANDO.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlAVISO_PRIMEIRA_VEZ
        '
        Me.pnlAVISO_PRIMEIRA_VEZ.Controls.Add(Me.btnFECHAR_AVISO_PRIMEIRA_VEZ)
        Me.pnlAVISO_PRIMEIRA_VEZ.Controls.Add(Me.SecPANEL1)
        Me.pnlAVISO_PRIMEIRA_VEZ.Location = New System.Drawing.Point(633, 453)
        Me.pnlAVISO_PRIMEIRA_VEZ.Name = "pnlAVISO_PRIMEIRA_VEZ"
        Me.pnlAVISO_PRIMEIRA_VEZ.Size = New System.Drawing.Size(328, 211)
        Me.pnlAVISO_PRIMEIRA_VEZ.TabIndex = 74
        Me.pnlAVISO_PRIMEIRA_VEZ.Visible = False
        '
        'btnFECHAR_AVISO_PRIMEIRA_VEZ
        '
        Me.btnFECHAR_AVISO_PRIMEIRA_VEZ.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFECHAR_AVISO_PRIMEIRA_VEZ.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFECHAR_AVISO_PRIMEIRA_VEZ.Location = New System.Drawing.Point(232, 180)
        Me.btnFECHAR_AVISO_PRIMEIRA_VEZ.Name = "btnFECHAR_AVISO_PRIMEIRA_VEZ"
        Me.btnFECHAR_AVISO_PRIMEIRA_VEZ.Size = New System.Drawing.Size(84, 20)
        Me.btnFECHAR_AVISO_PRIMEIRA_VEZ.TabIndex = 63
        Me.btnFECHAR_AVISO_PRIMEIRA_VEZ.Text = "Fechar"
        Me.btnFECHAR_AVISO_PRIMEIRA_VEZ.UseVisualStyleBackColor = True
        '
        'SecPANEL1
        '
        Me.SecPANEL1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SecPANEL1.BackColor = System.Drawing.Color.White
        Me.SecPANEL1.Controls.Add(Me.Label40)
        Me.SecPANEL1.Controls.Add(Me.Label39)
        Me.SecPANEL1.Controls.Add(Me.PictureBox2)
        Me.SecPANEL1.Location = New System.Drawing.Point(12, 13)
        Me.SecPANEL1.Name = "SecPANEL1"
        Me.SecPANEL1.Size = New System.Drawing.Size(304, 160)
        Me.SecPANEL1.TabIndex = 62
        '
        'Label40
        '
        Me.Label40.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.Label40.Location = New System.Drawing.Point(12, 60)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(278, 86)
        Me.Label40.TabIndex = 12
        Me.Label40.Text = "Esta é a primeira vez que você vai configurar este equipamento." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
    "É recomentado que você clique no botão Receber para sincronizar as configurações" & _
    " já existentes no REP."
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.Label39.Location = New System.Drawing.Point(53, 27)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(103, 18)
        Me.Label39.TabIndex = 15
        Me.Label39.Text = "Importante"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox2.Image = My.Resources.Resources.iDICA
        Me.PictureBox2.Location = New System.Drawing.Point(15, 13)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 14
        Me.PictureBox2.TabStop = False
        '
        'lblVERSAO
        '
        Me.lblVERSAO.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVERSAO.Location = New System.Drawing.Point(389, 551)
        Me.lblVERSAO.Name = "lblVERSAO"
        Me.lblVERSAO.Size = New System.Drawing.Size(238, 13)
        Me.lblVERSAO.TabIndex = 75
        Me.lblVERSAO.Text = "Versão {0}.{1}"
        Me.lblVERSAO.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmCONFIG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(639, 576)
        Me.Controls.Add(Me.mc)
        Me.Controls.Add(Me.lblVERSAO)
        Me.Controls.Add(Me.pnlAVISO_PRIMEIRA_VEZ)
        Me.Controls.Add(Me.pnlCOMUNICANDO)
        Me.Controls.Add(Me.btnENVIAR)
        Me.Controls.Add(Me.btnRECEBER)
        Me.Controls.Add(Me.tcCONFIGS)
        Me.Controls.Add(Me.btnCANCELAR)
        Me.Controls.Add(Me.btnCONCLUIR)
        Me.Controls.Add(Me.lblSTATUS)
        Me.Controls.Add(Me.lblTITULO)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmCONFIG"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Henry Prisma/Primme/Super Fácil/Hexa"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tcCONFIGS.ResumeLayout(False)
        Me.tabGERAL.ResumeLayout(False)
        Me.tabGERAL.PerformLayout()
        CType(Me.nudVOLUME, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCOMUNICACAO.ResumeLayout(False)
        Me.tabCOMUNICACAO.PerformLayout()
        Me.tabPERIFERICOS.ResumeLayout(False)
        Me.tabPERIFERICOS.PerformLayout()
        Me.tabBIOMETRIA.ResumeLayout(False)
        Me.tabBIOMETRIA.PerformLayout()
        CType(Me.trkBIO_MODO_RAPIDO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkBIO_MIN_QUALIDADE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkBIO_QUALIDADE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkBIO_SEGURANCA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkBIO_SENSIBILIDADE, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabVERAO.ResumeLayout(False)
        Me.tabVERAO.PerformLayout()
        Me.tabSTATUS.ResumeLayout(False)
        Me.tabSTATUS.PerformLayout()
        CType(Me.dgvSTATUS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabUSUARIOS.ResumeLayout(False)
        Me.pnlUSUARIOS.ResumeLayout(False)
        Me.pnlUSUARIOS.PerformLayout()
        CType(Me.dgvLISTA_USUARIO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCOMUNICANDO.ResumeLayout(False)
        Me.pnlAVISO_PRIMEIRA_VEZ.ResumeLayout(False)
        Me.SecPANEL1.ResumeLayout(False)
        Me.SecPANEL1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

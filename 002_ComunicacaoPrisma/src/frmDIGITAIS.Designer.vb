<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDIGITAIS
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDIGITAIS))
        Me.lblSTATUS = New System.Windows.Forms.Label()
        Me.lblTITULO = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnDESMARCAR_EQUIP = New Galnelia.ControlsNet.secFLATBOTAO()
        Me.btnMARCAR_EQUIP = New Galnelia.ControlsNet.secFLATBOTAO()
        Me.btnDESMARCAR_LOCAL = New Galnelia.ControlsNet.secFLATBOTAO()
        Me.btnMARCAR_LOCAL = New Galnelia.ControlsNet.secFLATBOTAO()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgvEQUIP = New System.Windows.Forms.DataGridView()
        Me.dgvLOCAIS = New System.Windows.Forms.DataGridView()
        Me.btnRECEBER = New Galnelia.ControlsNet.secBOTAO()
        Me.btnLISTAR = New Galnelia.ControlsNet.secBOTAO()
        Me.btnAPAGAR_EQUIP = New Galnelia.ControlsNet.secBOTAO()
        Me.btnENVIAR = New Galnelia.ControlsNet.secBOTAO()
        Me.btnAPAGAR_LOCAL = New Galnelia.ControlsNet.secBOTAO()
        Me.lblT_LOCAL = New System.Windows.Forms.Label()
        Me.lblT_EQUIP = New System.Windows.Forms.Label()
        Me.pnlCOMUNICANDO = New Galnelia.ControlsNet.secPANEL()
        Me.lblINFO = New System.Windows.Forms.Label()
        Me.btnCANCELAR_COMU = New Galnelia.ControlsNet.secBOTAO()
        Me.prbCOMUNICANDO = New System.Windows.Forms.ProgressBar()
        Me.btnFILTRAR = New Galnelia.ControlsNet.secBOTAO()
        Me.pnlDEPARTAMENTOS = New Galnelia.ControlsNet.secPANEL()
        Me.chkATIVAR_FILTRO_DEPARTAMENTOS = New System.Windows.Forms.CheckBox()
        Me.btnFECHAR = New Galnelia.ControlsNet.secBOTAO()
        Me.lstDEPARTAMENTOS = New System.Windows.Forms.CheckedListBox()
        Me.Label23 = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvEQUIP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvLOCAIS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCOMUNICANDO.SuspendLayout()
        Me.pnlDEPARTAMENTOS.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSTATUS
        '
        Me.lblSTATUS.AutoSize = True
        Me.lblSTATUS.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSTATUS.Location = New System.Drawing.Point(135, 31)
        Me.lblSTATUS.Name = "lblSTATUS"
        Me.lblSTATUS.Size = New System.Drawing.Size(139, 13)
        Me.lblSTATUS.TabIndex = 43
        Me.lblSTATUS.Text = "Manutenção de Digitais"
        '
        'lblTITULO
        '
        Me.lblTITULO.AutoSize = True
        Me.lblTITULO.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTITULO.Location = New System.Drawing.Point(50, 26)
        Me.lblTITULO.Name = "lblTITULO"
        Me.lblTITULO.Size = New System.Drawing.Size(78, 18)
        Me.lblTITULO.TabIndex = 42
        Me.lblTITULO.Text = "Prisma |"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = Global.ComunicacaoPrisma.My.Resources.Resources.iEQUIPS
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 41
        Me.PictureBox1.TabStop = False
        '
        'btnDESMARCAR_EQUIP
        '
        Me.btnDESMARCAR_EQUIP.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDESMARCAR_EQUIP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnDESMARCAR_EQUIP.FlatAppearance.BorderSize = 0
        Me.btnDESMARCAR_EQUIP.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.btnDESMARCAR_EQUIP.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnDESMARCAR_EQUIP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDESMARCAR_EQUIP.Image = Global.ComunicacaoPrisma.My.Resources.Resources.desmarcar
        Me.btnDESMARCAR_EQUIP.Location = New System.Drawing.Point(981, 98)
        Me.btnDESMARCAR_EQUIP.Name = "btnDESMARCAR_EQUIP"
        Me.btnDESMARCAR_EQUIP.Size = New System.Drawing.Size(18, 18)
        Me.btnDESMARCAR_EQUIP.TabIndex = 96
        Me.btnDESMARCAR_EQUIP.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnDESMARCAR_EQUIP, "Desmarcar todos")
        Me.btnDESMARCAR_EQUIP.UseVisualStyleBackColor = True
        '
        'btnMARCAR_EQUIP
        '
        Me.btnMARCAR_EQUIP.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMARCAR_EQUIP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnMARCAR_EQUIP.FlatAppearance.BorderSize = 0
        Me.btnMARCAR_EQUIP.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.btnMARCAR_EQUIP.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnMARCAR_EQUIP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMARCAR_EQUIP.Image = Global.ComunicacaoPrisma.My.Resources.Resources.marcar
        Me.btnMARCAR_EQUIP.Location = New System.Drawing.Point(981, 74)
        Me.btnMARCAR_EQUIP.Name = "btnMARCAR_EQUIP"
        Me.btnMARCAR_EQUIP.Size = New System.Drawing.Size(18, 18)
        Me.btnMARCAR_EQUIP.TabIndex = 95
        Me.btnMARCAR_EQUIP.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnMARCAR_EQUIP, "Marcar todos")
        Me.btnMARCAR_EQUIP.UseVisualStyleBackColor = True
        '
        'btnDESMARCAR_LOCAL
        '
        Me.btnDESMARCAR_LOCAL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDESMARCAR_LOCAL.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnDESMARCAR_LOCAL.FlatAppearance.BorderSize = 0
        Me.btnDESMARCAR_LOCAL.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.btnDESMARCAR_LOCAL.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnDESMARCAR_LOCAL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDESMARCAR_LOCAL.Image = Global.ComunicacaoPrisma.My.Resources.Resources.desmarcar
        Me.btnDESMARCAR_LOCAL.Location = New System.Drawing.Point(519, 98)
        Me.btnDESMARCAR_LOCAL.Name = "btnDESMARCAR_LOCAL"
        Me.btnDESMARCAR_LOCAL.Size = New System.Drawing.Size(18, 18)
        Me.btnDESMARCAR_LOCAL.TabIndex = 93
        Me.btnDESMARCAR_LOCAL.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnDESMARCAR_LOCAL, "Desmarcar todos")
        Me.btnDESMARCAR_LOCAL.UseVisualStyleBackColor = True
        '
        'btnMARCAR_LOCAL
        '
        Me.btnMARCAR_LOCAL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMARCAR_LOCAL.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnMARCAR_LOCAL.FlatAppearance.BorderSize = 0
        Me.btnMARCAR_LOCAL.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.btnMARCAR_LOCAL.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnMARCAR_LOCAL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMARCAR_LOCAL.Image = Global.ComunicacaoPrisma.My.Resources.Resources.marcar
        Me.btnMARCAR_LOCAL.Location = New System.Drawing.Point(519, 74)
        Me.btnMARCAR_LOCAL.Name = "btnMARCAR_LOCAL"
        Me.btnMARCAR_LOCAL.Size = New System.Drawing.Size(18, 18)
        Me.btnMARCAR_LOCAL.TabIndex = 92
        Me.btnMARCAR_LOCAL.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnMARCAR_LOCAL, "Marcar todos")
        Me.btnMARCAR_LOCAL.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(557, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(145, 13)
        Me.Label2.TabIndex = 98
        Me.Label2.Text = "Digitais do equipamento"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 13)
        Me.Label1.TabIndex = 97
        Me.Label1.Text = "Digitais do sistema"
        '
        'dgvEQUIP
        '
        Me.dgvEQUIP.AllowUserToAddRows = False
        Me.dgvEQUIP.AllowUserToDeleteRows = False
        Me.dgvEQUIP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvEQUIP.BackgroundColor = System.Drawing.Color.White
        Me.dgvEQUIP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvEQUIP.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.Navy
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEQUIP.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.dgvEQUIP.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEQUIP.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(231, Byte), Integer))
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvEQUIP.DefaultCellStyle = DataGridViewCellStyle13
        Me.dgvEQUIP.GridColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.dgvEQUIP.Location = New System.Drawing.Point(560, 74)
        Me.dgvEQUIP.Name = "dgvEQUIP"
        Me.dgvEQUIP.ReadOnly = True
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvEQUIP.RowHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.dgvEQUIP.RowHeadersVisible = False
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.dgvEQUIP.RowsDefaultCellStyle = DataGridViewCellStyle15
        Me.dgvEQUIP.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvEQUIP.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.dgvEQUIP.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvEQUIP.Size = New System.Drawing.Size(415, 412)
        Me.dgvEQUIP.TabIndex = 94
        Me.dgvEQUIP.TabStop = False
        '
        'dgvLOCAIS
        '
        Me.dgvLOCAIS.AllowUserToAddRows = False
        Me.dgvLOCAIS.AllowUserToDeleteRows = False
        Me.dgvLOCAIS.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvLOCAIS.BackgroundColor = System.Drawing.Color.White
        Me.dgvLOCAIS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvLOCAIS.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.Color.Navy
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvLOCAIS.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.dgvLOCAIS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLOCAIS.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(231, Byte), Integer))
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvLOCAIS.DefaultCellStyle = DataGridViewCellStyle17
        Me.dgvLOCAIS.GridColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.dgvLOCAIS.Location = New System.Drawing.Point(12, 74)
        Me.dgvLOCAIS.Name = "dgvLOCAIS"
        Me.dgvLOCAIS.ReadOnly = True
        DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle18.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvLOCAIS.RowHeadersDefaultCellStyle = DataGridViewCellStyle18
        Me.dgvLOCAIS.RowHeadersVisible = False
        DataGridViewCellStyle19.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.dgvLOCAIS.RowsDefaultCellStyle = DataGridViewCellStyle19
        Me.dgvLOCAIS.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvLOCAIS.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.dgvLOCAIS.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvLOCAIS.Size = New System.Drawing.Size(501, 412)
        Me.dgvLOCAIS.TabIndex = 91
        Me.dgvLOCAIS.TabStop = False
        '
        'btnRECEBER
        '
        Me.btnRECEBER.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRECEBER.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRECEBER.Location = New System.Drawing.Point(560, 492)
        Me.btnRECEBER.Name = "btnRECEBER"
        Me.btnRECEBER.Size = New System.Drawing.Size(81, 20)
        Me.btnRECEBER.TabIndex = 102
        Me.btnRECEBER.Text = "Receber"
        Me.btnRECEBER.UseVisualStyleBackColor = True
        '
        'btnLISTAR
        '
        Me.btnLISTAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLISTAR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLISTAR.Location = New System.Drawing.Point(647, 492)
        Me.btnLISTAR.Name = "btnLISTAR"
        Me.btnLISTAR.Size = New System.Drawing.Size(81, 20)
        Me.btnLISTAR.TabIndex = 103
        Me.btnLISTAR.Text = "Listar"
        Me.btnLISTAR.UseVisualStyleBackColor = True
        '
        'btnAPAGAR_EQUIP
        '
        Me.btnAPAGAR_EQUIP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAPAGAR_EQUIP.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAPAGAR_EQUIP.Location = New System.Drawing.Point(734, 492)
        Me.btnAPAGAR_EQUIP.Name = "btnAPAGAR_EQUIP"
        Me.btnAPAGAR_EQUIP.Size = New System.Drawing.Size(81, 20)
        Me.btnAPAGAR_EQUIP.TabIndex = 104
        Me.btnAPAGAR_EQUIP.Text = "Apagar"
        Me.btnAPAGAR_EQUIP.UseVisualStyleBackColor = True
        '
        'btnENVIAR
        '
        Me.btnENVIAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnENVIAR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnENVIAR.Location = New System.Drawing.Point(12, 492)
        Me.btnENVIAR.Name = "btnENVIAR"
        Me.btnENVIAR.Size = New System.Drawing.Size(84, 20)
        Me.btnENVIAR.TabIndex = 99
        Me.btnENVIAR.Text = "Enviar"
        Me.btnENVIAR.UseVisualStyleBackColor = True
        '
        'btnAPAGAR_LOCAL
        '
        Me.btnAPAGAR_LOCAL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAPAGAR_LOCAL.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAPAGAR_LOCAL.Location = New System.Drawing.Point(102, 492)
        Me.btnAPAGAR_LOCAL.Name = "btnAPAGAR_LOCAL"
        Me.btnAPAGAR_LOCAL.Size = New System.Drawing.Size(84, 20)
        Me.btnAPAGAR_LOCAL.TabIndex = 100
        Me.btnAPAGAR_LOCAL.Text = "Apagar"
        Me.btnAPAGAR_LOCAL.UseVisualStyleBackColor = True
        '
        'lblT_LOCAL
        '
        Me.lblT_LOCAL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblT_LOCAL.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblT_LOCAL.Location = New System.Drawing.Point(440, 489)
        Me.lblT_LOCAL.Name = "lblT_LOCAL"
        Me.lblT_LOCAL.Size = New System.Drawing.Size(73, 22)
        Me.lblT_LOCAL.TabIndex = 105
        Me.lblT_LOCAL.Text = "0"
        Me.lblT_LOCAL.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblT_EQUIP
        '
        Me.lblT_EQUIP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblT_EQUIP.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblT_EQUIP.Location = New System.Drawing.Point(902, 489)
        Me.lblT_EQUIP.Name = "lblT_EQUIP"
        Me.lblT_EQUIP.Size = New System.Drawing.Size(73, 22)
        Me.lblT_EQUIP.TabIndex = 104
        Me.lblT_EQUIP.Text = "0"
        Me.lblT_EQUIP.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlCOMUNICANDO
        '
        Me.pnlCOMUNICANDO.Controls.Add(Me.lblINFO)
        Me.pnlCOMUNICANDO.Controls.Add(Me.btnCANCELAR_COMU)
        Me.pnlCOMUNICANDO.Controls.Add(Me.prbCOMUNICANDO)
        Me.pnlCOMUNICANDO.Location = New System.Drawing.Point(429, 12)
        Me.pnlCOMUNICANDO.Name = "pnlCOMUNICANDO"
        Me.pnlCOMUNICANDO.Size = New System.Drawing.Size(290, 88)
        Me.pnlCOMUNICANDO.TabIndex = 106
        Me.pnlCOMUNICANDO.Visible = False
        '
        'lblINFO
        '
        Me.lblINFO.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblINFO.Location = New System.Drawing.Point(6, 10)
        Me.lblINFO.Name = "lblINFO"
        Me.lblINFO.Size = New System.Drawing.Size(276, 13)
        Me.lblINFO.TabIndex = 81
        Me.lblINFO.Text = "_"
        Me.lblINFO.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnCANCELAR_COMU
        '
        Me.btnCANCELAR_COMU.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCANCELAR_COMU.Location = New System.Drawing.Point(103, 58)
        Me.btnCANCELAR_COMU.Name = "btnCANCELAR_COMU"
        Me.btnCANCELAR_COMU.Size = New System.Drawing.Size(84, 20)
        Me.btnCANCELAR_COMU.TabIndex = 80
        Me.btnCANCELAR_COMU.Text = "Cancelar"
        Me.btnCANCELAR_COMU.UseVisualStyleBackColor = True
        '
        'prbCOMUNICANDO
        '
        Me.prbCOMUNICANDO.Location = New System.Drawing.Point(21, 32)
        Me.prbCOMUNICANDO.MarqueeAnimationSpeed = 40
        Me.prbCOMUNICANDO.Name = "prbCOMUNICANDO"
        Me.prbCOMUNICANDO.Size = New System.Drawing.Size(246, 18)
        Me.prbCOMUNICANDO.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.prbCOMUNICANDO.TabIndex = 79
        '
        'btnFILTRAR
        '
        Me.btnFILTRAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFILTRAR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFILTRAR.Location = New System.Drawing.Point(192, 492)
        Me.btnFILTRAR.Name = "btnFILTRAR"
        Me.btnFILTRAR.Size = New System.Drawing.Size(84, 20)
        Me.btnFILTRAR.TabIndex = 101
        Me.btnFILTRAR.Text = "Filtrar"
        Me.btnFILTRAR.UseVisualStyleBackColor = True
        '
        'pnlDEPARTAMENTOS
        '
        Me.pnlDEPARTAMENTOS.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.pnlDEPARTAMENTOS.Controls.Add(Me.chkATIVAR_FILTRO_DEPARTAMENTOS)
        Me.pnlDEPARTAMENTOS.Controls.Add(Me.btnFECHAR)
        Me.pnlDEPARTAMENTOS.Controls.Add(Me.lstDEPARTAMENTOS)
        Me.pnlDEPARTAMENTOS.Controls.Add(Me.Label23)
        Me.pnlDEPARTAMENTOS.Location = New System.Drawing.Point(174, 138)
        Me.pnlDEPARTAMENTOS.Name = "pnlDEPARTAMENTOS"
        Me.pnlDEPARTAMENTOS.Size = New System.Drawing.Size(353, 263)
        Me.pnlDEPARTAMENTOS.TabIndex = 164
        Me.pnlDEPARTAMENTOS.Visible = False
        '
        'chkATIVAR_FILTRO_DEPARTAMENTOS
        '
        Me.chkATIVAR_FILTRO_DEPARTAMENTOS.AutoSize = True
        Me.chkATIVAR_FILTRO_DEPARTAMENTOS.Location = New System.Drawing.Point(18, 38)
        Me.chkATIVAR_FILTRO_DEPARTAMENTOS.Name = "chkATIVAR_FILTRO_DEPARTAMENTOS"
        Me.chkATIVAR_FILTRO_DEPARTAMENTOS.Size = New System.Drawing.Size(211, 17)
        Me.chkATIVAR_FILTRO_DEPARTAMENTOS.TabIndex = 63
        Me.chkATIVAR_FILTRO_DEPARTAMENTOS.TabStop = False
        Me.chkATIVAR_FILTRO_DEPARTAMENTOS.Text = "Ativar filtros por Departamentos"
        Me.chkATIVAR_FILTRO_DEPARTAMENTOS.UseVisualStyleBackColor = True
        '
        'btnFECHAR
        '
        Me.btnFECHAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFECHAR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFECHAR.Location = New System.Drawing.Point(250, 225)
        Me.btnFECHAR.Name = "btnFECHAR"
        Me.btnFECHAR.Size = New System.Drawing.Size(83, 20)
        Me.btnFECHAR.TabIndex = 62
        Me.btnFECHAR.Text = "Fechar"
        Me.btnFECHAR.UseVisualStyleBackColor = True
        '
        'lstDEPARTAMENTOS
        '
        Me.lstDEPARTAMENTOS.CheckOnClick = True
        Me.lstDEPARTAMENTOS.Enabled = False
        Me.lstDEPARTAMENTOS.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstDEPARTAMENTOS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.lstDEPARTAMENTOS.FormattingEnabled = True
        Me.lstDEPARTAMENTOS.Location = New System.Drawing.Point(18, 71)
        Me.lstDEPARTAMENTOS.Name = "lstDEPARTAMENTOS"
        Me.lstDEPARTAMENTOS.Size = New System.Drawing.Size(315, 148)
        Me.lstDEPARTAMENTOS.TabIndex = 4
        Me.lstDEPARTAMENTOS.TabStop = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(6, 9)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(54, 16)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "Filtros"
        '
        'frmDIGITAIS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1008, 524)
        Me.Controls.Add(Me.pnlDEPARTAMENTOS)
        Me.Controls.Add(Me.btnFILTRAR)
        Me.Controls.Add(Me.pnlCOMUNICANDO)
        Me.Controls.Add(Me.lblT_LOCAL)
        Me.Controls.Add(Me.lblT_EQUIP)
        Me.Controls.Add(Me.btnRECEBER)
        Me.Controls.Add(Me.btnLISTAR)
        Me.Controls.Add(Me.btnAPAGAR_EQUIP)
        Me.Controls.Add(Me.btnENVIAR)
        Me.Controls.Add(Me.btnAPAGAR_LOCAL)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnDESMARCAR_EQUIP)
        Me.Controls.Add(Me.btnMARCAR_EQUIP)
        Me.Controls.Add(Me.dgvEQUIP)
        Me.Controls.Add(Me.btnDESMARCAR_LOCAL)
        Me.Controls.Add(Me.btnMARCAR_LOCAL)
        Me.Controls.Add(Me.dgvLOCAIS)
        Me.Controls.Add(Me.lblSTATUS)
        Me.Controls.Add(Me.lblTITULO)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1024, 562)
        Me.Name = "frmDIGITAIS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Henry Prisma/Primme/Super Fácil"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvEQUIP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvLOCAIS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCOMUNICANDO.ResumeLayout(False)
        Me.pnlDEPARTAMENTOS.ResumeLayout(False)
        Me.pnlDEPARTAMENTOS.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSTATUS As System.Windows.Forms.Label
    Friend WithEvents lblTITULO As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnDESMARCAR_EQUIP As Galnelia.ControlsNet.secFLATBOTAO
    Friend WithEvents btnMARCAR_EQUIP As Galnelia.ControlsNet.secFLATBOTAO
    Friend WithEvents dgvEQUIP As System.Windows.Forms.DataGridView
    Friend WithEvents btnDESMARCAR_LOCAL As Galnelia.ControlsNet.secFLATBOTAO
    Friend WithEvents btnMARCAR_LOCAL As Galnelia.ControlsNet.secFLATBOTAO
    Friend WithEvents dgvLOCAIS As System.Windows.Forms.DataGridView
    Friend WithEvents btnRECEBER As Galnelia.ControlsNet.secBOTAO
    Friend WithEvents btnLISTAR As Galnelia.ControlsNet.secBOTAO
    Friend WithEvents btnAPAGAR_EQUIP As Galnelia.ControlsNet.secBOTAO
    Friend WithEvents btnENVIAR As Galnelia.ControlsNet.secBOTAO
    Friend WithEvents btnAPAGAR_LOCAL As Galnelia.ControlsNet.secBOTAO
    Friend WithEvents lblT_LOCAL As System.Windows.Forms.Label
    Friend WithEvents lblT_EQUIP As System.Windows.Forms.Label
    Friend WithEvents pnlCOMUNICANDO As Galnelia.ControlsNet.secPANEL
    Friend WithEvents lblINFO As System.Windows.Forms.Label
    Friend WithEvents btnCANCELAR_COMU As Galnelia.ControlsNet.secBOTAO
    Friend WithEvents prbCOMUNICANDO As System.Windows.Forms.ProgressBar
    Friend WithEvents btnFILTRAR As Galnelia.ControlsNet.secBOTAO
    Friend WithEvents pnlDEPARTAMENTOS As Galnelia.ControlsNet.secPANEL
    Friend WithEvents chkATIVAR_FILTRO_DEPARTAMENTOS As System.Windows.Forms.CheckBox
    Friend WithEvents btnFECHAR As Galnelia.ControlsNet.secBOTAO
    Friend WithEvents lstDEPARTAMENTOS As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
End Class

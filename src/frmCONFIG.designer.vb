<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCONFIG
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCONFIG))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnCONCLUIR = New Secullum.ControlsNet.secBOTAO()
        Me.btnFECHAR = New Secullum.ControlsNet.secBOTAO()
        Me.mc = New System.Windows.Forms.MonthCalendar()
        Me.btnENVIAR = New Secullum.ControlsNet.secFLATBOTAO()
        Me.tbpSTATUS = New System.Windows.Forms.TabPage()
        Me.lnkSTATUS = New System.Windows.Forms.LinkLabel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.dgvSTATUS = New System.Windows.Forms.DataGridView()
        Me.tbpGERAL = New System.Windows.Forms.TabPage()
        Me.chkBLOQUEAR_REGISTRO = New System.Windows.Forms.CheckBox()
        Me.cboFORMATORFID = New Secullum.ControlsNet.secCOMBOBOX()
        Me.lblFORMATORFID = New System.Windows.Forms.Label()
        Me.cboNPROVISORIO = New Secullum.ControlsNet.secCOMBOBOX()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtSENHA = New Secullum.ControlsNet.secTEXT()
        Me.txtUSUARIO = New Secullum.ControlsNet.secTEXT()
        Me.lblSENHA = New System.Windows.Forms.Label()
        Me.lblUSUARIO = New System.Windows.Forms.Label()
        Me.nudDigitosBarras = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkHabilitarComunicacaoViaUSB = New System.Windows.Forms.CheckBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtNSR = New Secullum.ControlsNet.secTEXT()
        Me.txtCHAVECOMUNICACAO = New Secullum.ControlsNet.secTEXT()
        Me.txtENDERECOIP = New Secullum.ControlsNet.secTEXT()
        Me.txtPORTA = New Secullum.ControlsNet.secTEXT()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboTIPOCOMUNICACAO = New Secullum.ControlsNet.secCOMBOBOX()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.chkVERAO = New System.Windows.Forms.CheckBox()
        Me.btnVERAO_FIM = New Secullum.ControlsNet.secFLATBOTAO()
        Me.mskVERAO_FIM = New Secullum.ControlsNet.secMASKED()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnVERAO_INI = New Secullum.ControlsNet.secFLATBOTAO()
        Me.mskVERAO_INI = New Secullum.ControlsNet.secMASKED()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbcCONFIGS = New System.Windows.Forms.TabControl()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpSTATUS.SuspendLayout()
        CType(Me.dgvSTATUS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpGERAL.SuspendLayout()
        CType(Me.nudDigitosBarras, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbcCONFIGS.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(50, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(260, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Configurações do Equipamento"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = My.Resources.Resources.iEQUIPS
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'btnCONCLUIR
        '
        Me.btnCONCLUIR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCONCLUIR.Location = New System.Drawing.Point(12, 630)
        Me.btnCONCLUIR.Name = "btnCONCLUIR"
        Me.btnCONCLUIR.Size = New System.Drawing.Size(75, 20)
        Me.btnCONCLUIR.TabIndex = 20
        Me.btnCONCLUIR.Text = "Concluir"
        Me.btnCONCLUIR.UseVisualStyleBackColor = True
        '
        'btnFECHAR
        '
        Me.btnFECHAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFECHAR.Location = New System.Drawing.Point(93, 630)
        Me.btnFECHAR.Name = "btnFECHAR"
        Me.btnFECHAR.Size = New System.Drawing.Size(75, 20)
        Me.btnFECHAR.TabIndex = 21
        Me.btnFECHAR.Text = "Fechar"
        Me.btnFECHAR.UseVisualStyleBackColor = True
        '
        'mc
        '
        Me.mc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.mc.Location = New System.Drawing.Point(598, 453)
        Me.mc.Name = "mc"
        Me.mc.TabIndex = 134
        Me.mc.Visible = False
        '
        'btnENVIAR
        '
        Me.btnENVIAR.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnENVIAR.FlatAppearance.BorderSize = 0
        Me.btnENVIAR.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.btnENVIAR.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnENVIAR.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnENVIAR.Image = My.Resources.Resources.enviar
        Me.btnENVIAR.Location = New System.Drawing.Point(482, 12)
        Me.btnENVIAR.Name = "btnENVIAR"
        Me.btnENVIAR.Size = New System.Drawing.Size(104, 32)
        Me.btnENVIAR.TabIndex = 1
        Me.btnENVIAR.TabStop = False
        Me.btnENVIAR.Text = "Enviar"
        Me.btnENVIAR.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnENVIAR.UseVisualStyleBackColor = True
        '
        'tbpSTATUS
        '
        Me.tbpSTATUS.Controls.Add(Me.lnkSTATUS)
        Me.tbpSTATUS.Controls.Add(Me.Label12)
        Me.tbpSTATUS.Controls.Add(Me.dgvSTATUS)
        Me.tbpSTATUS.Location = New System.Drawing.Point(4, 22)
        Me.tbpSTATUS.Name = "tbpSTATUS"
        Me.tbpSTATUS.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpSTATUS.Size = New System.Drawing.Size(570, 534)
        Me.tbpSTATUS.TabIndex = 4
        Me.tbpSTATUS.Text = "Status de Comunicação"
        Me.tbpSTATUS.UseVisualStyleBackColor = True
        '
        'lnkSTATUS
        '
        Me.lnkSTATUS.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkSTATUS.AutoSize = True
        Me.lnkSTATUS.Location = New System.Drawing.Point(7, 448)
        Me.lnkSTATUS.Name = "lnkSTATUS"
        Me.lnkSTATUS.Size = New System.Drawing.Size(78, 13)
        Me.lnkSTATUS.TabIndex = 2
        Me.lnkSTATUS.TabStop = True
        Me.lnkSTATUS.Text = "Listar Status"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 7)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(43, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Status"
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
        Me.dgvSTATUS.Location = New System.Drawing.Point(9, 23)
        Me.dgvSTATUS.Name = "dgvSTATUS"
        Me.dgvSTATUS.ReadOnly = True
        Me.dgvSTATUS.RowHeadersVisible = False
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.dgvSTATUS.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvSTATUS.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvSTATUS.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.dgvSTATUS.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSTATUS.Size = New System.Drawing.Size(548, 420)
        Me.dgvSTATUS.TabIndex = 1
        '
        'tbpGERAL
        '
        Me.tbpGERAL.Controls.Add(Me.chkBLOQUEAR_REGISTRO)
        Me.tbpGERAL.Controls.Add(Me.cboFORMATORFID)
        Me.tbpGERAL.Controls.Add(Me.lblFORMATORFID)
        Me.tbpGERAL.Controls.Add(Me.cboNPROVISORIO)
        Me.tbpGERAL.Controls.Add(Me.Label8)
        Me.tbpGERAL.Controls.Add(Me.txtSENHA)
        Me.tbpGERAL.Controls.Add(Me.txtUSUARIO)
        Me.tbpGERAL.Controls.Add(Me.lblSENHA)
        Me.tbpGERAL.Controls.Add(Me.lblUSUARIO)
        Me.tbpGERAL.Controls.Add(Me.nudDigitosBarras)
        Me.tbpGERAL.Controls.Add(Me.Label7)
        Me.tbpGERAL.Controls.Add(Me.chkHabilitarComunicacaoViaUSB)
        Me.tbpGERAL.Controls.Add(Me.Label19)
        Me.tbpGERAL.Controls.Add(Me.Label17)
        Me.tbpGERAL.Controls.Add(Me.Label18)
        Me.tbpGERAL.Controls.Add(Me.txtNSR)
        Me.tbpGERAL.Controls.Add(Me.txtCHAVECOMUNICACAO)
        Me.tbpGERAL.Controls.Add(Me.txtENDERECOIP)
        Me.tbpGERAL.Controls.Add(Me.txtPORTA)
        Me.tbpGERAL.Controls.Add(Me.Label6)
        Me.tbpGERAL.Controls.Add(Me.Label5)
        Me.tbpGERAL.Controls.Add(Me.Label2)
        Me.tbpGERAL.Controls.Add(Me.cboTIPOCOMUNICACAO)
        Me.tbpGERAL.Controls.Add(Me.Label15)
        Me.tbpGERAL.Controls.Add(Me.Label14)
        Me.tbpGERAL.Controls.Add(Me.chkVERAO)
        Me.tbpGERAL.Controls.Add(Me.btnVERAO_FIM)
        Me.tbpGERAL.Controls.Add(Me.mskVERAO_FIM)
        Me.tbpGERAL.Controls.Add(Me.Label4)
        Me.tbpGERAL.Controls.Add(Me.btnVERAO_INI)
        Me.tbpGERAL.Controls.Add(Me.mskVERAO_INI)
        Me.tbpGERAL.Controls.Add(Me.Label3)
        Me.tbpGERAL.Location = New System.Drawing.Point(4, 22)
        Me.tbpGERAL.Name = "tbpGERAL"
        Me.tbpGERAL.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpGERAL.Size = New System.Drawing.Size(570, 534)
        Me.tbpGERAL.TabIndex = 1
        Me.tbpGERAL.Text = "Geral"
        Me.tbpGERAL.UseVisualStyleBackColor = True
        '
        'chkBLOQUEAR_REGISTRO
        '
        Me.chkBLOQUEAR_REGISTRO.AutoSize = True
        Me.chkBLOQUEAR_REGISTRO.Location = New System.Drawing.Point(42, 494)
        Me.chkBLOQUEAR_REGISTRO.Name = "chkBLOQUEAR_REGISTRO"
        Me.chkBLOQUEAR_REGISTRO.Size = New System.Drawing.Size(245, 17)
        Me.chkBLOQUEAR_REGISTRO.TabIndex = 29
        Me.chkBLOQUEAR_REGISTRO.TabStop = False
        Me.chkBLOQUEAR_REGISTRO.Text = "Bloquear registro de ponto via teclado"
        Me.chkBLOQUEAR_REGISTRO.UseVisualStyleBackColor = True
        '
        'cboFORMATORFID
        '
        Me.cboFORMATORFID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFORMATORFID.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cboFORMATORFID.FormattingEnabled = True
        Me.cboFORMATORFID.Location = New System.Drawing.Point(237, 455)
        Me.cboFORMATORFID.Name = "cboFORMATORFID"
        Me.cboFORMATORFID.Size = New System.Drawing.Size(150, 21)
        Me.cboFORMATORFID.TabIndex = 17
        Me.cboFORMATORFID.Visible = False
        '
        'lblFORMATORFID
        '
        Me.lblFORMATORFID.AutoSize = True
        Me.lblFORMATORFID.Location = New System.Drawing.Point(39, 463)
        Me.lblFORMATORFID.Name = "lblFORMATORFID"
        Me.lblFORMATORFID.Size = New System.Drawing.Size(86, 13)
        Me.lblFORMATORFID.TabIndex = 28
        Me.lblFORMATORFID.Text = "Formato RFID"
        Me.lblFORMATORFID.Visible = False
        '
        'cboNPROVISORIO
        '
        Me.cboNPROVISORIO.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNPROVISORIO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cboNPROVISORIO.FormattingEnabled = True
        Me.cboNPROVISORIO.Location = New System.Drawing.Point(237, 426)
        Me.cboNPROVISORIO.Name = "cboNPROVISORIO"
        Me.cboNPROVISORIO.Size = New System.Drawing.Size(150, 21)
        Me.cboNPROVISORIO.TabIndex = 16
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(39, 434)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(127, 13)
        Me.Label8.TabIndex = 26
        Me.Label8.Text = "Campo Nº Provisório"
        '
        'txtSENHA
        '
        Me.txtSENHA.AutoTab = True
        Me.txtSENHA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtSENHA.Location = New System.Drawing.Point(237, 155)
        Me.txtSENHA.MaxLength = 25
        Me.txtSENHA.Name = "txtSENHA"
        Me.txtSENHA.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSENHA.Size = New System.Drawing.Size(150, 21)
        Me.txtSENHA.TabIndex = 6
        '
        'txtUSUARIO
        '
        Me.txtUSUARIO.AutoTab = True
        Me.txtUSUARIO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtUSUARIO.Location = New System.Drawing.Point(237, 128)
        Me.txtUSUARIO.MaxLength = 25
        Me.txtUSUARIO.Name = "txtUSUARIO"
        Me.txtUSUARIO.Size = New System.Drawing.Size(150, 21)
        Me.txtUSUARIO.TabIndex = 5
        '
        'lblSENHA
        '
        Me.lblSENHA.AutoSize = True
        Me.lblSENHA.Location = New System.Drawing.Point(39, 163)
        Me.lblSENHA.Name = "lblSENHA"
        Me.lblSENHA.Size = New System.Drawing.Size(43, 13)
        Me.lblSENHA.TabIndex = 25
        Me.lblSENHA.Text = "Senha"
        '
        'lblUSUARIO
        '
        Me.lblUSUARIO.AutoSize = True
        Me.lblUSUARIO.Location = New System.Drawing.Point(39, 136)
        Me.lblUSUARIO.Name = "lblUSUARIO"
        Me.lblUSUARIO.Size = New System.Drawing.Size(50, 13)
        Me.lblUSUARIO.TabIndex = 23
        Me.lblUSUARIO.Text = "Usuário"
        '
        'nudDigitosBarras
        '
        Me.nudDigitosBarras.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.nudDigitosBarras.Location = New System.Drawing.Point(237, 397)
        Me.nudDigitosBarras.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.nudDigitosBarras.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudDigitosBarras.Name = "nudDigitosBarras"
        Me.nudDigitosBarras.Size = New System.Drawing.Size(89, 21)
        Me.nudDigitosBarras.TabIndex = 15
        Me.nudDigitosBarras.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(39, 405)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(118, 13)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Dígitos para Barras"
        '
        'chkHabilitarComunicacaoViaUSB
        '
        Me.chkHabilitarComunicacaoViaUSB.AutoSize = True
        Me.chkHabilitarComunicacaoViaUSB.Location = New System.Drawing.Point(237, 215)
        Me.chkHabilitarComunicacaoViaUSB.Name = "chkHabilitarComunicacaoViaUSB"
        Me.chkHabilitarComunicacaoViaUSB.Size = New System.Drawing.Size(256, 17)
        Me.chkHabilitarComunicacaoViaUSB.TabIndex = 8
        Me.chkHabilitarComunicacaoViaUSB.TabStop = False
        Me.chkHabilitarComunicacaoViaUSB.Text = "Habilitar opção de comunicação via USB"
        Me.chkHabilitarComunicacaoViaUSB.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(21, 353)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(50, 13)
        Me.Label19.TabIndex = 17
        Me.Label19.Text = "Outros"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(21, 240)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(118, 13)
        Me.Label17.TabIndex = 9
        Me.Label17.Text = "Horário de Verão"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(21, 22)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(156, 13)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Dados de comunicação"
        '
        'txtNSR
        '
        Me.txtNSR.AutoTab = True
        Me.txtNSR.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtNSR.Location = New System.Drawing.Point(237, 369)
        Me.txtNSR.MaxLength = 9
        Me.txtNSR.Name = "txtNSR"
        Me.txtNSR.Size = New System.Drawing.Size(89, 21)
        Me.txtNSR.TabIndex = 14
        '
        'txtCHAVECOMUNICACAO
        '
        Me.txtCHAVECOMUNICACAO.AutoTab = True
        Me.txtCHAVECOMUNICACAO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtCHAVECOMUNICACAO.Location = New System.Drawing.Point(237, 184)
        Me.txtCHAVECOMUNICACAO.MaxLength = 9
        Me.txtCHAVECOMUNICACAO.Name = "txtCHAVECOMUNICACAO"
        Me.txtCHAVECOMUNICACAO.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtCHAVECOMUNICACAO.Size = New System.Drawing.Size(89, 21)
        Me.txtCHAVECOMUNICACAO.TabIndex = 7
        '
        'txtENDERECOIP
        '
        Me.txtENDERECOIP.AutoTab = True
        Me.txtENDERECOIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtENDERECOIP.Location = New System.Drawing.Point(237, 99)
        Me.txtENDERECOIP.MaxLength = 100
        Me.txtENDERECOIP.Name = "txtENDERECOIP"
        Me.txtENDERECOIP.Size = New System.Drawing.Size(150, 21)
        Me.txtENDERECOIP.TabIndex = 4
        '
        'txtPORTA
        '
        Me.txtPORTA.AutoTab = True
        Me.txtPORTA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtPORTA.Location = New System.Drawing.Point(237, 72)
        Me.txtPORTA.MaxLength = 5
        Me.txtPORTA.Name = "txtPORTA"
        Me.txtPORTA.Size = New System.Drawing.Size(89, 21)
        Me.txtPORTA.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(39, 377)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(95, 13)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Último NSR lido"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(39, 192)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(143, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Chave de Comunicação"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(39, 107)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Endereço IP"
        '
        'cboTIPOCOMUNICACAO
        '
        Me.cboTIPOCOMUNICACAO.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTIPOCOMUNICACAO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.cboTIPOCOMUNICACAO.FormattingEnabled = True
        Me.cboTIPOCOMUNICACAO.Location = New System.Drawing.Point(237, 45)
        Me.cboTIPOCOMUNICACAO.Name = "cboTIPOCOMUNICACAO"
        Me.cboTIPOCOMUNICACAO.Size = New System.Drawing.Size(150, 21)
        Me.cboTIPOCOMUNICACAO.TabIndex = 2
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(39, 53)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(84, 13)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "Comunicação"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(39, 80)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(64, 13)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "Porta TCP"
        '
        'chkVERAO
        '
        Me.chkVERAO.AutoSize = True
        Me.chkVERAO.Location = New System.Drawing.Point(42, 270)
        Me.chkVERAO.Name = "chkVERAO"
        Me.chkVERAO.Size = New System.Drawing.Size(174, 17)
        Me.chkVERAO.TabIndex = 9
        Me.chkVERAO.TabStop = False
        Me.chkVERAO.Text = "Habilitar Horário de Verão"
        Me.chkVERAO.UseVisualStyleBackColor = True
        '
        'btnVERAO_FIM
        '
        Me.btnVERAO_FIM.BackColor = System.Drawing.Color.Transparent
        Me.btnVERAO_FIM.BackgroundImage = CType(resources.GetObject("btnVERAO_FIM.BackgroundImage"), System.Drawing.Image)
        Me.btnVERAO_FIM.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnVERAO_FIM.Enabled = False
        Me.btnVERAO_FIM.FlatAppearance.BorderSize = 0
        Me.btnVERAO_FIM.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.btnVERAO_FIM.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnVERAO_FIM.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVERAO_FIM.Location = New System.Drawing.Point(317, 324)
        Me.btnVERAO_FIM.Name = "btnVERAO_FIM"
        Me.btnVERAO_FIM.Size = New System.Drawing.Size(21, 21)
        Me.btnVERAO_FIM.TabIndex = 13
        Me.btnVERAO_FIM.TabStop = False
        Me.btnVERAO_FIM.UseVisualStyleBackColor = False
        '
        'mskVERAO_FIM
        '
        Me.mskVERAO_FIM.Enabled = False
        Me.mskVERAO_FIM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.mskVERAO_FIM.Location = New System.Drawing.Point(237, 324)
        Me.mskVERAO_FIM.Mask = "##/##/####"
        Me.mskVERAO_FIM.Name = "mskVERAO_FIM"
        Me.mskVERAO_FIM.Size = New System.Drawing.Size(74, 21)
        Me.mskVERAO_FIM.TabIndex = 12
        Me.mskVERAO_FIM.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.mskVERAO_FIM.ValidatingType = GetType(Date)
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(58, 327)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(110, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Horário Verão Fim"
        '
        'btnVERAO_INI
        '
        Me.btnVERAO_INI.BackColor = System.Drawing.Color.Transparent
        Me.btnVERAO_INI.BackgroundImage = CType(resources.GetObject("btnVERAO_INI.BackgroundImage"), System.Drawing.Image)
        Me.btnVERAO_INI.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnVERAO_INI.Enabled = False
        Me.btnVERAO_INI.FlatAppearance.BorderSize = 0
        Me.btnVERAO_INI.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.btnVERAO_INI.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnVERAO_INI.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVERAO_INI.Location = New System.Drawing.Point(317, 297)
        Me.btnVERAO_INI.Name = "btnVERAO_INI"
        Me.btnVERAO_INI.Size = New System.Drawing.Size(21, 21)
        Me.btnVERAO_INI.TabIndex = 11
        Me.btnVERAO_INI.TabStop = False
        Me.btnVERAO_INI.UseVisualStyleBackColor = False
        '
        'mskVERAO_INI
        '
        Me.mskVERAO_INI.Enabled = False
        Me.mskVERAO_INI.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.mskVERAO_INI.Location = New System.Drawing.Point(237, 297)
        Me.mskVERAO_INI.Mask = "##/##/####"
        Me.mskVERAO_INI.Name = "mskVERAO_INI"
        Me.mskVERAO_INI.Size = New System.Drawing.Size(74, 21)
        Me.mskVERAO_INI.TabIndex = 10
        Me.mskVERAO_INI.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePromptAndLiterals
        Me.mskVERAO_INI.ValidatingType = GetType(Date)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(58, 300)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(121, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Horário Verão Início"
        '
        'tbcCONFIGS
        '
        Me.tbcCONFIGS.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcCONFIGS.Controls.Add(Me.tbpGERAL)
        Me.tbcCONFIGS.Controls.Add(Me.tbpSTATUS)
        Me.tbcCONFIGS.Location = New System.Drawing.Point(12, 59)
        Me.tbcCONFIGS.Name = "tbcCONFIGS"
        Me.tbcCONFIGS.SelectedIndex = 0
        Me.tbcCONFIGS.Size = New System.Drawing.Size(578, 560)
        Me.tbcCONFIGS.TabIndex = 2
        '
        'frmCONFIG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(602, 662)
        Me.Controls.Add(Me.btnENVIAR)
        Me.Controls.Add(Me.mc)
        Me.Controls.Add(Me.btnFECHAR)
        Me.Controls.Add(Me.tbcCONFIGS)
        Me.Controls.Add(Me.btnCONCLUIR)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmCONFIG"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configurações - Rep iDX"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpSTATUS.ResumeLayout(False)
        Me.tbpSTATUS.PerformLayout()
        CType(Me.dgvSTATUS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpGERAL.ResumeLayout(False)
        Me.tbpGERAL.PerformLayout()
        CType(Me.nudDigitosBarras, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbcCONFIGS.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnCONCLUIR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents btnFECHAR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents mc As System.Windows.Forms.MonthCalendar
    Friend WithEvents btnENVIAR As Secullum.ControlsNet.secFLATBOTAO
    Friend WithEvents tbpSTATUS As System.Windows.Forms.TabPage
    Friend WithEvents lnkSTATUS As System.Windows.Forms.LinkLabel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents dgvSTATUS As System.Windows.Forms.DataGridView
    Friend WithEvents tbpGERAL As System.Windows.Forms.TabPage
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtNSR As Secullum.ControlsNet.secTEXT
    Friend WithEvents txtCHAVECOMUNICACAO As Secullum.ControlsNet.secTEXT
    Friend WithEvents txtENDERECOIP As Secullum.ControlsNet.secTEXT
    Friend WithEvents txtPORTA As Secullum.ControlsNet.secTEXT
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboTIPOCOMUNICACAO As Secullum.ControlsNet.secCOMBOBOX
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents chkVERAO As System.Windows.Forms.CheckBox
    Friend WithEvents btnVERAO_FIM As Secullum.ControlsNet.secFLATBOTAO
    Friend WithEvents mskVERAO_FIM As Secullum.ControlsNet.secMASKED
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnVERAO_INI As Secullum.ControlsNet.secFLATBOTAO
    Friend WithEvents mskVERAO_INI As Secullum.ControlsNet.secMASKED
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbcCONFIGS As System.Windows.Forms.TabControl
    Friend WithEvents chkHabilitarComunicacaoViaUSB As System.Windows.Forms.CheckBox
    Friend WithEvents nudDigitosBarras As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSENHA As Secullum.ControlsNet.secTEXT
    Friend WithEvents txtUSUARIO As Secullum.ControlsNet.secTEXT
    Friend WithEvents lblSENHA As System.Windows.Forms.Label
    Friend WithEvents lblUSUARIO As System.Windows.Forms.Label
    Friend WithEvents cboNPROVISORIO As Secullum.ControlsNet.secCOMBOBOX
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cboFORMATORFID As Secullum.ControlsNet.secCOMBOBOX
    Friend WithEvents lblFORMATORFID As System.Windows.Forms.Label
    Friend WithEvents chkBLOQUEAR_REGISTRO As System.Windows.Forms.CheckBox
End Class

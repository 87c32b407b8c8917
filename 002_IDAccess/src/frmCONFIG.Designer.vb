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

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCONFIG))
        Me.Label11 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.btnCancelar = New Secullum.ControlsNet.secBOTAO()
        Me.btnCONCLUIR = New Secullum.ControlsNet.secBOTAO()
        Me.pnlCOMUNICACAO = New Secullum.ControlsNet.secPANEL()
        Me.lblCOMUNICANDO = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.btnENVIAR = New Secullum.ControlsNet.secFLATBOTAO()
        Me.btnRECEBER = New Secullum.ControlsNet.secFLATBOTAO()
        Me.SecPANEL1 = New Secullum.ControlsNet.secPANEL()
        Me.lblULTIMO_REGISTRO_LIDO = New System.Windows.Forms.Label()
        Me.txtULTIMO_REGISTRO_LIDO = New Secullum.ControlsNet.secTEXT()
        Me.txtIP = New Secullum.ControlsNet.secTEXT()
        Me.txtSENHA = New Secullum.ControlsNet.secTEXT()
        Me.lblSENHA = New System.Windows.Forms.Label()
        Me.lblREDE = New System.Windows.Forms.Label()
        Me.txtUSUARIO = New Secullum.ControlsNet.secTEXT()
        Me.lblUSUARIO = New System.Windows.Forms.Label()
        Me.txtGATEWAY = New Secullum.ControlsNet.secTEXT()
        Me.lblGATEWAY = New System.Windows.Forms.Label()
        Me.txtMASCARA = New Secullum.ControlsNet.secTEXT()
        Me.lblMASCARA = New System.Windows.Forms.Label()
        Me.txtPORTA = New Secullum.ControlsNet.secTEXT()
        Me.lblPORTA = New System.Windows.Forms.Label()
        Me.lblIP = New System.Windows.Forms.Label()
        Me.chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA = New System.Windows.Forms.CheckBox()
        Me.lblOUTROS = New System.Windows.Forms.Label()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCOMUNICACAO.SuspendLayout()
        Me.SecPANEL1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(52, 21)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(260, 18)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Configurações do Equipamento"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 175
        Me.PictureBox2.TabStop = False
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.Location = New System.Drawing.Point(102, 385)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(84, 20)
        Me.btnCancelar.TabIndex = 6
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnCONCLUIR
        '
        Me.btnCONCLUIR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCONCLUIR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCONCLUIR.Location = New System.Drawing.Point(12, 385)
        Me.btnCONCLUIR.Name = "btnCONCLUIR"
        Me.btnCONCLUIR.Size = New System.Drawing.Size(84, 20)
        Me.btnCONCLUIR.TabIndex = 5
        Me.btnCONCLUIR.Text = "Concluir"
        Me.btnCONCLUIR.UseVisualStyleBackColor = True
        '
        'pnlCOMUNICACAO
        '
        Me.pnlCOMUNICACAO.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.pnlCOMUNICACAO.Controls.Add(Me.lblCOMUNICANDO)
        Me.pnlCOMUNICACAO.Controls.Add(Me.ProgressBar1)
        Me.pnlCOMUNICACAO.Location = New System.Drawing.Point(461, 50)
        Me.pnlCOMUNICACAO.Name = "pnlCOMUNICACAO"
        Me.pnlCOMUNICACAO.Size = New System.Drawing.Size(294, 98)
        Me.pnlCOMUNICACAO.TabIndex = 4
        Me.pnlCOMUNICACAO.Visible = False
        '
        'lblCOMUNICANDO
        '
        Me.lblCOMUNICANDO.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCOMUNICANDO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.lblCOMUNICANDO.Location = New System.Drawing.Point(3, 7)
        Me.lblCOMUNICANDO.Name = "lblCOMUNICANDO"
        Me.lblCOMUNICANDO.Size = New System.Drawing.Size(288, 48)
        Me.lblCOMUNICANDO.TabIndex = 0
        Me.lblCOMUNICANDO.Text = "Comunicando"
        Me.lblCOMUNICANDO.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(22, 58)
        Me.ProgressBar1.MarqueeAnimationSpeed = 50
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(250, 19)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 1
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
        Me.btnENVIAR.Location = New System.Drawing.Point(395, 12)
        Me.btnENVIAR.Name = "btnENVIAR"
        Me.btnENVIAR.Size = New System.Drawing.Size(104, 32)
        Me.btnENVIAR.TabIndex = 1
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
        Me.btnRECEBER.Location = New System.Drawing.Point(505, 12)
        Me.btnRECEBER.Name = "btnRECEBER"
        Me.btnRECEBER.Size = New System.Drawing.Size(104, 32)
        Me.btnRECEBER.TabIndex = 2
        Me.btnRECEBER.TabStop = False
        Me.btnRECEBER.Text = "Receber"
        Me.btnRECEBER.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRECEBER.UseVisualStyleBackColor = True
        '
        'SecPANEL1
        '
        Me.SecPANEL1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SecPANEL1.BackColor = System.Drawing.Color.White
        Me.SecPANEL1.Controls.Add(Me.lblOUTROS)
        Me.SecPANEL1.Controls.Add(Me.chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA)
        Me.SecPANEL1.Controls.Add(Me.lblULTIMO_REGISTRO_LIDO)
        Me.SecPANEL1.Controls.Add(Me.txtULTIMO_REGISTRO_LIDO)
        Me.SecPANEL1.Controls.Add(Me.txtIP)
        Me.SecPANEL1.Controls.Add(Me.txtSENHA)
        Me.SecPANEL1.Controls.Add(Me.lblSENHA)
        Me.SecPANEL1.Controls.Add(Me.lblREDE)
        Me.SecPANEL1.Controls.Add(Me.txtUSUARIO)
        Me.SecPANEL1.Controls.Add(Me.lblUSUARIO)
        Me.SecPANEL1.Controls.Add(Me.txtGATEWAY)
        Me.SecPANEL1.Controls.Add(Me.lblGATEWAY)
        Me.SecPANEL1.Controls.Add(Me.txtMASCARA)
        Me.SecPANEL1.Controls.Add(Me.lblMASCARA)
        Me.SecPANEL1.Controls.Add(Me.txtPORTA)
        Me.SecPANEL1.Controls.Add(Me.lblPORTA)
        Me.SecPANEL1.Controls.Add(Me.lblIP)
        Me.SecPANEL1.Location = New System.Drawing.Point(12, 59)
        Me.SecPANEL1.Name = "SecPANEL1"
        Me.SecPANEL1.Size = New System.Drawing.Size(597, 313)
        Me.SecPANEL1.TabIndex = 3
        '
        'lblULTIMO_REGISTRO_LIDO
        '
        Me.lblULTIMO_REGISTRO_LIDO.AutoSize = True
        Me.lblULTIMO_REGISTRO_LIDO.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblULTIMO_REGISTRO_LIDO.Location = New System.Drawing.Point(40, 249)
        Me.lblULTIMO_REGISTRO_LIDO.Name = "lblULTIMO_REGISTRO_LIDO"
        Me.lblULTIMO_REGISTRO_LIDO.Size = New System.Drawing.Size(121, 13)
        Me.lblULTIMO_REGISTRO_LIDO.TabIndex = 13
        Me.lblULTIMO_REGISTRO_LIDO.Text = "Último Registro Lido"
        '
        'txtULTIMO_REGISTRO_LIDO
        '
        Me.txtULTIMO_REGISTRO_LIDO.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtULTIMO_REGISTRO_LIDO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtULTIMO_REGISTRO_LIDO.Location = New System.Drawing.Point(245, 241)
        Me.txtULTIMO_REGISTRO_LIDO.MaxLength = 9
        Me.txtULTIMO_REGISTRO_LIDO.Name = "txtULTIMO_REGISTRO_LIDO"
        Me.txtULTIMO_REGISTRO_LIDO.Size = New System.Drawing.Size(100, 21)
        Me.txtULTIMO_REGISTRO_LIDO.TabIndex = 14
        '
        'txtIP
        '
        Me.txtIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtIP.Location = New System.Drawing.Point(245, 43)
        Me.txtIP.MaxLength = 15
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(160, 21)
        Me.txtIP.TabIndex = 2
        '
        'txtSENHA
        '
        Me.txtSENHA.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSENHA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtSENHA.Location = New System.Drawing.Point(245, 214)
        Me.txtSENHA.MaxLength = 10
        Me.txtSENHA.Name = "txtSENHA"
        Me.txtSENHA.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSENHA.Size = New System.Drawing.Size(160, 21)
        Me.txtSENHA.TabIndex = 12
        Me.txtSENHA.Text = "admin"
        '
        'lblSENHA
        '
        Me.lblSENHA.AutoSize = True
        Me.lblSENHA.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSENHA.Location = New System.Drawing.Point(40, 222)
        Me.lblSENHA.Name = "lblSENHA"
        Me.lblSENHA.Size = New System.Drawing.Size(43, 13)
        Me.lblSENHA.TabIndex = 11
        Me.lblSENHA.Text = "Senha"
        '
        'lblREDE
        '
        Me.lblREDE.AutoSize = True
        Me.lblREDE.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblREDE.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.lblREDE.Location = New System.Drawing.Point(14, 16)
        Me.lblREDE.Name = "lblREDE"
        Me.lblREDE.Size = New System.Drawing.Size(39, 13)
        Me.lblREDE.TabIndex = 0
        Me.lblREDE.Text = "Rede"
        '
        'txtUSUARIO
        '
        Me.txtUSUARIO.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUSUARIO.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtUSUARIO.Location = New System.Drawing.Point(245, 187)
        Me.txtUSUARIO.MaxLength = 50
        Me.txtUSUARIO.Name = "txtUSUARIO"
        Me.txtUSUARIO.Size = New System.Drawing.Size(160, 21)
        Me.txtUSUARIO.TabIndex = 10
        Me.txtUSUARIO.Text = "admin"
        '
        'lblUSUARIO
        '
        Me.lblUSUARIO.AutoSize = True
        Me.lblUSUARIO.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUSUARIO.Location = New System.Drawing.Point(40, 195)
        Me.lblUSUARIO.Name = "lblUSUARIO"
        Me.lblUSUARIO.Size = New System.Drawing.Size(50, 13)
        Me.lblUSUARIO.TabIndex = 9
        Me.lblUSUARIO.Text = "Usuário"
        '
        'txtGATEWAY
        '
        Me.txtGATEWAY.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGATEWAY.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtGATEWAY.Location = New System.Drawing.Point(245, 124)
        Me.txtGATEWAY.MaxLength = 15
        Me.txtGATEWAY.Name = "txtGATEWAY"
        Me.txtGATEWAY.Size = New System.Drawing.Size(160, 21)
        Me.txtGATEWAY.TabIndex = 8
        '
        'lblGATEWAY
        '
        Me.lblGATEWAY.AutoSize = True
        Me.lblGATEWAY.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGATEWAY.Location = New System.Drawing.Point(40, 132)
        Me.lblGATEWAY.Name = "lblGATEWAY"
        Me.lblGATEWAY.Size = New System.Drawing.Size(57, 13)
        Me.lblGATEWAY.TabIndex = 7
        Me.lblGATEWAY.Text = "Gateway"
        '
        'txtMASCARA
        '
        Me.txtMASCARA.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMASCARA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtMASCARA.Location = New System.Drawing.Point(245, 97)
        Me.txtMASCARA.MaxLength = 15
        Me.txtMASCARA.Name = "txtMASCARA"
        Me.txtMASCARA.Size = New System.Drawing.Size(160, 21)
        Me.txtMASCARA.TabIndex = 6
        '
        'lblMASCARA
        '
        Me.lblMASCARA.AutoSize = True
        Me.lblMASCARA.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMASCARA.Location = New System.Drawing.Point(40, 105)
        Me.lblMASCARA.Name = "lblMASCARA"
        Me.lblMASCARA.Size = New System.Drawing.Size(124, 13)
        Me.lblMASCARA.TabIndex = 5
        Me.lblMASCARA.Text = "Máscara de Subrede"
        '
        'txtPORTA
        '
        Me.txtPORTA.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPORTA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.txtPORTA.Location = New System.Drawing.Point(245, 70)
        Me.txtPORTA.MaxLength = 5
        Me.txtPORTA.Name = "txtPORTA"
        Me.txtPORTA.Size = New System.Drawing.Size(62, 21)
        Me.txtPORTA.TabIndex = 4
        Me.txtPORTA.Text = "80"
        '
        'lblPORTA
        '
        Me.lblPORTA.AutoSize = True
        Me.lblPORTA.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPORTA.Location = New System.Drawing.Point(40, 78)
        Me.lblPORTA.Name = "lblPORTA"
        Me.lblPORTA.Size = New System.Drawing.Size(37, 13)
        Me.lblPORTA.TabIndex = 3
        Me.lblPORTA.Text = "Porta"
        '
        'lblIP
        '
        Me.lblIP.AutoSize = True
        Me.lblIP.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIP.Location = New System.Drawing.Point(40, 51)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(19, 13)
        Me.lblIP.TabIndex = 1
        Me.lblIP.Text = "IP"
        '
        'chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA
        '
        Me.chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.AutoSize = True
        Me.chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.Location = New System.Drawing.Point(43, 274)
        Me.chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.Name = "chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA"
        Me.chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.Size = New System.Drawing.Size(487, 17)
        Me.chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.TabIndex = 15
        Me.chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.TabStop = False
        Me.chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.Text = "Usar Nº Provisório para cadastro de cartões de proximidade Wiegand (Área, ID)"
        Me.chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA.UseVisualStyleBackColor = True
        '
        'lblOUTROS
        '
        Me.lblOUTROS.AutoSize = True
        Me.lblOUTROS.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblOUTROS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.lblOUTROS.Location = New System.Drawing.Point(14, 166)
        Me.lblOUTROS.Name = "lblOUTROS"
        Me.lblOUTROS.Size = New System.Drawing.Size(50, 13)
        Me.lblOUTROS.TabIndex = 111
        Me.lblOUTROS.Text = "Outros"
        '
        'frmCONFIG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(621, 417)
        Me.Controls.Add(Me.pnlCOMUNICACAO)
        Me.Controls.Add(Me.SecPANEL1)
        Me.Controls.Add(Me.btnENVIAR)
        Me.Controls.Add(Me.btnRECEBER)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnCONCLUIR)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmCONFIG"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "#Configurações - iDAccess"
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCOMUNICACAO.ResumeLayout(False)
        Me.SecPANEL1.ResumeLayout(False)
        Me.SecPANEL1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents btnCancelar As Secullum.ControlsNet.secBOTAO
    Friend WithEvents btnCONCLUIR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents pnlCOMUNICANDO As Secullum.ControlsNet.secPANEL
    Friend WithEvents btnCANCELAR_OP As Secullum.ControlsNet.secBOTAO
    Friend WithEvents prbCOMUNICANDO As System.Windows.Forms.ProgressBar
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents btnENVIAR As Secullum.ControlsNet.secFLATBOTAO
    Friend WithEvents btnRECEBER As Secullum.ControlsNet.secFLATBOTAO
    Friend WithEvents pnlCOMUNICACAO As Secullum.ControlsNet.secPANEL
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblCOMUNICANDO As System.Windows.Forms.Label
    Friend WithEvents SecPANEL1 As Secullum.ControlsNet.secPANEL
    Friend WithEvents txtUSUARIO As Secullum.ControlsNet.secTEXT
    Friend WithEvents lblUSUARIO As System.Windows.Forms.Label
    Friend WithEvents txtGATEWAY As Secullum.ControlsNet.secTEXT
    Friend WithEvents lblGATEWAY As System.Windows.Forms.Label
    Friend WithEvents txtMASCARA As Secullum.ControlsNet.secTEXT
    Friend WithEvents lblMASCARA As System.Windows.Forms.Label
    Friend WithEvents txtPORTA As Secullum.ControlsNet.secTEXT
    Friend WithEvents lblPORTA As System.Windows.Forms.Label
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents lblREDE As System.Windows.Forms.Label
    Friend WithEvents txtSENHA As Secullum.ControlsNet.secTEXT
    Friend WithEvents lblSENHA As System.Windows.Forms.Label
    Friend WithEvents txtIP As Secullum.ControlsNet.secTEXT
    Friend WithEvents txtULTIMO_REGISTRO_LIDO As Secullum.ControlsNet.secTEXT
    Friend WithEvents lblULTIMO_REGISTRO_LIDO As System.Windows.Forms.Label
    Friend WithEvents lblOUTROS As System.Windows.Forms.Label
    Friend WithEvents chkPERMITIR_NUMERO_PROVISORIO_COM_VIRGULA As System.Windows.Forms.CheckBox

End Class

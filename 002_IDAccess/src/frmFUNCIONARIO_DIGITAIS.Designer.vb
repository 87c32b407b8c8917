<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFUNCIONARIO_DIGITAIS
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFUNCIONARIO_DIGITAIS))
        Me.dgvGRADE = New System.Windows.Forms.DataGridView()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btnINCLUIR = New Secullum.ControlsNet.secBOTAO()
        Me.btnALTERAR = New Secullum.ControlsNet.secBOTAO()
        Me.btnEXCLUIR = New Secullum.ControlsNet.secBOTAO()
        Me.lblNOME = New System.Windows.Forms.Label()
        Me.pnlCAPTURA = New Secullum.ControlsNet.secPANEL()
        Me.pnlAVISO = New Secullum.ControlsNet.secPANEL()
        Me.lblAVISO = New System.Windows.Forms.Label()
        Me.btnAPAGAR_ULTIMA = New Secullum.ControlsNet.secFLATBOTAO()
        Me.btnAPAGAR_TODAS = New Secullum.ControlsNet.secFLATBOTAO()
        Me.pnlDIG_CAPS = New Secullum.ControlsNet.secPANEL()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.imgDIG_PRINC = New System.Windows.Forms.PictureBox()
        Me.cmdCAPTURAR = New Secullum.ControlsNet.secBOTAO()
        Me.cmdCAP_OK = New Secullum.ControlsNet.secBOTAO()
        Me.cmdCAP_FECHAR = New Secullum.ControlsNet.secBOTAO()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlEXCLUIR = New Secullum.ControlsNet.secPANEL()
        Me.btnEXC_OK = New Secullum.ControlsNet.secBOTAO()
        Me.btnEXC_FECHAR = New Secullum.ControlsNet.secBOTAO()
        Me.optEXC_ULTIMO = New System.Windows.Forms.RadioButton()
        Me.optEXC_TODAS = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pnlVER_DIGITAL = New Secullum.ControlsNet.secPANEL()
        Me.cmdPIC_FECHAR = New Secullum.ControlsNet.secBOTAO()
        Me.picVER_DIGITAL = New System.Windows.Forms.PictureBox()
        Me.btnFECHAR = New Secullum.ControlsNet.secBOTAO()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnCOM_ABRIR = New Secullum.ControlsNet.secBOTAO()
        Me.pnlCOMUNICAR = New Secullum.ControlsNet.secPANEL()
        Me.optCOM_RECEBER = New System.Windows.Forms.RadioButton()
        Me.btnCOM_OK = New Secullum.ControlsNet.secBOTAO()
        Me.btnCOM_FECHAR = New Secullum.ControlsNet.secBOTAO()
        Me.optCOM_ATUALIZAR = New System.Windows.Forms.RadioButton()
        Me.optCOM_EXCLUIR = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.pnlCOMUNICANDO = New Secullum.ControlsNet.secPANEL()
        Me.lblINFO = New System.Windows.Forms.Label()
        Me.btnCANCELAR_COMU = New Secullum.ControlsNet.secBOTAO()
        Me.prbCOMUNICANDO = New System.Windows.Forms.ProgressBar()
        CType(Me.dgvGRADE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCAPTURA.SuspendLayout()
        Me.pnlAVISO.SuspendLayout()
        CType(Me.imgDIG_PRINC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEXCLUIR.SuspendLayout()
        Me.pnlVER_DIGITAL.SuspendLayout()
        CType(Me.picVER_DIGITAL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCOMUNICAR.SuspendLayout()
        Me.pnlCOMUNICANDO.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvGRADE
        '
        Me.dgvGRADE.AllowUserToAddRows = False
        Me.dgvGRADE.AllowUserToDeleteRows = False
        Me.dgvGRADE.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvGRADE.BackgroundColor = System.Drawing.Color.White
        Me.dgvGRADE.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvGRADE.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Navy
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvGRADE.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvGRADE.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvGRADE.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(231, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvGRADE.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvGRADE.GridColor = System.Drawing.Color.FromArgb(CType(CType(201, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.dgvGRADE.Location = New System.Drawing.Point(100, 60)
        Me.dgvGRADE.Name = "dgvGRADE"
        Me.dgvGRADE.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvGRADE.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvGRADE.RowHeadersVisible = False
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.dgvGRADE.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvGRADE.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvGRADE.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.dgvGRADE.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvGRADE.Size = New System.Drawing.Size(442, 398)
        Me.dgvGRADE.TabIndex = 5
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = My.Resources.Resources.iDIGITAL1
        Me.PictureBox1.Location = New System.Drawing.Point(13, 13)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'btnINCLUIR
        '
        Me.btnINCLUIR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnINCLUIR.Location = New System.Drawing.Point(13, 60)
        Me.btnINCLUIR.Name = "btnINCLUIR"
        Me.btnINCLUIR.Size = New System.Drawing.Size(81, 20)
        Me.btnINCLUIR.TabIndex = 0
        Me.btnINCLUIR.Text = "Incluir"
        Me.btnINCLUIR.UseVisualStyleBackColor = True
        '
        'btnALTERAR
        '
        Me.btnALTERAR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnALTERAR.Location = New System.Drawing.Point(13, 86)
        Me.btnALTERAR.Name = "btnALTERAR"
        Me.btnALTERAR.Size = New System.Drawing.Size(81, 20)
        Me.btnALTERAR.TabIndex = 1
        Me.btnALTERAR.Text = "Alterar"
        Me.btnALTERAR.UseVisualStyleBackColor = True
        '
        'btnEXCLUIR
        '
        Me.btnEXCLUIR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEXCLUIR.Location = New System.Drawing.Point(13, 112)
        Me.btnEXCLUIR.Name = "btnEXCLUIR"
        Me.btnEXCLUIR.Size = New System.Drawing.Size(81, 20)
        Me.btnEXCLUIR.TabIndex = 2
        Me.btnEXCLUIR.Text = "Excluir"
        Me.btnEXCLUIR.UseVisualStyleBackColor = True
        '
        'lblNOME
        '
        Me.lblNOME.AutoSize = True
        Me.lblNOME.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNOME.Location = New System.Drawing.Point(164, 32)
        Me.lblNOME.Name = "lblNOME"
        Me.lblNOME.Size = New System.Drawing.Size(14, 13)
        Me.lblNOME.TabIndex = 10
        Me.lblNOME.Text = "_"
        '
        'pnlCAPTURA
        '
        Me.pnlCAPTURA.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.pnlCAPTURA.Controls.Add(Me.pnlAVISO)
        Me.pnlCAPTURA.Controls.Add(Me.btnAPAGAR_ULTIMA)
        Me.pnlCAPTURA.Controls.Add(Me.btnAPAGAR_TODAS)
        Me.pnlCAPTURA.Controls.Add(Me.pnlDIG_CAPS)
        Me.pnlCAPTURA.Controls.Add(Me.Label4)
        Me.pnlCAPTURA.Controls.Add(Me.imgDIG_PRINC)
        Me.pnlCAPTURA.Controls.Add(Me.cmdCAPTURAR)
        Me.pnlCAPTURA.Controls.Add(Me.cmdCAP_OK)
        Me.pnlCAPTURA.Controls.Add(Me.cmdCAP_FECHAR)
        Me.pnlCAPTURA.Location = New System.Drawing.Point(363, 326)
        Me.pnlCAPTURA.Name = "pnlCAPTURA"
        Me.pnlCAPTURA.Size = New System.Drawing.Size(519, 435)
        Me.pnlCAPTURA.TabIndex = 91
        Me.pnlCAPTURA.Visible = False
        '
        'pnlAVISO
        '
        Me.pnlAVISO.Controls.Add(Me.lblAVISO)
        Me.pnlAVISO.Location = New System.Drawing.Point(494, 253)
        Me.pnlAVISO.Name = "pnlAVISO"
        Me.pnlAVISO.Size = New System.Drawing.Size(268, 89)
        Me.pnlAVISO.TabIndex = 103
        Me.pnlAVISO.Visible = False
        '
        'lblAVISO
        '
        Me.lblAVISO.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAVISO.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAVISO.Location = New System.Drawing.Point(3, 10)
        Me.lblAVISO.Name = "lblAVISO"
        Me.lblAVISO.Size = New System.Drawing.Size(262, 69)
        Me.lblAVISO.TabIndex = 96
        Me.lblAVISO.Text = "Coloque o dedo no sensor"
        Me.lblAVISO.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAPAGAR_ULTIMA
        '
        Me.btnAPAGAR_ULTIMA.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAPAGAR_ULTIMA.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnAPAGAR_ULTIMA.FlatAppearance.BorderSize = 0
        Me.btnAPAGAR_ULTIMA.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.btnAPAGAR_ULTIMA.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnAPAGAR_ULTIMA.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAPAGAR_ULTIMA.Image = My.Resources.Resources.apagar_ultima
        Me.btnAPAGAR_ULTIMA.Location = New System.Drawing.Point(488, 60)
        Me.btnAPAGAR_ULTIMA.Name = "btnAPAGAR_ULTIMA"
        Me.btnAPAGAR_ULTIMA.Size = New System.Drawing.Size(18, 18)
        Me.btnAPAGAR_ULTIMA.TabIndex = 102
        Me.btnAPAGAR_ULTIMA.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnAPAGAR_ULTIMA, "Limpar somente a última")
        Me.btnAPAGAR_ULTIMA.UseVisualStyleBackColor = True
        '
        'btnAPAGAR_TODAS
        '
        Me.btnAPAGAR_TODAS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAPAGAR_TODAS.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnAPAGAR_TODAS.FlatAppearance.BorderSize = 0
        Me.btnAPAGAR_TODAS.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.btnAPAGAR_TODAS.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnAPAGAR_TODAS.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAPAGAR_TODAS.Image = My.Resources.Resources.limpar_tudo
        Me.btnAPAGAR_TODAS.Location = New System.Drawing.Point(488, 36)
        Me.btnAPAGAR_TODAS.Name = "btnAPAGAR_TODAS"
        Me.btnAPAGAR_TODAS.Size = New System.Drawing.Size(18, 18)
        Me.btnAPAGAR_TODAS.TabIndex = 101
        Me.btnAPAGAR_TODAS.TabStop = False
        Me.ToolTip.SetToolTip(Me.btnAPAGAR_TODAS, "Limpar todas")
        Me.btnAPAGAR_TODAS.UseVisualStyleBackColor = True
        '
        'pnlDIG_CAPS
        '
        Me.pnlDIG_CAPS.AutoScroll = True
        Me.pnlDIG_CAPS.BackColor = System.Drawing.Color.White
        Me.pnlDIG_CAPS.Location = New System.Drawing.Point(355, 36)
        Me.pnlDIG_CAPS.Margin = New System.Windows.Forms.Padding(10)
        Me.pnlDIG_CAPS.Name = "pnlDIG_CAPS"
        Me.pnlDIG_CAPS.Size = New System.Drawing.Size(126, 320)
        Me.pnlDIG_CAPS.TabIndex = 99
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(253, 13)
        Me.Label4.TabIndex = 93
        Me.Label4.Text = "Clique em 'Capturar' para ativar o scanner"
        '
        'imgDIG_PRINC
        '
        Me.imgDIG_PRINC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgDIG_PRINC.Location = New System.Drawing.Point(22, 36)
        Me.imgDIG_PRINC.Name = "imgDIG_PRINC"
        Me.imgDIG_PRINC.Size = New System.Drawing.Size(280, 320)
        Me.imgDIG_PRINC.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.imgDIG_PRINC.TabIndex = 92
        Me.imgDIG_PRINC.TabStop = False
        '
        'cmdCAPTURAR
        '
        Me.cmdCAPTURAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCAPTURAR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCAPTURAR.Location = New System.Drawing.Point(272, 402)
        Me.cmdCAPTURAR.Name = "cmdCAPTURAR"
        Me.cmdCAPTURAR.Size = New System.Drawing.Size(75, 20)
        Me.cmdCAPTURAR.TabIndex = 91
        Me.cmdCAPTURAR.Text = "Capturar"
        Me.cmdCAPTURAR.UseVisualStyleBackColor = True
        '
        'cmdCAP_OK
        '
        Me.cmdCAP_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCAP_OK.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCAP_OK.Location = New System.Drawing.Point(353, 402)
        Me.cmdCAP_OK.Name = "cmdCAP_OK"
        Me.cmdCAP_OK.Size = New System.Drawing.Size(75, 20)
        Me.cmdCAP_OK.TabIndex = 3
        Me.cmdCAP_OK.Text = "OK"
        Me.cmdCAP_OK.UseVisualStyleBackColor = True
        '
        'cmdCAP_FECHAR
        '
        Me.cmdCAP_FECHAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCAP_FECHAR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCAP_FECHAR.Location = New System.Drawing.Point(431, 402)
        Me.cmdCAP_FECHAR.Name = "cmdCAP_FECHAR"
        Me.cmdCAP_FECHAR.Size = New System.Drawing.Size(75, 20)
        Me.cmdCAP_FECHAR.TabIndex = 4
        Me.cmdCAP_FECHAR.Text = "Fechar"
        Me.cmdCAP_FECHAR.UseVisualStyleBackColor = True
        '
        'pnlEXCLUIR
        '
        Me.pnlEXCLUIR.Controls.Add(Me.btnEXC_OK)
        Me.pnlEXCLUIR.Controls.Add(Me.btnEXC_FECHAR)
        Me.pnlEXCLUIR.Controls.Add(Me.optEXC_ULTIMO)
        Me.pnlEXCLUIR.Controls.Add(Me.optEXC_TODAS)
        Me.pnlEXCLUIR.Controls.Add(Me.Label6)
        Me.pnlEXCLUIR.Location = New System.Drawing.Point(348, 9)
        Me.pnlEXCLUIR.Name = "pnlEXCLUIR"
        Me.pnlEXCLUIR.Size = New System.Drawing.Size(238, 149)
        Me.pnlEXCLUIR.TabIndex = 92
        Me.pnlEXCLUIR.Visible = False
        '
        'btnEXC_OK
        '
        Me.btnEXC_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEXC_OK.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEXC_OK.Location = New System.Drawing.Point(75, 118)
        Me.btnEXC_OK.Name = "btnEXC_OK"
        Me.btnEXC_OK.Size = New System.Drawing.Size(75, 20)
        Me.btnEXC_OK.TabIndex = 94
        Me.btnEXC_OK.Text = "OK"
        Me.btnEXC_OK.UseVisualStyleBackColor = True
        '
        'btnEXC_FECHAR
        '
        Me.btnEXC_FECHAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEXC_FECHAR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEXC_FECHAR.Location = New System.Drawing.Point(153, 118)
        Me.btnEXC_FECHAR.Name = "btnEXC_FECHAR"
        Me.btnEXC_FECHAR.Size = New System.Drawing.Size(75, 20)
        Me.btnEXC_FECHAR.TabIndex = 95
        Me.btnEXC_FECHAR.Text = "Fechar"
        Me.btnEXC_FECHAR.UseVisualStyleBackColor = True
        '
        'optEXC_ULTIMO
        '
        Me.optEXC_ULTIMO.AutoSize = True
        Me.optEXC_ULTIMO.Location = New System.Drawing.Point(38, 41)
        Me.optEXC_ULTIMO.Name = "optEXC_ULTIMO"
        Me.optEXC_ULTIMO.Size = New System.Drawing.Size(171, 17)
        Me.optEXC_ULTIMO.TabIndex = 93
        Me.optEXC_ULTIMO.TabStop = True
        Me.optEXC_ULTIMO.Text = "Excluir a última biometria"
        Me.optEXC_ULTIMO.UseVisualStyleBackColor = True
        '
        'optEXC_TODAS
        '
        Me.optEXC_TODAS.AutoSize = True
        Me.optEXC_TODAS.Location = New System.Drawing.Point(38, 68)
        Me.optEXC_TODAS.Name = "optEXC_TODAS"
        Me.optEXC_TODAS.Size = New System.Drawing.Size(179, 17)
        Me.optEXC_TODAS.TabIndex = 92
        Me.optEXC_TODAS.TabStop = True
        Me.optEXC_TODAS.Text = "Excluir todas as biometrias"
        Me.optEXC_TODAS.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 13)
        Me.Label6.TabIndex = 91
        Me.Label6.Text = "Exclusão"
        '
        'pnlVER_DIGITAL
        '
        Me.pnlVER_DIGITAL.Controls.Add(Me.cmdPIC_FECHAR)
        Me.pnlVER_DIGITAL.Controls.Add(Me.picVER_DIGITAL)
        Me.pnlVER_DIGITAL.Location = New System.Drawing.Point(29, 363)
        Me.pnlVER_DIGITAL.Name = "pnlVER_DIGITAL"
        Me.pnlVER_DIGITAL.Size = New System.Drawing.Size(300, 369)
        Me.pnlVER_DIGITAL.TabIndex = 93
        Me.pnlVER_DIGITAL.Visible = False
        '
        'cmdPIC_FECHAR
        '
        Me.cmdPIC_FECHAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPIC_FECHAR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPIC_FECHAR.Location = New System.Drawing.Point(216, 341)
        Me.cmdPIC_FECHAR.Name = "cmdPIC_FECHAR"
        Me.cmdPIC_FECHAR.Size = New System.Drawing.Size(75, 20)
        Me.cmdPIC_FECHAR.TabIndex = 94
        Me.cmdPIC_FECHAR.Text = "Fechar"
        Me.cmdPIC_FECHAR.UseVisualStyleBackColor = True
        '
        'picVER_DIGITAL
        '
        Me.picVER_DIGITAL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picVER_DIGITAL.Location = New System.Drawing.Point(11, 11)
        Me.picVER_DIGITAL.Name = "picVER_DIGITAL"
        Me.picVER_DIGITAL.Size = New System.Drawing.Size(280, 320)
        Me.picVER_DIGITAL.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picVER_DIGITAL.TabIndex = 93
        Me.picVER_DIGITAL.TabStop = False
        '
        'btnFECHAR
        '
        Me.btnFECHAR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFECHAR.Location = New System.Drawing.Point(14, 165)
        Me.btnFECHAR.Name = "btnFECHAR"
        Me.btnFECHAR.Size = New System.Drawing.Size(81, 20)
        Me.btnFECHAR.TabIndex = 4
        Me.btnFECHAR.Text = "Fechar"
        Me.btnFECHAR.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(51, 27)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(109, 18)
        Me.Label15.TabIndex = 99
        Me.Label15.Text = "Biometrias |"
        '
        'btnCOM_ABRIR
        '
        Me.btnCOM_ABRIR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCOM_ABRIR.Location = New System.Drawing.Point(14, 138)
        Me.btnCOM_ABRIR.Name = "btnCOM_ABRIR"
        Me.btnCOM_ABRIR.Size = New System.Drawing.Size(81, 20)
        Me.btnCOM_ABRIR.TabIndex = 3
        Me.btnCOM_ABRIR.Text = "Comunicar"
        Me.btnCOM_ABRIR.UseVisualStyleBackColor = True
        '
        'pnlCOMUNICAR
        '
        Me.pnlCOMUNICAR.Controls.Add(Me.optCOM_RECEBER)
        Me.pnlCOMUNICAR.Controls.Add(Me.btnCOM_OK)
        Me.pnlCOMUNICAR.Controls.Add(Me.btnCOM_FECHAR)
        Me.pnlCOMUNICAR.Controls.Add(Me.optCOM_ATUALIZAR)
        Me.pnlCOMUNICAR.Controls.Add(Me.optCOM_EXCLUIR)
        Me.pnlCOMUNICAR.Controls.Add(Me.Label8)
        Me.pnlCOMUNICAR.Location = New System.Drawing.Point(536, 76)
        Me.pnlCOMUNICAR.Name = "pnlCOMUNICAR"
        Me.pnlCOMUNICAR.Size = New System.Drawing.Size(387, 163)
        Me.pnlCOMUNICAR.TabIndex = 102
        Me.pnlCOMUNICAR.Visible = False
        '
        'optCOM_RECEBER
        '
        Me.optCOM_RECEBER.AutoSize = True
        Me.optCOM_RECEBER.Location = New System.Drawing.Point(38, 95)
        Me.optCOM_RECEBER.Name = "optCOM_RECEBER"
        Me.optCOM_RECEBER.Size = New System.Drawing.Size(311, 17)
        Me.optCOM_RECEBER.TabIndex = 93
        Me.optCOM_RECEBER.TabStop = True
        Me.optCOM_RECEBER.Text = "Receber biometrias desta pessoa do equipamento"
        Me.optCOM_RECEBER.UseVisualStyleBackColor = True
        '
        'btnCOM_OK
        '
        Me.btnCOM_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCOM_OK.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCOM_OK.Location = New System.Drawing.Point(224, 132)
        Me.btnCOM_OK.Name = "btnCOM_OK"
        Me.btnCOM_OK.Size = New System.Drawing.Size(75, 20)
        Me.btnCOM_OK.TabIndex = 94
        Me.btnCOM_OK.Text = "OK"
        Me.btnCOM_OK.UseVisualStyleBackColor = True
        '
        'btnCOM_FECHAR
        '
        Me.btnCOM_FECHAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCOM_FECHAR.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCOM_FECHAR.Location = New System.Drawing.Point(302, 132)
        Me.btnCOM_FECHAR.Name = "btnCOM_FECHAR"
        Me.btnCOM_FECHAR.Size = New System.Drawing.Size(75, 20)
        Me.btnCOM_FECHAR.TabIndex = 95
        Me.btnCOM_FECHAR.Text = "Fechar"
        Me.btnCOM_FECHAR.UseVisualStyleBackColor = True
        '
        'optCOM_ATUALIZAR
        '
        Me.optCOM_ATUALIZAR.AutoSize = True
        Me.optCOM_ATUALIZAR.Location = New System.Drawing.Point(38, 41)
        Me.optCOM_ATUALIZAR.Name = "optCOM_ATUALIZAR"
        Me.optCOM_ATUALIZAR.Size = New System.Drawing.Size(308, 17)
        Me.optCOM_ATUALIZAR.TabIndex = 93
        Me.optCOM_ATUALIZAR.TabStop = True
        Me.optCOM_ATUALIZAR.Text = "Atualizar biometria desta pessoa no equipamento"
        Me.optCOM_ATUALIZAR.UseVisualStyleBackColor = True
        '
        'optCOM_EXCLUIR
        '
        Me.optCOM_EXCLUIR.AutoSize = True
        Me.optCOM_EXCLUIR.Location = New System.Drawing.Point(38, 68)
        Me.optCOM_EXCLUIR.Name = "optCOM_EXCLUIR"
        Me.optCOM_EXCLUIR.Size = New System.Drawing.Size(296, 17)
        Me.optCOM_EXCLUIR.TabIndex = 92
        Me.optCOM_EXCLUIR.TabStop = True
        Me.optCOM_EXCLUIR.Text = "Excluir biometria desta pessoa no equipamento"
        Me.optCOM_EXCLUIR.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(93, 13)
        Me.Label8.TabIndex = 91
        Me.Label8.Text = "Comunicação"
        '
        'pnlCOMUNICANDO
        '
        Me.pnlCOMUNICANDO.Controls.Add(Me.lblINFO)
        Me.pnlCOMUNICANDO.Controls.Add(Me.btnCANCELAR_COMU)
        Me.pnlCOMUNICANDO.Controls.Add(Me.prbCOMUNICANDO)
        Me.pnlCOMUNICANDO.Location = New System.Drawing.Point(270, 205)
        Me.pnlCOMUNICANDO.Name = "pnlCOMUNICANDO"
        Me.pnlCOMUNICANDO.Size = New System.Drawing.Size(290, 88)
        Me.pnlCOMUNICANDO.TabIndex = 111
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
        'frmFUNCIONARIO_DIGITAIS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(554, 470)
        Me.Controls.Add(Me.pnlCOMUNICANDO)
        Me.Controls.Add(Me.pnlCOMUNICAR)
        Me.Controls.Add(Me.btnCOM_ABRIR)
        Me.Controls.Add(Me.pnlEXCLUIR)
        Me.Controls.Add(Me.pnlCAPTURA)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.pnlVER_DIGITAL)
        Me.Controls.Add(Me.lblNOME)
        Me.Controls.Add(Me.dgvGRADE)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnINCLUIR)
        Me.Controls.Add(Me.btnALTERAR)
        Me.Controls.Add(Me.btnEXCLUIR)
        Me.Controls.Add(Me.btnFECHAR)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFUNCIONARIO_DIGITAIS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Biometrias"
        CType(Me.dgvGRADE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCAPTURA.ResumeLayout(False)
        Me.pnlCAPTURA.PerformLayout()
        Me.pnlAVISO.ResumeLayout(False)
        CType(Me.imgDIG_PRINC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEXCLUIR.ResumeLayout(False)
        Me.pnlEXCLUIR.PerformLayout()
        Me.pnlVER_DIGITAL.ResumeLayout(False)
        CType(Me.picVER_DIGITAL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCOMUNICAR.ResumeLayout(False)
        Me.pnlCOMUNICAR.PerformLayout()
        Me.pnlCOMUNICANDO.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgvGRADE As System.Windows.Forms.DataGridView
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnINCLUIR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents btnALTERAR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents btnEXCLUIR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents lblNOME As System.Windows.Forms.Label
    Friend WithEvents pnlCAPTURA As Secullum.ControlsNet.secPANEL
    Friend WithEvents cmdCAP_OK As Secullum.ControlsNet.secBOTAO
    Friend WithEvents cmdCAP_FECHAR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents imgDIG_PRINC As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCAPTURAR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnlDIG_CAPS As Secullum.ControlsNet.secPANEL
    Friend WithEvents btnAPAGAR_ULTIMA As Secullum.ControlsNet.secFLATBOTAO
    Friend WithEvents btnAPAGAR_TODAS As Secullum.ControlsNet.secFLATBOTAO
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents pnlEXCLUIR As Secullum.ControlsNet.secPANEL
    Friend WithEvents btnEXC_OK As Secullum.ControlsNet.secBOTAO
    Friend WithEvents btnEXC_FECHAR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents optEXC_ULTIMO As RadioButton
    Friend WithEvents optEXC_TODAS As RadioButton
    Friend WithEvents Label6 As Label
    Friend WithEvents pnlVER_DIGITAL As Secullum.ControlsNet.secPANEL
    Friend WithEvents cmdPIC_FECHAR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents picVER_DIGITAL As PictureBox
    Friend WithEvents pnlAVISO As Secullum.ControlsNet.secPANEL
    Friend WithEvents lblAVISO As Label
    Friend WithEvents btnFECHAR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents Label15 As Label
    Friend WithEvents btnCOM_ABRIR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents pnlCOMUNICAR As Secullum.ControlsNet.secPANEL
    Friend WithEvents optCOM_RECEBER As RadioButton
    Friend WithEvents btnCOM_OK As Secullum.ControlsNet.secBOTAO
    Friend WithEvents btnCOM_FECHAR As Secullum.ControlsNet.secBOTAO
    Friend WithEvents optCOM_ATUALIZAR As RadioButton
    Friend WithEvents optCOM_EXCLUIR As RadioButton
    Friend WithEvents Label8 As Label
    Friend WithEvents pnlCOMUNICANDO As Secullum.ControlsNet.secPANEL
    Friend WithEvents lblINFO As Label
    Friend WithEvents btnCANCELAR_COMU As Secullum.ControlsNet.secBOTAO
    Friend WithEvents prbCOMUNICANDO As ProgressBar
End Class

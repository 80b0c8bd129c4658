Partial Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSvr_MenuPrincipal))
        Me.PicLogo = New System.Windows.Forms.PictureBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.LiberarConcurrenciaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExhibirToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.DefinirSvrBakToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CierreManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CerrarServidorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblTotPos = New System.Windows.Forms.Label()
        Me.lblTotCta = New System.Windows.Forms.Label()
        Me.lblTotEmp = New System.Windows.Forms.Label()
        Me.lblHorCie = New System.Windows.Forms.Label()
        Me.lblFecCie = New System.Windows.Forms.Label()
        Me.lblMsgCierre = New System.Windows.Forms.Label()
        Me.lblHora = New System.Windows.Forms.Label()
        Me.lblFecha = New System.Windows.Forms.Label()
        Me.lblTran = New System.Windows.Forms.Label()
        Me.lblVtaNet = New System.Windows.Forms.Label()
        Me.lblCob = New System.Windows.Forms.Label()
        Me.lblAbi = New System.Windows.Forms.Label()
        Me.lblCanc = New System.Windows.Forms.Label()
        Me.lblPluCanc = New System.Windows.Forms.Label()
        Me.lblCorDsc = New System.Windows.Forms.Label()
        Me.lblBDRfc = New System.Windows.Forms.Label()
        Me.lblBDCer = New System.Windows.Forms.Label()
        Me.lblBDVip = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblFecBd = New System.Windows.Forms.Label()
        Me.dtpFec = New System.Windows.Forms.DateTimePicker()
        Me.sbaPrincipal = New System.Windows.Forms.StatusBar()
        Me.sbpNumeroEmpresa = New System.Windows.Forms.StatusBarPanel()
        Me.sbpLicenciaPc = New System.Windows.Forms.StatusBarPanel()
        Me.sbpPos = New System.Windows.Forms.StatusBarPanel()
        Me.sbpRem = New System.Windows.Forms.StatusBarPanel()
        Me.sbpServidorAutorizado = New System.Windows.Forms.StatusBarPanel()
        Me.NombrePC = New System.Windows.Forms.StatusBarPanel()
        Me.lblDiasAviso = New System.Windows.Forms.Label()
        Me.lblDiasNum = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.imlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblEmpresa = New System.Windows.Forms.Label()
        Me.grdEmp = New System.Windows.Forms.DataGridView()
        Me.aCve = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.aNomC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.aAut = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Tur = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grdCta = New System.Windows.Forms.DataGridView()
        Me.Cta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Hor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Pos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Per = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Abre = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StaAbi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.fraStatus = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnActFec = New System.Windows.Forms.Button()
        Me.grdPos = New System.Windows.Forms.DataGridView()
        Me.CvePos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NomPos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StaPos = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.fraVta = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.pbar1 = New System.Windows.Forms.ProgressBar()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lblDisp = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.lblNvaVer = New System.Windows.Forms.Label()
        Me.Sta = New SvrPdv.DataGridTextBoxColumnNoActiveCell()
        Me.Des = New SvrPdv.DataGridTextBoxColumnNoActiveCell()
        Me.Cve = New SvrPdv.DataGridTextBoxColumnNoActiveCell()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.sbpNumeroEmpresa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpLicenciaPc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpPos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpRem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpServidorAutorizado, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NombrePC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.grdEmp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdCta, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.fraStatus.SuspendLayout()
        CType(Me.grdPos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraVta.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicLogo
        '
        Me.PicLogo.Image = CType(resources.GetObject("PicLogo.Image"), System.Drawing.Image)
        Me.PicLogo.Location = New System.Drawing.Point(3, 536)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(96, 32)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PicLogo.TabIndex = 37
        Me.PicLogo.TabStop = False
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Blue
        Me.GroupBox5.Controls.Add(Me.MenuStrip1)
        Me.GroupBox5.Location = New System.Drawing.Point(0, 2)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(678, 51)
        Me.GroupBox5.TabIndex = 59
        Me.GroupBox5.TabStop = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.Blue
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(3, 16)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(672, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuToolStripMenuItem
        '
        Me.MenuToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator3, Me.LiberarConcurrenciaToolStripMenuItem, Me.ExhibirToolStripMenuItem1, Me.ToolStripSeparator1, Me.CierreManualToolStripMenuItem, Me.ToolStripSeparator2, Me.CerrarServidorToolStripMenuItem, Me.ToolStripSeparator4})
        Me.MenuToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.MenuToolStripMenuItem.Name = "MenuToolStripMenuItem"
        Me.MenuToolStripMenuItem.Size = New System.Drawing.Size(50, 20)
        Me.MenuToolStripMenuItem.Text = "&Menú"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(179, 6)
        '
        'LiberarConcurrenciaToolStripMenuItem
        '
        Me.LiberarConcurrenciaToolStripMenuItem.Name = "LiberarConcurrenciaToolStripMenuItem"
        Me.LiberarConcurrenciaToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.LiberarConcurrenciaToolStripMenuItem.Text = "&Liberar concurrencia"
        '
        'ExhibirToolStripMenuItem1
        '
        Me.ExhibirToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripSeparator6, Me.DefinirSvrBakToolStripMenuItem, Me.ToolStripSeparator5})
        Me.ExhibirToolStripMenuItem1.Name = "ExhibirToolStripMenuItem1"
        Me.ExhibirToolStripMenuItem1.Size = New System.Drawing.Size(182, 22)
        Me.ExhibirToolStripMenuItem1.Text = "Exhibir"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(191, 22)
        Me.ToolStripMenuItem1.Text = "&Exhibir ventas"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(191, 22)
        Me.ToolStripMenuItem2.Text = "Exhibir &bitácora"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(188, 6)
        '
        'DefinirSvrBakToolStripMenuItem
        '
        Me.DefinirSvrBakToolStripMenuItem.Name = "DefinirSvrBakToolStripMenuItem"
        Me.DefinirSvrBakToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.DefinirSvrBakToolStripMenuItem.Text = "Definir servidor espejo"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(188, 6)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(179, 6)
        '
        'CierreManualToolStripMenuItem
        '
        Me.CierreManualToolStripMenuItem.Name = "CierreManualToolStripMenuItem"
        Me.CierreManualToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.CierreManualToolStripMenuItem.Text = "&Cierre manual"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(179, 6)
        '
        'CerrarServidorToolStripMenuItem
        '
        Me.CerrarServidorToolStripMenuItem.Name = "CerrarServidorToolStripMenuItem"
        Me.CerrarServidorToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.CerrarServidorToolStripMenuItem.Text = "&Salir"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(179, 6)
        '
        'lblTotPos
        '
        Me.lblTotPos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTotPos.Location = New System.Drawing.Point(244, 506)
        Me.lblTotPos.Name = "lblTotPos"
        Me.lblTotPos.Size = New System.Drawing.Size(30, 14)
        Me.lblTotPos.TabIndex = 60
        Me.lblTotPos.Text = "99"
        Me.lblTotPos.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblTotPos, "Total terminales Pos")
        '
        'lblTotCta
        '
        Me.lblTotCta.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTotCta.Location = New System.Drawing.Point(466, 506)
        Me.lblTotCta.Name = "lblTotCta"
        Me.lblTotCta.Size = New System.Drawing.Size(31, 14)
        Me.lblTotCta.TabIndex = 62
        Me.lblTotCta.Text = "99"
        Me.lblTotCta.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblTotCta, "Total cuentas")
        '
        'lblTotEmp
        '
        Me.lblTotEmp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTotEmp.Location = New System.Drawing.Point(1, 506)
        Me.lblTotEmp.Name = "lblTotEmp"
        Me.lblTotEmp.Size = New System.Drawing.Size(30, 14)
        Me.lblTotEmp.TabIndex = 63
        Me.lblTotEmp.Text = "99"
        Me.lblTotEmp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.lblTotEmp, "Total empleados")
        '
        'lblHorCie
        '
        Me.lblHorCie.BackColor = System.Drawing.Color.Yellow
        Me.lblHorCie.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHorCie.ForeColor = System.Drawing.Color.Black
        Me.lblHorCie.Location = New System.Drawing.Point(15, 16)
        Me.lblHorCie.Name = "lblHorCie"
        Me.lblHorCie.Size = New System.Drawing.Size(96, 21)
        Me.lblHorCie.TabIndex = 68
        Me.lblHorCie.Text = "06:00:00"
        Me.lblHorCie.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblHorCie, "Hora de cierre")
        '
        'lblFecCie
        '
        Me.lblFecCie.BackColor = System.Drawing.Color.Yellow
        Me.lblFecCie.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFecCie.ForeColor = System.Drawing.Color.Black
        Me.lblFecCie.Location = New System.Drawing.Point(14, 40)
        Me.lblFecCie.Name = "lblFecCie"
        Me.lblFecCie.Size = New System.Drawing.Size(96, 21)
        Me.lblFecCie.TabIndex = 69
        Me.lblFecCie.Text = "06/01/2016"
        Me.lblFecCie.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblFecCie, "Fecha de Cierre")
        '
        'lblMsgCierre
        '
        Me.lblMsgCierre.BackColor = System.Drawing.Color.Yellow
        Me.lblMsgCierre.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsgCierre.ForeColor = System.Drawing.Color.Black
        Me.lblMsgCierre.Location = New System.Drawing.Point(15, 64)
        Me.lblMsgCierre.Name = "lblMsgCierre"
        Me.lblMsgCierre.Size = New System.Drawing.Size(96, 21)
        Me.lblMsgCierre.TabIndex = 70
        Me.lblMsgCierre.Text = "Cierre  NO"
        Me.lblMsgCierre.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblMsgCierre, "Cierre activo  SI/NO")
        '
        'lblHora
        '
        Me.lblHora.BackColor = System.Drawing.Color.Yellow
        Me.lblHora.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHora.ForeColor = System.Drawing.Color.Black
        Me.lblHora.Location = New System.Drawing.Point(6, 16)
        Me.lblHora.Name = "lblHora"
        Me.lblHora.Size = New System.Drawing.Size(102, 21)
        Me.lblHora.TabIndex = 65
        Me.lblHora.Text = "03:49:43 p.m."
        Me.lblHora.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.lblHora, "Hora actual")
        '
        'lblFecha
        '
        Me.lblFecha.BackColor = System.Drawing.Color.Yellow
        Me.lblFecha.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFecha.ForeColor = System.Drawing.Color.Black
        Me.lblFecha.Location = New System.Drawing.Point(3, 40)
        Me.lblFecha.Name = "lblFecha"
        Me.lblFecha.Size = New System.Drawing.Size(96, 21)
        Me.lblFecha.TabIndex = 66
        Me.lblFecha.Text = "06/01/2016"
        Me.lblFecha.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblFecha, "Fecha actual")
        '
        'lblTran
        '
        Me.lblTran.BackColor = System.Drawing.Color.Yellow
        Me.lblTran.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTran.ForeColor = System.Drawing.Color.Black
        Me.lblTran.Location = New System.Drawing.Point(6, 64)
        Me.lblTran.Name = "lblTran"
        Me.lblTran.Size = New System.Drawing.Size(96, 21)
        Me.lblTran.TabIndex = 67
        Me.lblTran.Text = "Tr  9999"
        Me.lblTran.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblTran, "Transacciones actuales")
        '
        'lblVtaNet
        '
        Me.lblVtaNet.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblVtaNet.Location = New System.Drawing.Point(6, 26)
        Me.lblVtaNet.Name = "lblVtaNet"
        Me.lblVtaNet.Size = New System.Drawing.Size(80, 18)
        Me.lblVtaNet.TabIndex = 1
        Me.lblVtaNet.Text = "99,999,999.99"
        Me.lblVtaNet.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblVtaNet, "Venta ")
        '
        'lblCob
        '
        Me.lblCob.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCob.Location = New System.Drawing.Point(166, 26)
        Me.lblCob.Name = "lblCob"
        Me.lblCob.Size = New System.Drawing.Size(80, 18)
        Me.lblCob.TabIndex = 3
        Me.lblCob.Text = "99,999,999.99"
        Me.lblCob.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblCob, "Total cobrado")
        '
        'lblAbi
        '
        Me.lblAbi.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAbi.Location = New System.Drawing.Point(246, 26)
        Me.lblAbi.Name = "lblAbi"
        Me.lblAbi.Size = New System.Drawing.Size(80, 18)
        Me.lblAbi.TabIndex = 5
        Me.lblAbi.Text = "99,999,999.99"
        Me.lblAbi.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblAbi, "Abierto")
        '
        'lblCanc
        '
        Me.lblCanc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCanc.Location = New System.Drawing.Point(366, 26)
        Me.lblCanc.Name = "lblCanc"
        Me.lblCanc.Size = New System.Drawing.Size(80, 18)
        Me.lblCanc.TabIndex = 7
        Me.lblCanc.Text = "99,999,999.99"
        Me.lblCanc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblCanc, "Cancelaciones")
        '
        'lblPluCanc
        '
        Me.lblPluCanc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPluCanc.Location = New System.Drawing.Point(326, 26)
        Me.lblPluCanc.Name = "lblPluCanc"
        Me.lblPluCanc.Size = New System.Drawing.Size(40, 18)
        Me.lblPluCanc.TabIndex = 8
        Me.lblPluCanc.Text = "9,999"
        Me.lblPluCanc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblPluCanc, "Plus cancelados")
        '
        'lblCorDsc
        '
        Me.lblCorDsc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCorDsc.Location = New System.Drawing.Point(86, 26)
        Me.lblCorDsc.Name = "lblCorDsc"
        Me.lblCorDsc.Size = New System.Drawing.Size(80, 18)
        Me.lblCorDsc.TabIndex = 10
        Me.lblCorDsc.Text = "99,999,999.99"
        Me.lblCorDsc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblCorDsc, "Cortesías y Descuentos")
        '
        'lblBDRfc
        '
        Me.lblBDRfc.AutoSize = True
        Me.lblBDRfc.BackColor = System.Drawing.SystemColors.Control
        Me.lblBDRfc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBDRfc.ForeColor = System.Drawing.Color.Black
        Me.lblBDRfc.Location = New System.Drawing.Point(149, 16)
        Me.lblBDRfc.Name = "lblBDRfc"
        Me.lblBDRfc.Size = New System.Drawing.Size(129, 13)
        Me.lblBDRfc.TabIndex = 114
        Me.lblBDRfc.Text = "BDRfc_000999_2017 = 0"
        Me.ToolTip1.SetToolTip(Me.lblBDRfc, "Base de datos de facturación")
        '
        'lblBDCer
        '
        Me.lblBDCer.AutoSize = True
        Me.lblBDCer.BackColor = System.Drawing.SystemColors.Control
        Me.lblBDCer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBDCer.ForeColor = System.Drawing.Color.Black
        Me.lblBDCer.Location = New System.Drawing.Point(7, 16)
        Me.lblBDCer.Name = "lblBDCer"
        Me.lblBDCer.Size = New System.Drawing.Size(56, 13)
        Me.lblBDCer.TabIndex = 113
        Me.lblBDCer.Text = "BDCer = 1"
        Me.ToolTip1.SetToolTip(Me.lblBDCer, "Base de datos de certificados")
        '
        'lblBDVip
        '
        Me.lblBDVip.AutoSize = True
        Me.lblBDVip.BackColor = System.Drawing.SystemColors.Control
        Me.lblBDVip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBDVip.ForeColor = System.Drawing.Color.Black
        Me.lblBDVip.Location = New System.Drawing.Point(80, 16)
        Me.lblBDVip.Name = "lblBDVip"
        Me.lblBDVip.Size = New System.Drawing.Size(55, 13)
        Me.lblBDVip.TabIndex = 112
        Me.lblBDVip.Text = "BDVip = 1"
        Me.ToolTip1.SetToolTip(Me.lblBDVip, "Base de datos de recompensas o puntos")
        '
        'lblStatus
        '
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(3, 14)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(282, 16)
        Me.lblStatus.TabIndex = 141
        Me.lblStatus.Text = "dd-MMM-yyyy  HH:mm:ss   CIERRE INTERRUMPIDO  5"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblStatus, "Ultimo cierre")
        '
        'lblFecBd
        '
        Me.lblFecBd.AutoSize = True
        Me.lblFecBd.ForeColor = System.Drawing.Color.Blue
        Me.lblFecBd.Location = New System.Drawing.Point(602, 508)
        Me.lblFecBd.Name = "lblFecBd"
        Me.lblFecBd.Size = New System.Drawing.Size(73, 13)
        Me.lblFecBd.TabIndex = 144
        Me.lblFecBd.Text = "28-MAR-2018"
        Me.ToolTip1.SetToolTip(Me.lblFecBd, "Fecha de BDPdv - Venta.  Clic para modificar.")
        '
        'dtpFec
        '
        Me.dtpFec.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFec.Location = New System.Drawing.Point(591, 445)
        Me.dtpFec.Name = "dtpFec"
        Me.dtpFec.Size = New System.Drawing.Size(88, 20)
        Me.dtpFec.TabIndex = 63
        Me.ToolTip1.SetToolTip(Me.dtpFec, "Fecha de Base de Datos")
        Me.dtpFec.Visible = False
        '
        'sbaPrincipal
        '
        Me.sbaPrincipal.Location = New System.Drawing.Point(0, 597)
        Me.sbaPrincipal.Name = "sbaPrincipal"
        Me.sbaPrincipal.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbpNumeroEmpresa, Me.sbpLicenciaPc, Me.sbpPos, Me.sbpRem, Me.sbpServidorAutorizado, Me.NombrePC})
        Me.sbaPrincipal.ShowPanels = True
        Me.sbaPrincipal.Size = New System.Drawing.Size(678, 22)
        Me.sbaPrincipal.SizingGrip = False
        Me.sbaPrincipal.TabIndex = 61
        Me.ToolTip1.SetToolTip(Me.sbaPrincipal, "Días de licencia que restan")
        '
        'sbpNumeroEmpresa
        '
        Me.sbpNumeroEmpresa.Icon = CType(resources.GetObject("sbpNumeroEmpresa.Icon"), System.Drawing.Icon)
        Me.sbpNumeroEmpresa.Name = "sbpNumeroEmpresa"
        Me.sbpNumeroEmpresa.ToolTipText = "Licencia Empresa Modelo autorizada"
        Me.sbpNumeroEmpresa.Width = 70
        '
        'sbpLicenciaPc
        '
        Me.sbpLicenciaPc.Name = "sbpLicenciaPc"
        Me.sbpLicenciaPc.ToolTipText = "Licencia Pc autorizada"
        Me.sbpLicenciaPc.Width = 70
        '
        'sbpPos
        '
        Me.sbpPos.Icon = CType(resources.GetObject("sbpPos.Icon"), System.Drawing.Icon)
        Me.sbpPos.Name = "sbpPos"
        Me.sbpPos.ToolTipText = "Número de terminales pos y tabletas autorizadas"
        Me.sbpPos.Width = 60
        '
        'sbpRem
        '
        Me.sbpRem.Icon = CType(resources.GetObject("sbpRem.Icon"), System.Drawing.Icon)
        Me.sbpRem.Name = "sbpRem"
        Me.sbpRem.ToolTipText = "Número de impresores remotos autorizados"
        Me.sbpRem.Width = 60
        '
        'sbpServidorAutorizado
        '
        Me.sbpServidorAutorizado.Icon = CType(resources.GetObject("sbpServidorAutorizado.Icon"), System.Drawing.Icon)
        Me.sbpServidorAutorizado.Name = "sbpServidorAutorizado"
        Me.sbpServidorAutorizado.ToolTipText = "Instancia en Servidor Pos"
        Me.sbpServidorAutorizado.Width = 240
        '
        'NombrePC
        '
        Me.NombrePC.Icon = CType(resources.GetObject("NombrePC.Icon"), System.Drawing.Icon)
        Me.NombrePC.Name = "NombrePC"
        Me.NombrePC.ToolTipText = "Nombre de ésta PC"
        Me.NombrePC.Width = 190
        '
        'lblDiasAviso
        '
        Me.lblDiasAviso.AutoSize = True
        Me.lblDiasAviso.BackColor = System.Drawing.Color.Red
        Me.lblDiasAviso.ForeColor = System.Drawing.Color.White
        Me.lblDiasAviso.Location = New System.Drawing.Point(128, 582)
        Me.lblDiasAviso.Name = "lblDiasAviso"
        Me.lblDiasAviso.Size = New System.Drawing.Size(146, 13)
        Me.lblDiasAviso.TabIndex = 147
        Me.lblDiasAviso.Text = "Quedan 7 días de operación."
        Me.ToolTip1.SetToolTip(Me.lblDiasAviso, "Días que restan de operación")
        '
        'lblDiasNum
        '
        Me.lblDiasNum.AutoSize = True
        Me.lblDiasNum.ForeColor = System.Drawing.Color.Blue
        Me.lblDiasNum.Location = New System.Drawing.Point(323, 577)
        Me.lblDiasNum.Name = "lblDiasNum"
        Me.lblDiasNum.Size = New System.Drawing.Size(25, 13)
        Me.lblDiasNum.TabIndex = 148
        Me.lblDiasNum.Text = "30d"
        Me.ToolTip1.SetToolTip(Me.lblDiasNum, "Días que restan de operación")
        '
        'Timer2
        '
        Me.Timer2.Interval = 5000
        '
        'imlToolBar
        '
        Me.imlToolBar.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imlToolBar.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlToolBar.TransparentColor = System.Drawing.Color.Transparent
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Yellow
        Me.GroupBox3.Controls.Add(Me.lblMsgCierre)
        Me.GroupBox3.Controls.Add(Me.lblFecCie)
        Me.GroupBox3.Controls.Add(Me.lblHorCie)
        Me.GroupBox3.Location = New System.Drawing.Point(563, 13)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(117, 100)
        Me.GroupBox3.TabIndex = 40
        Me.GroupBox3.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Yellow
        Me.GroupBox2.Controls.Add(Me.lblTran)
        Me.GroupBox2.Controls.Add(Me.lblFecha)
        Me.GroupBox2.Controls.Add(Me.lblHora)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 13)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(117, 100)
        Me.GroupBox2.TabIndex = 39
        Me.GroupBox2.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Green
        Me.GroupBox4.Controls.Add(Me.lblVersion)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.lblEmpresa)
        Me.GroupBox4.Location = New System.Drawing.Point(121, 13)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(442, 100)
        Me.GroupBox4.TabIndex = 41
        Me.GroupBox4.TabStop = False
        '
        'lblVersion
        '
        Me.lblVersion.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.Color.White
        Me.lblVersion.Location = New System.Drawing.Point(6, 64)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(430, 19)
        Me.lblVersion.TabIndex = 2
        Me.lblVersion.Text = "Versión  06/01/2016  1.5.0.10501"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(6, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(430, 19)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Servidor Punto de venta"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblEmpresa
        '
        Me.lblEmpresa.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmpresa.ForeColor = System.Drawing.Color.White
        Me.lblEmpresa.Location = New System.Drawing.Point(6, 20)
        Me.lblEmpresa.Name = "lblEmpresa"
        Me.lblEmpresa.Size = New System.Drawing.Size(430, 23)
        Me.lblEmpresa.TabIndex = 0
        Me.lblEmpresa.Text = "EMPRESA MODELO"
        Me.lblEmpresa.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'grdEmp
        '
        Me.grdEmp.BackgroundColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdEmp.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.grdEmp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdEmp.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.aCve, Me.aNomC, Me.aAut, Me.Tur})
        DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle24.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle24.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle24.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle24.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle24.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdEmp.DefaultCellStyle = DataGridViewCellStyle24
        Me.grdEmp.Location = New System.Drawing.Point(4, 112)
        Me.grdEmp.Name = "grdEmp"
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle25.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle25.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle25.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle25.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle25.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdEmp.RowHeadersDefaultCellStyle = DataGridViewCellStyle25
        Me.grdEmp.Size = New System.Drawing.Size(243, 353)
        Me.grdEmp.TabIndex = 59
        '
        'aCve
        '
        Me.aCve.DataPropertyName = "aCve"
        DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.aCve.DefaultCellStyle = DataGridViewCellStyle21
        Me.aCve.HeaderText = "Cve"
        Me.aCve.MaxInputLength = 4
        Me.aCve.Name = "aCve"
        Me.aCve.ReadOnly = True
        Me.aCve.Width = 40
        '
        'aNomC
        '
        Me.aNomC.DataPropertyName = "aNomC"
        Me.aNomC.HeaderText = "Empleado"
        Me.aNomC.MaxInputLength = 40
        Me.aNomC.Name = "aNomC"
        Me.aNomC.ReadOnly = True
        Me.aNomC.Width = 153
        '
        'aAut
        '
        Me.aAut.DataPropertyName = "aAut"
        DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.aAut.DefaultCellStyle = DataGridViewCellStyle22
        Me.aAut.HeaderText = "Aut"
        Me.aAut.Name = "aAut"
        Me.aAut.ReadOnly = True
        Me.aAut.Width = 30
        '
        'Tur
        '
        Me.Tur.DataPropertyName = "aTur"
        Me.Tur.HeaderText = "Tur"
        Me.Tur.Name = "Tur"
        Me.Tur.ReadOnly = True
        Me.Tur.Visible = False
        Me.Tur.Width = 40
        '
        'grdCta
        '
        Me.grdCta.BackgroundColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle26.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle26.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle26.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle26.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle26.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdCta.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle26
        Me.grdCta.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCta.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Cta, Me.Hor, Me.Pos, Me.Per, Me.Abre, Me.StaAbi})
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdCta.DefaultCellStyle = DataGridViewCellStyle13
        Me.grdCta.Location = New System.Drawing.Point(470, 112)
        Me.grdCta.Name = "grdCta"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle14.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle14.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle14.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdCta.RowHeadersDefaultCellStyle = DataGridViewCellStyle14
        Me.grdCta.Size = New System.Drawing.Size(210, 353)
        Me.grdCta.TabIndex = 60
        '
        'Cta
        '
        Me.Cta.DataPropertyName = "aCta"
        Me.Cta.HeaderText = "Cuenta"
        Me.Cta.MaxInputLength = 6
        Me.Cta.Name = "Cta"
        Me.Cta.ReadOnly = True
        Me.Cta.Width = 50
        '
        'Hor
        '
        Me.Hor.DataPropertyName = "aHor"
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Hor.DefaultCellStyle = DataGridViewCellStyle27
        Me.Hor.HeaderText = "Hora"
        Me.Hor.MaxInputLength = 5
        Me.Hor.Name = "Hor"
        Me.Hor.ReadOnly = True
        Me.Hor.Width = 40
        '
        'Pos
        '
        Me.Pos.DataPropertyName = "aPos"
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Pos.DefaultCellStyle = DataGridViewCellStyle28
        Me.Pos.HeaderText = "Pos"
        Me.Pos.MaxInputLength = 2
        Me.Pos.Name = "Pos"
        Me.Pos.ReadOnly = True
        Me.Pos.Width = 30
        '
        'Per
        '
        Me.Per.DataPropertyName = "aPer"
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Per.DefaultCellStyle = DataGridViewCellStyle29
        Me.Per.HeaderText = "Per"
        Me.Per.MaxInputLength = 2
        Me.Per.Name = "Per"
        Me.Per.ReadOnly = True
        Me.Per.Width = 30
        '
        'Abre
        '
        Me.Abre.DataPropertyName = "aAbr"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Abre.DefaultCellStyle = DataGridViewCellStyle10
        Me.Abre.HeaderText = "Abre"
        Me.Abre.MaxInputLength = 4
        Me.Abre.Name = "Abre"
        Me.Abre.ReadOnly = True
        Me.Abre.Width = 40
        '
        'StaAbi
        '
        Me.StaAbi.DataPropertyName = "aStaAbi"
        Me.StaAbi.HeaderText = "Sta"
        Me.StaAbi.Name = "StaAbi"
        Me.StaAbi.ReadOnly = True
        Me.StaAbi.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Cyan
        Me.GroupBox1.Controls.Add(Me.fraStatus)
        Me.GroupBox1.Controls.Add(Me.btnActFec)
        Me.GroupBox1.Controls.Add(Me.grdPos)
        Me.GroupBox1.Controls.Add(Me.dtpFec)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.grdCta)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.grdEmp)
        Me.GroupBox1.Location = New System.Drawing.Point(-4, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(682, 465)
        Me.GroupBox1.TabIndex = 38
        Me.GroupBox1.TabStop = False
        '
        'fraStatus
        '
        Me.fraStatus.BackColor = System.Drawing.Color.Red
        Me.fraStatus.Controls.Add(Me.Label3)
        Me.fraStatus.Controls.Add(Me.Label17)
        Me.fraStatus.Controls.Add(Me.Label16)
        Me.fraStatus.Controls.Add(Me.Label15)
        Me.fraStatus.Controls.Add(Me.Label14)
        Me.fraStatus.Controls.Add(Me.Label13)
        Me.fraStatus.Controls.Add(Me.Label11)
        Me.fraStatus.Controls.Add(Me.Label10)
        Me.fraStatus.Controls.Add(Me.Label8)
        Me.fraStatus.Controls.Add(Me.Label6)
        Me.fraStatus.ForeColor = System.Drawing.Color.White
        Me.fraStatus.Location = New System.Drawing.Point(10, 294)
        Me.fraStatus.Name = "fraStatus"
        Me.fraStatus.Size = New System.Drawing.Size(124, 152)
        Me.fraStatus.TabIndex = 65
        Me.fraStatus.TabStop = False
        Me.fraStatus.Text = "Status de cierre"
        Me.fraStatus.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 134)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(95, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "10   Enviar BDBak"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 121)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(113, 13)
        Me.Label17.TabIndex = 10
        Me.Label17.Text = "  9   Respaldar BDBak"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 108)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(102, 13)
        Me.Label16.TabIndex = 9
        Me.Label16.Text = "  8   Separar BDBak"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 95)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(99, 13)
        Me.Label15.TabIndex = 8
        Me.Label15.Text = "  7   Enviar reportes"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 82)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(107, 13)
        Me.Label14.TabIndex = 7
        Me.Label14.Text = "  6   Generar reportes"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 69)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(104, 13)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "  5   Adjuntar BDBak"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 56)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(113, 13)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "  4   Borrar info BDPdv"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 43)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(104, 13)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "  3   Adjuntar BDPdv"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 30)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(113, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "  2   Respaldar BDBak"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 17)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(102, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "  1   Separar BDPdv"
        '
        'btnActFec
        '
        Me.btnActFec.BackgroundImage = CType(resources.GetObject("btnActFec.BackgroundImage"), System.Drawing.Image)
        Me.btnActFec.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnActFec.Location = New System.Drawing.Point(591, 416)
        Me.btnActFec.Name = "btnActFec"
        Me.btnActFec.Size = New System.Drawing.Size(88, 30)
        Me.btnActFec.TabIndex = 64
        Me.btnActFec.Text = "Actualizar"
        Me.btnActFec.UseVisualStyleBackColor = True
        Me.btnActFec.Visible = False
        '
        'grdPos
        '
        Me.grdPos.BackgroundColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdPos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.grdPos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdPos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CvePos, Me.NomPos, Me.StaPos})
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdPos.DefaultCellStyle = DataGridViewCellStyle15
        Me.grdPos.Location = New System.Drawing.Point(248, 112)
        Me.grdPos.Name = "grdPos"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdPos.RowHeadersDefaultCellStyle = DataGridViewCellStyle16
        Me.grdPos.Size = New System.Drawing.Size(220, 353)
        Me.grdPos.TabIndex = 61
        '
        'CvePos
        '
        Me.CvePos.DataPropertyName = "aCve"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CvePos.DefaultCellStyle = DataGridViewCellStyle17
        Me.CvePos.HeaderText = "Cve"
        Me.CvePos.MaxInputLength = 2
        Me.CvePos.Name = "CvePos"
        Me.CvePos.ReadOnly = True
        Me.CvePos.Width = 30
        '
        'NomPos
        '
        Me.NomPos.DataPropertyName = "aDes"
        Me.NomPos.HeaderText = "Punto de venta"
        Me.NomPos.MaxInputLength = 40
        Me.NomPos.Name = "NomPos"
        Me.NomPos.ReadOnly = True
        Me.NomPos.Width = 170
        '
        'StaPos
        '
        Me.StaPos.DataPropertyName = "aSta"
        Me.StaPos.HeaderText = "Sta"
        Me.StaPos.MaxInputLength = 1
        Me.StaPos.Name = "StaPos"
        Me.StaPos.ReadOnly = True
        Me.StaPos.Visible = False
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(6, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Venta"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Location = New System.Drawing.Point(166, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 16)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Cobrado"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(246, 10)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 16)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Abierto"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label9
        '
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Location = New System.Drawing.Point(326, 10)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 16)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Cancelaciones"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label12
        '
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Location = New System.Drawing.Point(86, 10)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(80, 16)
        Me.Label12.TabIndex = 9
        Me.Label12.Text = "Cort y Desc"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fraVta
        '
        Me.fraVta.Controls.Add(Me.lblCorDsc)
        Me.fraVta.Controls.Add(Me.Label12)
        Me.fraVta.Controls.Add(Me.lblPluCanc)
        Me.fraVta.Controls.Add(Me.lblCanc)
        Me.fraVta.Controls.Add(Me.Label9)
        Me.fraVta.Controls.Add(Me.lblAbi)
        Me.fraVta.Controls.Add(Me.Label7)
        Me.fraVta.Controls.Add(Me.lblCob)
        Me.fraVta.Controls.Add(Me.Label5)
        Me.fraVta.Controls.Add(Me.lblVtaNet)
        Me.fraVta.Controls.Add(Me.Label1)
        Me.fraVta.Location = New System.Drawing.Point(61, 513)
        Me.fraVta.Name = "fraVta"
        Me.fraVta.Size = New System.Drawing.Size(12, 19)
        Me.fraVta.TabIndex = 64
        Me.fraVta.TabStop = False
        Me.fraVta.Visible = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.lblBDRfc)
        Me.GroupBox6.Controls.Add(Me.lblBDVip)
        Me.GroupBox6.Controls.Add(Me.lblBDCer)
        Me.GroupBox6.Location = New System.Drawing.Point(393, 526)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(282, 39)
        Me.GroupBox6.TabIndex = 115
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Status de Conexión a Bases de Datos"
        '
        'pbar1
        '
        Me.pbar1.Location = New System.Drawing.Point(3, 31)
        Me.pbar1.Name = "pbar1"
        Me.pbar1.Size = New System.Drawing.Size(282, 8)
        Me.pbar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pbar1.TabIndex = 140
        Me.pbar1.Visible = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.lblStatus)
        Me.GroupBox7.Controls.Add(Me.pbar1)
        Me.GroupBox7.Location = New System.Drawing.Point(101, 526)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(288, 42)
        Me.GroupBox7.TabIndex = 143
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Ultimo cierre  exitoso -  Venta del  28-04-2018"
        '
        'lblTotal
        '
        Me.lblTotal.Location = New System.Drawing.Point(75, 9)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(67, 13)
        Me.lblTotal.TabIndex = 2
        Me.lblTotal.Text = "463.00 GB"
        Me.lblTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(4, 10)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(68, 13)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Espacio total"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.Color.Red
        Me.Label18.Location = New System.Drawing.Point(161, 9)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(95, 13)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "Espacio disponible"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDisp
        '
        Me.lblDisp.ForeColor = System.Drawing.Color.Red
        Me.lblDisp.Location = New System.Drawing.Point(256, 9)
        Me.lblDisp.Name = "lblDisp"
        Me.lblDisp.Size = New System.Drawing.Size(70, 13)
        Me.lblDisp.TabIndex = 3
        Me.lblDisp.Text = "147.00 GB"
        Me.lblDisp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.lblDisp)
        Me.GroupBox8.Controls.Add(Me.Label19)
        Me.GroupBox8.Controls.Add(Me.Label18)
        Me.GroupBox8.Controls.Add(Me.lblTotal)
        Me.GroupBox8.Location = New System.Drawing.Point(347, 567)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(328, 28)
        Me.GroupBox8.TabIndex = 145
        Me.GroupBox8.TabStop = False
        '
        'lblNvaVer
        '
        Me.lblNvaVer.AutoSize = True
        Me.lblNvaVer.BackColor = System.Drawing.Color.Red
        Me.lblNvaVer.ForeColor = System.Drawing.Color.White
        Me.lblNvaVer.Location = New System.Drawing.Point(104, 568)
        Me.lblNvaVer.Name = "lblNvaVer"
        Me.lblNvaVer.Size = New System.Drawing.Size(203, 13)
        Me.lblNvaVer.TabIndex = 146
        Me.lblNvaVer.Text = "Nueva versión  1.4.5.10523  20/04/2020"
        '
        'Sta
        '
        Me.Sta.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.Sta.Format = ""
        Me.Sta.FormatInfo = Nothing
        Me.Sta.HeaderText = "Status"
        Me.Sta.MappingName = "aSta"
        Me.Sta.NullText = ""
        Me.Sta.ReadOnly = True
        Me.Sta.Width = 50
        '
        'Des
        '
        Me.Des.Format = ""
        Me.Des.FormatInfo = Nothing
        Me.Des.HeaderText = "           Descripción  "
        Me.Des.MappingName = "aDes"
        Me.Des.NullText = ""
        Me.Des.ReadOnly = True
        Me.Des.Width = 246
        '
        'Cve
        '
        Me.Cve.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.Cve.Format = ""
        Me.Cve.FormatInfo = Nothing
        Me.Cve.HeaderText = "Pos"
        Me.Cve.MappingName = "aCve"
        Me.Cve.NullText = ""
        Me.Cve.ReadOnly = True
        Me.Cve.Width = 50
        '
        'frmSvr_MenuPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(678, 619)
        Me.Controls.Add(Me.lblDiasNum)
        Me.Controls.Add(Me.lblDiasAviso)
        Me.Controls.Add(Me.lblNvaVer)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.lblFecBd)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.fraVta)
        Me.Controls.Add(Me.lblTotEmp)
        Me.Controls.Add(Me.lblTotCta)
        Me.Controls.Add(Me.sbaPrincipal)
        Me.Controls.Add(Me.lblTotPos)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmSvr_MenuPrincipal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema Punto de Venta  -  Servidor de Puntos de Venta"
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.sbpNumeroEmpresa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpLicenciaPc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpPos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpRem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpServidorAutorizado, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NombrePC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.grdEmp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdCta, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.fraStatus.ResumeLayout(False)
        Me.fraStatus.PerformLayout()
        CType(Me.grdPos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraVta.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

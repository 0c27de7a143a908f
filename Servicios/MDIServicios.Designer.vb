Imports MetroFormCustomControls.CustomControl1
Imports vbWindowsUI

Partial Class MDIServicios
    Inherits System.Windows.Forms.Form

    ' NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    ' Se puede modificar usando el Diseñador de Windows Forms.  
    ' No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDIServicios))
        Me.VsNetMenuProvider1 = New vbWindowsUI.VSNetMenuProvider(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.WinPopup1 = New WinPopup.WinPopup()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tlpMenu = New System.Windows.Forms.TableLayoutPanel()
        Me.lblVersion = New MetroFormCustomControls.CustomControl1()
        Me.lblUsuario = New MetroFormCustomControls.CustomControl1()
        Me.lblDatosSucursal = New MetroFormCustomControls.CustomControl1()
        Me.lblEmpresa = New MetroFormCustomControls.CustomControl1()
        Me.msMenuPrincipal = New System.Windows.Forms.MenuStrip()
        Me.ServiciosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfiguraciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SistemaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PcToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MadreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MódulosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.EmpresaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CambiarDeEmpresaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SalirToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.SalirToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArchivosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClienteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProductoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TécnicoRecepciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TablasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GeografíaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PaísToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DepartamentoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CiudadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.SucursalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZonaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TipoDeComprobanteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MonedaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.MotivoFallaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MovimientosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecepciónDeMercaderíasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OrdenDeTrabajoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator()
        Me.SoluciónDeOrdenDeTrabajoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManoDeObraPorTécnicoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PedidoDeMaterialesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DevoluciónDeMaterialesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PresupuestoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TesteoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TesteoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProcesosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutorizarOrdenDeTrabajoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CerrarOrdenDeTrabajoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConsultarOrdenDeTrabajoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator()
        Me.CotizaciónDeMonedasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RangoDeComprobantesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConsultarESNToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InformesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RangosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MonedasYCotizacionesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComprobantesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OrdenDeTrabajoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PorFechaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PorClienteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EquiposEnTallerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SolucionesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManoDeObraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AutorizadoPorFechaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CerradaPorFechaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResumenDeOTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MaterialesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PedidoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CargaToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MovimientoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DevoluciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CargaToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MovimientoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PresupuestosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CargaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MovimientoToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OrdenDeTesteoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResumenOrdenDeTesteoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.VentanaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CerrarTodasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OrganizarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CascadaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MosaicoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AyudaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElriVoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContenidoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.AcercaDeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tlpMenu.SuspendLayout()
        Me.msMenuPrincipal.SuspendLayout()
        Me.SuspendLayout()
        '
        'VsNetMenuProvider1
        '
        Me.VsNetMenuProvider1.ImageList = Me.ImageList1
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        Me.ImageList1.Images.SetKeyName(11, "")
        Me.ImageList1.Images.SetKeyName(12, "")
        Me.ImageList1.Images.SetKeyName(13, "")
        Me.ImageList1.Images.SetKeyName(14, "")
        Me.ImageList1.Images.SetKeyName(15, "")
        '
        'Timer1
        '
        '
        'WinPopup1
        '
        Me.WinPopup1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WinPopup1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.WinPopup1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WinPopup1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.WinPopup1.Location = New System.Drawing.Point(1086, 433)
        Me.WinPopup1.Name = "WinPopup1"
        Me.WinPopup1.Size = New System.Drawing.Size(230, 100)
        Me.WinPopup1.TabIndex = 293
        Me.WinPopup1.Visible = False
        Me.WinPopup1.WinPopupAutoHide = False
        Me.WinPopup1.WinPopupAutoShow = False
        Me.WinPopup1.WinPopupGosth = False
        Me.WinPopup1.WinPopupGosthSpeed = 25
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.ProgressBar1)
        Me.Panel1.Location = New System.Drawing.Point(181, 568)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1008, 8)
        Me.Panel1.TabIndex = 295
        Me.Panel1.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 0)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1008, 8)
        Me.ProgressBar1.TabIndex = 297
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Location = New System.Drawing.Point(849, 268)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(320, 64)
        Me.Panel2.TabIndex = 297
        Me.Panel2.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(313, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Label3"
        Me.Label3.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(7, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(313, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Label2"
        Me.Label2.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(313, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        Me.Label1.Visible = False
        '
        'tlpMenu
        '
        Me.tlpMenu.BackColor = System.Drawing.Color.White
        Me.tlpMenu.ColumnCount = 5
        Me.tlpMenu.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.tlpMenu.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 42.0!))
        Me.tlpMenu.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.5!))
        Me.tlpMenu.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlpMenu.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.0!))
        Me.tlpMenu.Controls.Add(Me.lblVersion, 4, 0)
        Me.tlpMenu.Controls.Add(Me.lblUsuario, 3, 0)
        Me.tlpMenu.Controls.Add(Me.lblDatosSucursal, 2, 0)
        Me.tlpMenu.Controls.Add(Me.lblEmpresa, 0, 0)
        Me.tlpMenu.Controls.Add(Me.msMenuPrincipal, 1, 0)
        Me.tlpMenu.Location = New System.Drawing.Point(0, 0)
        Me.tlpMenu.Name = "tlpMenu"
        Me.tlpMenu.RowCount = 1
        Me.tlpMenu.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpMenu.Size = New System.Drawing.Size(1378, 50)
        Me.tlpMenu.TabIndex = 305
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.Color.White
        Me.lblVersion.BorderColor = System.Drawing.Color.Empty
        Me.lblVersion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblVersion.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblVersion.Font = New System.Drawing.Font("Yu Gothic", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.Color.Black
        Me.lblVersion.Location = New System.Drawing.Point(1186, 0)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(189, 50)
        Me.lblVersion.TabIndex = 308
        Me.lblVersion.Text = "Version"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUsuario
        '
        Me.lblUsuario.BackColor = System.Drawing.Color.White
        Me.lblUsuario.BorderColor = System.Drawing.Color.Empty
        Me.lblUsuario.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblUsuario.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblUsuario.Font = New System.Drawing.Font("Yu Gothic", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUsuario.ForeColor = System.Drawing.Color.Black
        Me.lblUsuario.Location = New System.Drawing.Point(1014, 0)
        Me.lblUsuario.Name = "lblUsuario"
        Me.lblUsuario.Size = New System.Drawing.Size(166, 50)
        Me.lblUsuario.TabIndex = 308
        Me.lblUsuario.Text = "Usuario"
        Me.lblUsuario.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDatosSucursal
        '
        Me.lblDatosSucursal.BackColor = System.Drawing.Color.White
        Me.lblDatosSucursal.BorderColor = System.Drawing.Color.Empty
        Me.lblDatosSucursal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDatosSucursal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblDatosSucursal.Font = New System.Drawing.Font("Yu Gothic", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatosSucursal.ForeColor = System.Drawing.Color.Black
        Me.lblDatosSucursal.Location = New System.Drawing.Point(787, 0)
        Me.lblDatosSucursal.Name = "lblDatosSucursal"
        Me.lblDatosSucursal.Size = New System.Drawing.Size(221, 50)
        Me.lblDatosSucursal.TabIndex = 307
        Me.lblDatosSucursal.Text = "Datos Sucursal"
        Me.lblDatosSucursal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEmpresa
        '
        Me.lblEmpresa.BackColor = System.Drawing.Color.White
        Me.lblEmpresa.BorderColor = System.Drawing.Color.Empty
        Me.lblEmpresa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblEmpresa.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblEmpresa.Font = New System.Drawing.Font("Yu Gothic", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmpresa.ForeColor = System.Drawing.Color.Black
        Me.lblEmpresa.Location = New System.Drawing.Point(3, 0)
        Me.lblEmpresa.Name = "lblEmpresa"
        Me.lblEmpresa.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEmpresa.Size = New System.Drawing.Size(200, 50)
        Me.lblEmpresa.TabIndex = 306
        Me.lblEmpresa.Text = "Datos Empresa"
        Me.lblEmpresa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'msMenuPrincipal
        '
        Me.msMenuPrincipal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.msMenuPrincipal.BackColor = System.Drawing.Color.White
        Me.msMenuPrincipal.Dock = System.Windows.Forms.DockStyle.None
        Me.msMenuPrincipal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ServiciosToolStripMenuItem, Me.ArchivosToolStripMenuItem, Me.MovimientosToolStripMenuItem, Me.ProcesosToolStripMenuItem, Me.InformesToolStripMenuItem, Me.VentanaToolStripMenuItem, Me.AyudaToolStripMenuItem})
        Me.msMenuPrincipal.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.msMenuPrincipal.Location = New System.Drawing.Point(206, 0)
        Me.msMenuPrincipal.Name = "msMenuPrincipal"
        Me.msMenuPrincipal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.msMenuPrincipal.Size = New System.Drawing.Size(578, 50)
        Me.msMenuPrincipal.TabIndex = 299
        Me.msMenuPrincipal.Text = "MenuStrip1"
        '
        'ServiciosToolStripMenuItem
        '
        Me.ServiciosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConfiguraciónToolStripMenuItem, Me.MadreToolStripMenuItem, Me.MódulosToolStripMenuItem, Me.ToolStripMenuItem3, Me.EmpresaToolStripMenuItem, Me.CambiarDeEmpresaToolStripMenuItem, Me.SalirToolStripMenuItem, Me.SalirToolStripMenuItem1})
        Me.ServiciosToolStripMenuItem.Name = "ServiciosToolStripMenuItem"
        Me.ServiciosToolStripMenuItem.Size = New System.Drawing.Size(65, 46)
        Me.ServiciosToolStripMenuItem.Text = "&Servicios"
        '
        'ConfiguraciónToolStripMenuItem
        '
        Me.ConfiguraciónToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SistemaToolStripMenuItem, Me.PcToolStripMenuItem, Me.ToolStripMenuItem1})
        Me.ConfiguraciónToolStripMenuItem.Image = CType(resources.GetObject("ConfiguraciónToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ConfiguraciónToolStripMenuItem.Name = "ConfiguraciónToolStripMenuItem"
        Me.ConfiguraciónToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.ConfiguraciónToolStripMenuItem.Text = "Configuración"
        '
        'SistemaToolStripMenuItem
        '
        Me.SistemaToolStripMenuItem.Name = "SistemaToolStripMenuItem"
        Me.SistemaToolStripMenuItem.Size = New System.Drawing.Size(115, 22)
        Me.SistemaToolStripMenuItem.Text = "Sistema"
        '
        'PcToolStripMenuItem
        '
        Me.PcToolStripMenuItem.Name = "PcToolStripMenuItem"
        Me.PcToolStripMenuItem.Size = New System.Drawing.Size(115, 22)
        Me.PcToolStripMenuItem.Text = "Pc"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(112, 6)
        '
        'MadreToolStripMenuItem
        '
        Me.MadreToolStripMenuItem.Name = "MadreToolStripMenuItem"
        Me.MadreToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.MadreToolStripMenuItem.Text = "Madre"
        '
        'MódulosToolStripMenuItem
        '
        Me.MódulosToolStripMenuItem.Name = "MódulosToolStripMenuItem"
        Me.MódulosToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.MódulosToolStripMenuItem.Text = "Módulos"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(180, 6)
        '
        'EmpresaToolStripMenuItem
        '
        Me.EmpresaToolStripMenuItem.Name = "EmpresaToolStripMenuItem"
        Me.EmpresaToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.EmpresaToolStripMenuItem.Text = "Empresa"
        '
        'CambiarDeEmpresaToolStripMenuItem
        '
        Me.CambiarDeEmpresaToolStripMenuItem.Name = "CambiarDeEmpresaToolStripMenuItem"
        Me.CambiarDeEmpresaToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.CambiarDeEmpresaToolStripMenuItem.Text = "Cambiar de Empresa"
        '
        'SalirToolStripMenuItem
        '
        Me.SalirToolStripMenuItem.Name = "SalirToolStripMenuItem"
        Me.SalirToolStripMenuItem.Size = New System.Drawing.Size(180, 6)
        '
        'SalirToolStripMenuItem1
        '
        Me.SalirToolStripMenuItem1.AutoSize = False
        Me.SalirToolStripMenuItem1.Image = CType(resources.GetObject("SalirToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.SalirToolStripMenuItem1.ImageTransparentColor = System.Drawing.Color.White
        Me.SalirToolStripMenuItem1.Name = "SalirToolStripMenuItem1"
        Me.SalirToolStripMenuItem1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SalirToolStripMenuItem1.Size = New System.Drawing.Size(183, 30)
        Me.SalirToolStripMenuItem1.Text = "Salir"
        '
        'ArchivosToolStripMenuItem
        '
        Me.ArchivosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClienteToolStripMenuItem, Me.ProductoToolStripMenuItem, Me.TécnicoRecepciónToolStripMenuItem, Me.TablasToolStripMenuItem, Me.ToolStripMenuItem4})
        Me.ArchivosToolStripMenuItem.Name = "ArchivosToolStripMenuItem"
        Me.ArchivosToolStripMenuItem.Size = New System.Drawing.Size(65, 46)
        Me.ArchivosToolStripMenuItem.Text = "&Archivos"
        '
        'ClienteToolStripMenuItem
        '
        Me.ClienteToolStripMenuItem.Name = "ClienteToolStripMenuItem"
        Me.ClienteToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ClienteToolStripMenuItem.Text = "Cliente"
        '
        'ProductoToolStripMenuItem
        '
        Me.ProductoToolStripMenuItem.Name = "ProductoToolStripMenuItem"
        Me.ProductoToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ProductoToolStripMenuItem.Text = "Producto"
        '
        'TécnicoRecepciónToolStripMenuItem
        '
        Me.TécnicoRecepciónToolStripMenuItem.Name = "TécnicoRecepciónToolStripMenuItem"
        Me.TécnicoRecepciónToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.TécnicoRecepciónToolStripMenuItem.Text = "Técnico - Recepción"
        '
        'TablasToolStripMenuItem
        '
        Me.TablasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GeografíaToolStripMenuItem, Me.TipoDeComprobanteToolStripMenuItem, Me.MonedaToolStripMenuItem, Me.ToolStripMenuItem9, Me.MotivoFallaToolStripMenuItem})
        Me.TablasToolStripMenuItem.Name = "TablasToolStripMenuItem"
        Me.TablasToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.TablasToolStripMenuItem.Text = "Tablas"
        '
        'GeografíaToolStripMenuItem
        '
        Me.GeografíaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PaísToolStripMenuItem, Me.DepartamentoToolStripMenuItem, Me.CiudadToolStripMenuItem, Me.ToolStripMenuItem5, Me.SucursalToolStripMenuItem, Me.ZonaToolStripMenuItem})
        Me.GeografíaToolStripMenuItem.Name = "GeografíaToolStripMenuItem"
        Me.GeografíaToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.GeografíaToolStripMenuItem.Text = "Geografía"
        '
        'PaísToolStripMenuItem
        '
        Me.PaísToolStripMenuItem.Name = "PaísToolStripMenuItem"
        Me.PaísToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.PaísToolStripMenuItem.Text = "País"
        '
        'DepartamentoToolStripMenuItem
        '
        Me.DepartamentoToolStripMenuItem.Name = "DepartamentoToolStripMenuItem"
        Me.DepartamentoToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.DepartamentoToolStripMenuItem.Text = "Departamento"
        '
        'CiudadToolStripMenuItem
        '
        Me.CiudadToolStripMenuItem.Name = "CiudadToolStripMenuItem"
        Me.CiudadToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.CiudadToolStripMenuItem.Text = "Ciudad"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(147, 6)
        '
        'SucursalToolStripMenuItem
        '
        Me.SucursalToolStripMenuItem.Name = "SucursalToolStripMenuItem"
        Me.SucursalToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.SucursalToolStripMenuItem.Text = "Sucursal"
        '
        'ZonaToolStripMenuItem
        '
        Me.ZonaToolStripMenuItem.Name = "ZonaToolStripMenuItem"
        Me.ZonaToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.ZonaToolStripMenuItem.Text = "Zona"
        '
        'TipoDeComprobanteToolStripMenuItem
        '
        Me.TipoDeComprobanteToolStripMenuItem.Name = "TipoDeComprobanteToolStripMenuItem"
        Me.TipoDeComprobanteToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.TipoDeComprobanteToolStripMenuItem.Text = "Tipo de Comprobante"
        '
        'MonedaToolStripMenuItem
        '
        Me.MonedaToolStripMenuItem.Name = "MonedaToolStripMenuItem"
        Me.MonedaToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.MonedaToolStripMenuItem.Text = "Moneda"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(187, 6)
        '
        'MotivoFallaToolStripMenuItem
        '
        Me.MotivoFallaToolStripMenuItem.Name = "MotivoFallaToolStripMenuItem"
        Me.MotivoFallaToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.MotivoFallaToolStripMenuItem.Text = "Motivo Falla"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(177, 6)
        '
        'MovimientosToolStripMenuItem
        '
        Me.MovimientosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RecepciónDeMercaderíasToolStripMenuItem, Me.OrdenDeTrabajoToolStripMenuItem, Me.ToolStripMenuItem10, Me.SoluciónDeOrdenDeTrabajoToolStripMenuItem, Me.ManoDeObraPorTécnicoToolStripMenuItem, Me.ToolStripSeparator1, Me.PedidoDeMaterialesToolStripMenuItem, Me.DevoluciónDeMaterialesToolStripMenuItem, Me.PresupuestoToolStripMenuItem, Me.TesteoToolStripMenuItem, Me.TesteoToolStripMenuItem1})
        Me.MovimientosToolStripMenuItem.Name = "MovimientosToolStripMenuItem"
        Me.MovimientosToolStripMenuItem.Size = New System.Drawing.Size(89, 46)
        Me.MovimientosToolStripMenuItem.Text = "&Movimientos"
        '
        'RecepciónDeMercaderíasToolStripMenuItem
        '
        Me.RecepciónDeMercaderíasToolStripMenuItem.Name = "RecepciónDeMercaderíasToolStripMenuItem"
        Me.RecepciónDeMercaderíasToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.RecepciónDeMercaderíasToolStripMenuItem.Text = "Recepción de Mercaderías"
        '
        'OrdenDeTrabajoToolStripMenuItem
        '
        Me.OrdenDeTrabajoToolStripMenuItem.Name = "OrdenDeTrabajoToolStripMenuItem"
        Me.OrdenDeTrabajoToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.OrdenDeTrabajoToolStripMenuItem.Text = "Orden de Trabajo"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(226, 6)
        '
        'SoluciónDeOrdenDeTrabajoToolStripMenuItem
        '
        Me.SoluciónDeOrdenDeTrabajoToolStripMenuItem.Name = "SoluciónDeOrdenDeTrabajoToolStripMenuItem"
        Me.SoluciónDeOrdenDeTrabajoToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.SoluciónDeOrdenDeTrabajoToolStripMenuItem.Text = "Solución de Orden de Trabajo"
        '
        'ManoDeObraPorTécnicoToolStripMenuItem
        '
        Me.ManoDeObraPorTécnicoToolStripMenuItem.Name = "ManoDeObraPorTécnicoToolStripMenuItem"
        Me.ManoDeObraPorTécnicoToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.ManoDeObraPorTécnicoToolStripMenuItem.Text = "Mano de Obra por Técnico"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(226, 6)
        '
        'PedidoDeMaterialesToolStripMenuItem
        '
        Me.PedidoDeMaterialesToolStripMenuItem.Name = "PedidoDeMaterialesToolStripMenuItem"
        Me.PedidoDeMaterialesToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.PedidoDeMaterialesToolStripMenuItem.Text = "Pedido de Materiales"
        '
        'DevoluciónDeMaterialesToolStripMenuItem
        '
        Me.DevoluciónDeMaterialesToolStripMenuItem.Name = "DevoluciónDeMaterialesToolStripMenuItem"
        Me.DevoluciónDeMaterialesToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.DevoluciónDeMaterialesToolStripMenuItem.Text = "Devolución de Materiales"
        '
        'PresupuestoToolStripMenuItem
        '
        Me.PresupuestoToolStripMenuItem.Name = "PresupuestoToolStripMenuItem"
        Me.PresupuestoToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.PresupuestoToolStripMenuItem.Text = "Presupuesto"
        '
        'TesteoToolStripMenuItem
        '
        Me.TesteoToolStripMenuItem.Name = "TesteoToolStripMenuItem"
        Me.TesteoToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.TesteoToolStripMenuItem.Text = "Orden de Testeo"
        '
        'TesteoToolStripMenuItem1
        '
        Me.TesteoToolStripMenuItem1.Name = "TesteoToolStripMenuItem1"
        Me.TesteoToolStripMenuItem1.Size = New System.Drawing.Size(229, 22)
        Me.TesteoToolStripMenuItem1.Text = "Testeo"
        '
        'ProcesosToolStripMenuItem
        '
        Me.ProcesosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutorizarOrdenDeTrabajoToolStripMenuItem, Me.CerrarOrdenDeTrabajoToolStripMenuItem, Me.ConsultarOrdenDeTrabajoToolStripMenuItem, Me.ToolStripMenuItem11, Me.CotizaciónDeMonedasToolStripMenuItem, Me.RangoDeComprobantesToolStripMenuItem, Me.ConsultarESNToolStripMenuItem})
        Me.ProcesosToolStripMenuItem.Name = "ProcesosToolStripMenuItem"
        Me.ProcesosToolStripMenuItem.Size = New System.Drawing.Size(66, 46)
        Me.ProcesosToolStripMenuItem.Text = "&Procesos"
        '
        'AutorizarOrdenDeTrabajoToolStripMenuItem
        '
        Me.AutorizarOrdenDeTrabajoToolStripMenuItem.Name = "AutorizarOrdenDeTrabajoToolStripMenuItem"
        Me.AutorizarOrdenDeTrabajoToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.AutorizarOrdenDeTrabajoToolStripMenuItem.Text = "Autorizar Orden de Trabajo"
        '
        'CerrarOrdenDeTrabajoToolStripMenuItem
        '
        Me.CerrarOrdenDeTrabajoToolStripMenuItem.Name = "CerrarOrdenDeTrabajoToolStripMenuItem"
        Me.CerrarOrdenDeTrabajoToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.CerrarOrdenDeTrabajoToolStripMenuItem.Text = "Cerrar Orden de Trabajo"
        '
        'ConsultarOrdenDeTrabajoToolStripMenuItem
        '
        Me.ConsultarOrdenDeTrabajoToolStripMenuItem.Name = "ConsultarOrdenDeTrabajoToolStripMenuItem"
        Me.ConsultarOrdenDeTrabajoToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.ConsultarOrdenDeTrabajoToolStripMenuItem.Text = "Consultar Orden de Trabajo"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(215, 6)
        '
        'CotizaciónDeMonedasToolStripMenuItem
        '
        Me.CotizaciónDeMonedasToolStripMenuItem.Name = "CotizaciónDeMonedasToolStripMenuItem"
        Me.CotizaciónDeMonedasToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.CotizaciónDeMonedasToolStripMenuItem.Text = "Cotización de Monedas"
        '
        'RangoDeComprobantesToolStripMenuItem
        '
        Me.RangoDeComprobantesToolStripMenuItem.Name = "RangoDeComprobantesToolStripMenuItem"
        Me.RangoDeComprobantesToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.RangoDeComprobantesToolStripMenuItem.Text = "Rango de Comprobantes"
        '
        'ConsultarESNToolStripMenuItem
        '
        Me.ConsultarESNToolStripMenuItem.Name = "ConsultarESNToolStripMenuItem"
        Me.ConsultarESNToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.ConsultarESNToolStripMenuItem.Text = "Consultar ESN"
        '
        'InformesToolStripMenuItem
        '
        Me.InformesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RangosToolStripMenuItem, Me.OrdenDeTrabajoToolStripMenuItem1, Me.MaterialesToolStripMenuItem, Me.PresupuestosToolStripMenuItem, Me.OrdenDeTesteoToolStripMenuItem})
        Me.InformesToolStripMenuItem.Name = "InformesToolStripMenuItem"
        Me.InformesToolStripMenuItem.Size = New System.Drawing.Size(66, 46)
        Me.InformesToolStripMenuItem.Text = "&Informes"
        '
        'RangosToolStripMenuItem
        '
        Me.RangosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MonedasYCotizacionesToolStripMenuItem, Me.ComprobantesToolStripMenuItem})
        Me.RangosToolStripMenuItem.Name = "RangosToolStripMenuItem"
        Me.RangosToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.RangosToolStripMenuItem.Text = "Rangos"
        '
        'MonedasYCotizacionesToolStripMenuItem
        '
        Me.MonedasYCotizacionesToolStripMenuItem.Name = "MonedasYCotizacionesToolStripMenuItem"
        Me.MonedasYCotizacionesToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.MonedasYCotizacionesToolStripMenuItem.Text = "Monedas y Cotizaciones"
        '
        'ComprobantesToolStripMenuItem
        '
        Me.ComprobantesToolStripMenuItem.Name = "ComprobantesToolStripMenuItem"
        Me.ComprobantesToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.ComprobantesToolStripMenuItem.Text = "Comprobantes"
        '
        'OrdenDeTrabajoToolStripMenuItem1
        '
        Me.OrdenDeTrabajoToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PorFechaToolStripMenuItem, Me.PorClienteToolStripMenuItem, Me.EquiposEnTallerToolStripMenuItem, Me.ToolStripSeparator3, Me.SolucionesToolStripMenuItem, Me.ManoDeObraToolStripMenuItem, Me.ToolStripSeparator2, Me.AutorizadoPorFechaToolStripMenuItem, Me.CerradaPorFechaToolStripMenuItem, Me.ResumenDeOTToolStripMenuItem})
        Me.OrdenDeTrabajoToolStripMenuItem1.Name = "OrdenDeTrabajoToolStripMenuItem1"
        Me.OrdenDeTrabajoToolStripMenuItem1.Size = New System.Drawing.Size(180, 22)
        Me.OrdenDeTrabajoToolStripMenuItem1.Text = "Orden de Trabajo"
        '
        'PorFechaToolStripMenuItem
        '
        Me.PorFechaToolStripMenuItem.Name = "PorFechaToolStripMenuItem"
        Me.PorFechaToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.PorFechaToolStripMenuItem.Text = "Por Fecha"
        '
        'PorClienteToolStripMenuItem
        '
        Me.PorClienteToolStripMenuItem.Name = "PorClienteToolStripMenuItem"
        Me.PorClienteToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.PorClienteToolStripMenuItem.Text = "Por Cliente"
        '
        'EquiposEnTallerToolStripMenuItem
        '
        Me.EquiposEnTallerToolStripMenuItem.Name = "EquiposEnTallerToolStripMenuItem"
        Me.EquiposEnTallerToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.EquiposEnTallerToolStripMenuItem.Text = "Equipos en Taller"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(184, 6)
        '
        'SolucionesToolStripMenuItem
        '
        Me.SolucionesToolStripMenuItem.Name = "SolucionesToolStripMenuItem"
        Me.SolucionesToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.SolucionesToolStripMenuItem.Text = "Soluciones"
        '
        'ManoDeObraToolStripMenuItem
        '
        Me.ManoDeObraToolStripMenuItem.Name = "ManoDeObraToolStripMenuItem"
        Me.ManoDeObraToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.ManoDeObraToolStripMenuItem.Text = "Mano de Obra"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(184, 6)
        '
        'AutorizadoPorFechaToolStripMenuItem
        '
        Me.AutorizadoPorFechaToolStripMenuItem.Name = "AutorizadoPorFechaToolStripMenuItem"
        Me.AutorizadoPorFechaToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.AutorizadoPorFechaToolStripMenuItem.Text = "Autorizado por Fecha"
        '
        'CerradaPorFechaToolStripMenuItem
        '
        Me.CerradaPorFechaToolStripMenuItem.Name = "CerradaPorFechaToolStripMenuItem"
        Me.CerradaPorFechaToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.CerradaPorFechaToolStripMenuItem.Text = "Cerrada por Fecha"
        '
        'ResumenDeOTToolStripMenuItem
        '
        Me.ResumenDeOTToolStripMenuItem.Name = "ResumenDeOTToolStripMenuItem"
        Me.ResumenDeOTToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.ResumenDeOTToolStripMenuItem.Text = "Resumen de OT"
        '
        'MaterialesToolStripMenuItem
        '
        Me.MaterialesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PedidoToolStripMenuItem, Me.DevoluciónToolStripMenuItem})
        Me.MaterialesToolStripMenuItem.Name = "MaterialesToolStripMenuItem"
        Me.MaterialesToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.MaterialesToolStripMenuItem.Text = "Materiales"
        '
        'PedidoToolStripMenuItem
        '
        Me.PedidoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CargaToolStripMenuItem2, Me.MovimientoToolStripMenuItem})
        Me.PedidoToolStripMenuItem.Name = "PedidoToolStripMenuItem"
        Me.PedidoToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
        Me.PedidoToolStripMenuItem.Text = "Pedido"
        '
        'CargaToolStripMenuItem2
        '
        Me.CargaToolStripMenuItem2.Name = "CargaToolStripMenuItem2"
        Me.CargaToolStripMenuItem2.Size = New System.Drawing.Size(139, 22)
        Me.CargaToolStripMenuItem2.Text = "Carga"
        '
        'MovimientoToolStripMenuItem
        '
        Me.MovimientoToolStripMenuItem.Name = "MovimientoToolStripMenuItem"
        Me.MovimientoToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.MovimientoToolStripMenuItem.Text = "Movimiento"
        '
        'DevoluciónToolStripMenuItem
        '
        Me.DevoluciónToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CargaToolStripMenuItem3, Me.MovimientoToolStripMenuItem1})
        Me.DevoluciónToolStripMenuItem.Name = "DevoluciónToolStripMenuItem"
        Me.DevoluciónToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
        Me.DevoluciónToolStripMenuItem.Text = "Devolución"
        '
        'CargaToolStripMenuItem3
        '
        Me.CargaToolStripMenuItem3.Name = "CargaToolStripMenuItem3"
        Me.CargaToolStripMenuItem3.Size = New System.Drawing.Size(139, 22)
        Me.CargaToolStripMenuItem3.Text = "Carga"
        '
        'MovimientoToolStripMenuItem1
        '
        Me.MovimientoToolStripMenuItem1.Name = "MovimientoToolStripMenuItem1"
        Me.MovimientoToolStripMenuItem1.Size = New System.Drawing.Size(139, 22)
        Me.MovimientoToolStripMenuItem1.Text = "Movimiento"
        '
        'PresupuestosToolStripMenuItem
        '
        Me.PresupuestosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CargaToolStripMenuItem, Me.MovimientoToolStripMenuItem2})
        Me.PresupuestosToolStripMenuItem.Name = "PresupuestosToolStripMenuItem"
        Me.PresupuestosToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.PresupuestosToolStripMenuItem.Text = "Presupuestos"
        '
        'CargaToolStripMenuItem
        '
        Me.CargaToolStripMenuItem.Name = "CargaToolStripMenuItem"
        Me.CargaToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.CargaToolStripMenuItem.Text = "Carga"
        '
        'MovimientoToolStripMenuItem2
        '
        Me.MovimientoToolStripMenuItem2.Name = "MovimientoToolStripMenuItem2"
        Me.MovimientoToolStripMenuItem2.Size = New System.Drawing.Size(139, 22)
        Me.MovimientoToolStripMenuItem2.Text = "Movimiento"
        '
        'OrdenDeTesteoToolStripMenuItem
        '
        Me.OrdenDeTesteoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResumenOrdenDeTesteoToolStripMenuItem1})
        Me.OrdenDeTesteoToolStripMenuItem.Name = "OrdenDeTesteoToolStripMenuItem"
        Me.OrdenDeTesteoToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.OrdenDeTesteoToolStripMenuItem.Text = "Orden de Testeo"
        '
        'ResumenOrdenDeTesteoToolStripMenuItem1
        '
        Me.ResumenOrdenDeTesteoToolStripMenuItem1.Name = "ResumenOrdenDeTesteoToolStripMenuItem1"
        Me.ResumenOrdenDeTesteoToolStripMenuItem1.Size = New System.Drawing.Size(211, 22)
        Me.ResumenOrdenDeTesteoToolStripMenuItem1.Text = "Resumen Orden de Testeo"
        '
        'VentanaToolStripMenuItem
        '
        Me.VentanaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CerrarTodasToolStripMenuItem, Me.OrganizarToolStripMenuItem})
        Me.VentanaToolStripMenuItem.Name = "VentanaToolStripMenuItem"
        Me.VentanaToolStripMenuItem.Size = New System.Drawing.Size(61, 46)
        Me.VentanaToolStripMenuItem.Text = "&Ventana"
        '
        'CerrarTodasToolStripMenuItem
        '
        Me.CerrarTodasToolStripMenuItem.Name = "CerrarTodasToolStripMenuItem"
        Me.CerrarTodasToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.CerrarTodasToolStripMenuItem.Text = "Cerrar Todas"
        '
        'OrganizarToolStripMenuItem
        '
        Me.OrganizarToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CascadaToolStripMenuItem, Me.MosaicoToolStripMenuItem})
        Me.OrganizarToolStripMenuItem.Name = "OrganizarToolStripMenuItem"
        Me.OrganizarToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.OrganizarToolStripMenuItem.Text = "Organizar"
        '
        'CascadaToolStripMenuItem
        '
        Me.CascadaToolStripMenuItem.Name = "CascadaToolStripMenuItem"
        Me.CascadaToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.CascadaToolStripMenuItem.Text = "Cascada"
        '
        'MosaicoToolStripMenuItem
        '
        Me.MosaicoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HorizontalToolStripMenuItem, Me.VerticalToolStripMenuItem})
        Me.MosaicoToolStripMenuItem.Name = "MosaicoToolStripMenuItem"
        Me.MosaicoToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.MosaicoToolStripMenuItem.Text = "Mosaico"
        '
        'HorizontalToolStripMenuItem
        '
        Me.HorizontalToolStripMenuItem.Name = "HorizontalToolStripMenuItem"
        Me.HorizontalToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.HorizontalToolStripMenuItem.Text = "Horizontal"
        '
        'VerticalToolStripMenuItem
        '
        Me.VerticalToolStripMenuItem.Name = "VerticalToolStripMenuItem"
        Me.VerticalToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.VerticalToolStripMenuItem.Text = "Vertical"
        '
        'AyudaToolStripMenuItem
        '
        Me.AyudaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ElriVoToolStripMenuItem, Me.ContenidoToolStripMenuItem, Me.ToolStripSeparator4, Me.AcercaDeToolStripMenuItem})
        Me.AyudaToolStripMenuItem.Name = "AyudaToolStripMenuItem"
        Me.AyudaToolStripMenuItem.Size = New System.Drawing.Size(53, 46)
        Me.AyudaToolStripMenuItem.Text = "Ayuda"
        '
        'ElriVoToolStripMenuItem
        '
        Me.ElriVoToolStripMenuItem.Name = "ElriVoToolStripMenuItem"
        Me.ElriVoToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.ElriVoToolStripMenuItem.Text = "ElriVo®"
        '
        'ContenidoToolStripMenuItem
        '
        Me.ContenidoToolStripMenuItem.Name = "ContenidoToolStripMenuItem"
        Me.ContenidoToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.ContenidoToolStripMenuItem.Text = "Contenido"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(132, 6)
        '
        'AcercaDeToolStripMenuItem
        '
        Me.AcercaDeToolStripMenuItem.Name = "AcercaDeToolStripMenuItem"
        Me.AcercaDeToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.AcercaDeToolStripMenuItem.Text = "Acerca de..."
        '
        'Timer2
        '
        Me.Timer2.Interval = 50
        '
        'MDIServicios
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(1370, 568)
        Me.Controls.Add(Me.tlpMenu)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.WinPopup1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MinimumSize = New System.Drawing.Size(800, 0)
        Me.Name = "MDIServicios"
        Me.Padding = New System.Windows.Forms.Padding(0, 50, 0, 0)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.tlpMenu.ResumeLayout(False)
        Me.tlpMenu.PerformLayout()
        Me.msMenuPrincipal.ResumeLayout(False)
        Me.msMenuPrincipal.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class

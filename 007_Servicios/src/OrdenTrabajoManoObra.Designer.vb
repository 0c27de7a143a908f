<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class OrdenTrabajoManoObra
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TopLeftColor, BottomRightColor As LaMarvin.Windows.Forms.ColorPicker
    Friend WithEvents Panel2 As Panel
    Friend WithEvents cmdNuevo, cmdModificar, cmdGrabar, cmdCancelar, cmdEliminar, cmdPrimero, cmdAnterior, cmdSiguiente, cmdUltimo, cmdBuscar As Button
    Friend WithEvents lblNumero, lblComprobante, lblSucursal, lblFecha, lblCliente, lblProducto, lblTecnico As Label
    Friend WithEvents txtTecnico, txtDescripcion As TextBox
    Friend WithEvents txtHora, txtImporte As TxtMoneda.TxtMoneda
    Friend WithEvents txtFecha As Fecha.Fecha
    Friend WithEvents chkEstado As CheckBox
    Friend WithEvents cmdVolcar, cmdBorrar As Button
    Friend WithEvents dgDetalle As DataGrid

    Private tabulador As Integer

    ''' <summary>
    ''' Places a caption at (x, y) and after it the control (and its description, if any); the
    ''' controls take the tab order in which they are placed.
    ''' </summary>
    Private Sub Campo(ByVal x As Integer, ByVal y As Integer, ByVal titulo As String, ByVal control As Control, ByVal ancho As Integer, Optional ByVal descripcion As Label = Nothing)
        If titulo <> "" Then Controls.Add(New Label With {.Text = titulo, .Location = New Point(x, y + 2), .Size = New Size(128, 20), .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleRight})
        control.Location = New Point(x + 132, y + 2)
        control.Width = ancho
        control.TabIndex = tabulador : tabulador += 1
        If TypeOf control Is Label Then control.BackColor = Color.Transparent
        Controls.Add(control)
        If descripcion IsNot Nothing Then
            descripcion.Location = New Point(x + 136 + ancho, y + 2)
            descripcion.Size = New Size(400 - ancho, 20)
            descripcion.BackColor = Color.Transparent
            Controls.Add(descripcion)
        End If
    End Sub

    Private Function Boton(ByVal nombre As String, ByVal texto As String, ByVal y As Integer) As Button
        Dim b As New Button With {.Name = nombre, .Text = texto, .Location = New Point(2, y), .Size = New Size(76, 24), .FlatStyle = FlatStyle.Popup, .BackColor = Color.Transparent}
        Panel2.Controls.Add(b)
        Return b
    End Function

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        SuspendLayout()
        TopLeftColor = New LaMarvin.Windows.Forms.ColorPicker With {.Name = "TopLeftColor", .Color = Color.Moccasin, .Location = New Point(0, 0), .Size = New Size(12, 12), .TextDisplayed = False}
        BottomRightColor = New LaMarvin.Windows.Forms.ColorPicker With {.Name = "BottomRightColor", .Color = Color.LightCoral, .Location = New Point(956, 536), .Size = New Size(12, 12), .TextDisplayed = False, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        Panel2 = New Panel With {.Name = "Panel2", .Location = New Point(884, 8), .Size = New Size(80, 276), .BackColor = Color.Transparent, .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        cmdNuevo = Boton("cmdNuevo", "&Nuevo", 0)
        cmdModificar = Boton("cmdModificar", "&Modificar", 26)
        cmdGrabar = Boton("cmdGrabar", "&Grabar", 52)
        cmdCancelar = Boton("cmdCancelar", "&Cancelar", 78)
        cmdEliminar = Boton("cmdEliminar", "&Eliminar", 104)
        cmdPrimero = Boton("cmdPrimero", "|<", 136)
        cmdAnterior = Boton("cmdAnterior", "<", 162)
        cmdSiguiente = Boton("cmdSiguiente", ">", 188)
        cmdUltimo = Boton("cmdUltimo", ">|", 214)
        cmdBuscar = Boton("cmdBuscar", "&Buscar", 246)

        lblNumero = New Label With {.Name = "lblNumero", .Height = 22, .Font = New Font("Microsoft Sans Serif", 12.0!, FontStyle.Bold), .ForeColor = Color.IndianRed}
        lblComprobante = New Label With {.Name = "lblComprobante"}
        lblSucursal = New Label With {.Name = "lblSucursal"}
        lblFecha = New Label With {.Name = "lblFecha"}
        lblCliente = New Label With {.Name = "lblCliente"}
        lblProducto = New Label With {.Name = "lblProducto"}
        txtTecnico = New TextBox With {.Name = "txtTecnico"} : lblTecnico = New Label With {.Name = "lblTecnico"}
        txtDescripcion = New TextBox With {.Name = "txtDescripcion", .MaxLength = 500}
        txtHora = New TxtMoneda.TxtMoneda(components) With {.Name = "txtHora"}
        txtImporte = New TxtMoneda.TxtMoneda(components) With {.Name = "txtImporte"}
        chkEstado = New CheckBox With {.Name = "chkEstado", .Text = "Estado", .BackColor = Color.Transparent}
        txtFecha = New Fecha.Fecha With {.Name = "txtFecha"}
        cmdVolcar = New Button With {.Name = "cmdVolcar", .Text = "Agregar", .Location = New Point(680, 242), .Size = New Size(76, 24), .FlatStyle = FlatStyle.Popup}
        cmdBorrar = New Button With {.Name = "cmdBorrar", .Text = "Quitar", .Location = New Point(760, 242), .Size = New Size(76, 24), .FlatStyle = FlatStyle.Popup}
        dgDetalle = New DataGrid With {.Name = "dgDetalle", .Location = New Point(8, 276), .Size = New Size(956, 254), .ReadOnly = True, .CaptionVisible = False,
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}

        Campo(8, 8, "Orden de Trabajo", lblNumero, 100, lblComprobante)
        Campo(8, 34, "Sucursal", lblSucursal, 400)
        Campo(8, 60, "Fecha de Movimiento", lblFecha, 100)
        Campo(8, 86, "Cliente", lblCliente, 400)
        Campo(8, 112, "Producto", lblProducto, 400)
        Campo(8, 150, "Técnico*", txtTecnico, 60, lblTecnico)
        Campo(8, 188, "Descripción*", txtDescripcion, 530)
        Campo(8, 214, "Horas*", txtHora, 60)
        Campo(208, 214, "Importe", txtImporte, 100)
        Campo(456, 214, "", chkEstado, 80)
        Campo(8, 240, "Fecha*", txtFecha, 80)
        cmdVolcar.TabIndex = tabulador
        cmdBorrar.TabIndex = tabulador + 1
        Controls.AddRange(New Control() {TopLeftColor, BottomRightColor, Panel2, cmdVolcar, cmdBorrar, dgDetalle})

        AutoScaleBaseSize = New Size(5, 13)
        ClientSize = New Size(972, 540)
        KeyPreview = True
        Name = "OrdenTrabajoManoObra"
        Text = "Mano de Obra por Técnico"
        ResumeLayout(False)
    End Sub
End Class

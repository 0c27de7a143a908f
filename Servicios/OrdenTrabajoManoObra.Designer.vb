<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class OrdenTrabajoManoObra
    Inherits FormOrden

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblNumero, lblComprobante, lblSucursal, lblFecha, lblCliente, lblProducto, lblTecnico As Label
    Friend WithEvents txtTecnico, txtDescripcion As TextBox
    Friend WithEvents txtHora, txtImporte As TxtMoneda.TxtMoneda
    Friend WithEvents txtFecha As Fecha.Fecha
    Friend WithEvents chkEstado As CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        SuspendLayout()
        Armar(540, 276, 242, 276)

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

        Campo(8, 8, "Orden de Trabajo", lblNumero, 100, lblComprobante, 400)
        Campo(8, 34, "Sucursal", lblSucursal, 400)
        Campo(8, 60, "Fecha de Movimiento", lblFecha, 100)
        Campo(8, 86, "Cliente", lblCliente, 400)
        Campo(8, 112, "Producto", lblProducto, 400)
        Campo(8, 150, "Técnico*", txtTecnico, 60, lblTecnico, 400)
        Campo(8, 188, "Descripción*", txtDescripcion, 530)
        Campo(8, 214, "Horas*", txtHora, 60)
        Campo(208, 214, "Importe", txtImporte, 100)
        Campo(456, 214, "", chkEstado, 80)
        Campo(8, 240, "Fecha*", txtFecha, 80)
        Terminar(540)
        Name = "OrdenTrabajoManoObra"
        Text = "Mano de Obra por Técnico"
        ResumeLayout(False)
    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class OrdenTrabajo
    Inherits FormOrden

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdReporte As Button
    Friend WithEvents txtSucursal, txtTipoComprobante, txtTecnico, txtHoraRecepcion, txtCliente, txtContacto2 As TextBox
    Friend WithEvents txtRecepcion, txtProducto, txtMarca, txtModelo, txtESN, txtHoraPrometido, txtTecnicoAsignado, txtObservacion, txtProblema As TextBox
    Friend WithEvents txtFechaMovimiento, txtFechaProceso, txtFechaRecepcion, txtFechaPrometido As Fecha.Fecha
    Friend WithEvents lblSucursal, lblTipoComprobante, lblNumero, lblTecnico, lblCliente, lblTelefono, lblRecepcion, lblProducto, lblTecnicoAsignado, lblComprobantesEnlazados As Label
    Friend WithEvents chkGarantia, chkAvisado As CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        SuspendLayout()
        Armar(600, 300, 352, 400)
        cmdReporte = Boton("cmdReporte", "&Imprimir", 272)

        txtSucursal = New TextBox With {.Name = "txtSucursal"} : lblSucursal = New Label With {.Name = "lblSucursal"}
        txtTipoComprobante = New TextBox With {.Name = "txtTipoComprobante"} : lblTipoComprobante = New Label With {.Name = "lblTipoComprobante"}
        lblNumero = New Label With {.Name = "lblNumero", .Height = 22, .Font = New Font("Microsoft Sans Serif", 12.0!, FontStyle.Bold), .ForeColor = Color.IndianRed, .BackColor = Color.Transparent}
        txtFechaMovimiento = New Fecha.Fecha With {.Name = "txtFechaMovimiento"}
        txtFechaProceso = New Fecha.Fecha With {.Name = "txtFechaProceso"}
        txtTecnico = New TextBox With {.Name = "txtTecnico"} : lblTecnico = New Label With {.Name = "lblTecnico"}
        txtFechaRecepcion = New Fecha.Fecha With {.Name = "txtFechaRecepcion"}
        txtHoraRecepcion = New TextBox With {.Name = "txtHoraRecepcion", .MaxLength = 8}
        txtCliente = New TextBox With {.Name = "txtCliente"} : lblCliente = New Label With {.Name = "lblCliente"}
        lblTelefono = New Label With {.Name = "lblTelefono", .BackColor = Color.Transparent}
        txtContacto2 = New TextBox With {.Name = "txtContacto2", .MaxLength = 60}
        txtRecepcion = New TextBox With {.Name = "txtRecepcion"} : lblRecepcion = New Label With {.Name = "lblRecepcion"}
        txtProducto = New TextBox With {.Name = "txtProducto"} : lblProducto = New Label With {.Name = "lblProducto"}
        txtMarca = New TextBox With {.Name = "txtMarca", .MaxLength = 60}
        txtModelo = New TextBox With {.Name = "txtModelo", .MaxLength = 60}
        txtESN = New TextBox With {.Name = "txtESN", .MaxLength = 60}
        chkGarantia = New CheckBox With {.Name = "chkGarantia", .Text = "Garantía", .BackColor = Color.Transparent}
        chkAvisado = New CheckBox With {.Name = "chkAvisado", .Text = "Avisado", .BackColor = Color.Transparent}
        txtFechaPrometido = New Fecha.Fecha With {.Name = "txtFechaPrometido"}
        txtHoraPrometido = New TextBox With {.Name = "txtHoraPrometido", .MaxLength = 8}
        txtTecnicoAsignado = New TextBox With {.Name = "txtTecnicoAsignado"} : lblTecnicoAsignado = New Label With {.Name = "lblTecnicoAsignado"}
        txtObservacion = New TextBox With {.Name = "txtObservacion", .Multiline = True, .Height = 46, .MaxLength = 1000}
        lblComprobantesEnlazados = New Label With {.Name = "lblComprobantesEnlazados", .Location = New Point(8, 326), .Size = New Size(860, 20), .BackColor = Color.Transparent}
        txtProblema = New TextBox With {.Name = "txtProblema", .Multiline = True, .Height = 40, .MaxLength = 500}

        Campo(8, 8, "Sucursal*", txtSucursal, 60, lblSucursal)
        Campo(8, 34, "Tipo de Comprobante*", txtTipoComprobante, 60, lblTipoComprobante)
        Campo(8, 60, "Número", lblNumero, 120)
        Campo(8, 86, "Fecha de Movimiento*", txtFechaMovimiento, 80)
        Campo(8, 112, "Fecha de Proceso*", txtFechaProceso, 80)
        Campo(8, 138, "Recibido por*", txtTecnico, 60, lblTecnico)
        Campo(8, 164, "Fecha de Recepción", txtFechaRecepcion, 80)
        Campo(8, 190, "Hora de Recepción", txtHoraRecepcion, 60)
        Campo(8, 216, "Cliente*", txtCliente, 60, lblCliente)
        Campo(8, 242, "Teléfono", lblTelefono, 200)
        Campo(8, 268, "Segundo Contacto", txtContacto2, 240)
        Campo(448, 8, "Recepción Nº", txtRecepcion, 60, lblRecepcion)
        Campo(448, 34, "Producto*", txtProducto, 100, lblProducto)
        Campo(448, 60, "Marca", txtMarca, 200)
        Campo(448, 86, "Modelo", txtModelo, 200)
        Campo(448, 112, "ESN", txtESN, 200)
        Campo(448, 138, "", chkGarantia, 90)
        Campo(548, 138, "", chkAvisado, 90)
        Campo(448, 164, "Fecha Prometida*", txtFechaPrometido, 80)
        Campo(448, 190, "Hora Prometida", txtHoraPrometido, 60)
        Campo(448, 216, "Técnico Asignado", txtTecnicoAsignado, 60, lblTecnicoAsignado)
        Campo(448, 242, "Observación", txtObservacion, 290)
        Campo(8, 352, "Problema*", txtProblema, 530)
        Controls.Add(lblComprobantesEnlazados)
        Terminar(600)
        Name = "OrdenTrabajo"
        Text = "Orden de Trabajo"
        ResumeLayout(False)
    End Sub
End Class

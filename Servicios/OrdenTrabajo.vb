''' <summary>
''' The work order (Orden de Trabajo): the equipment of a client taken in for repair, with its
''' branch, voucher type and number (DETPC of this PC), dates and hours, the reception and the
''' assigned technicians, product, warranty and the lines of its problems. permisoMod, set by the
''' main window from the "Cambiar Tecnico" right, lets a modification change the assigned technician.
''' </summary>
Public Class OrdenTrabajo

    Public permisoMod As Boolean

    ''' <summary>
    ''' Per lookup field: key column, table, description and the typed number (with the condition
    ''' the number must meet) that Funcion.validacion_codigo_tabla_dependiente checks.
    ''' </summary>
    Private Shared ReadOnly Tablas As New Dictionary(Of String, String()) From {
        {"txtSucursal", {"CODSUCURSAL", "SUCURSAL", "DESSUCURSAL", "NUMSUCURSAL"}},
        {"txtTipoComprobante", {"CODCOMPROBANTE", "TIPOCOMPROBANTE", "DESCOMPROBANTE", "NUMTIPOCOMPRO"}},
        {"txtTecnico", {"CODTECNICO", "OTTECNICO", "DESTECNICO", "RECEPCION = 1 AND NUMTECNICO"}},
        {"txtTecnicoAsignado", {"CODTECNICO", "OTTECNICO", "DESTECNICO", "NUMTECNICO"}},
        {"txtCliente", {"CODCLIENTE", "CLIENTES", "RTRIM(APELLIDO)+' '+RTRIM(NOMBRE)", "NUMCLIENTE"}},
        {"txtProducto", {"CODPRODUCTO", "PRODUCTOS", "DESPRODUCTO", "CODIGOBARRA"}},
        {"txtRecepcion", {"CODRECEPCION", "OTRECEPCION", "CONTACTO", "NUMRECEPCION"}}}

#Region "FUNCIONES Y PROCEDIMIENTOS DEL SISTEMA"

    ''' <summary>
    ''' A Tag of 0 means no record (Me) or no code chosen (the lookup fields).
    ''' </summary>
    Private Sub Limpiar()
        Me.Tag = 0
        For Each control As Control In Controls
            If TypeOf control Is TextBox Then control.Text = "" : control.Tag = 0
        Next
        For Each etiqueta As Label In {lblSucursal, lblTipoComprobante, lblNumero, lblTecnico, lblCliente, lblTelefono, lblRecepcion, lblProducto, lblTecnicoAsignado, lblComprobantesEnlazados}
            etiqueta.Text = ""
        Next
        chkGarantia.Checked = False
        chkAvisado.Checked = False
        dtDetalle.Rows.Clear()
        linea = -1
    End Sub

    ''' <summary>
    ''' The form opens ready for a new order.
    ''' </summary>
    Private Sub OrdenTrabajo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        dtDetalle.Columns.Add("LIN", GetType(Long))
        dtDetalle.Columns.Add("DESCRIPCION", GetType(String))
        Grilla(New DataGridTextMultiColumn With {.MappingName = "DESCRIPCION", .HeaderText = "Descripción del Problema", .Width = 860})
        tituloTecnico = "Recepción"
        Limpiar()
        HabilitarBotones(True)
        Nuevo()
    End Sub

#End Region

#Region "EVENTOS DE LOS BOTONES"

    Private Sub cmdNuevo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNuevo.Click
        Nuevo()
    End Sub

    Private Sub cmdModificar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdModificar.Click
        Modificar()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelar.Click
        Cancelar()
    End Sub

    ''' <summary>
    ''' Prints the order whose key is in Me.Tag; the viewer is not modal.
    ''' </summary>
    Private Sub cmdReporte_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdReporte.Click
        Ver = New VerInformes
        reporte = New Reportes.impOrdenTrabajo
        reporte.SetDataSource(informe.ImpOrdenTrabajo(CLng(Val(Me.Tag))))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub cmdBorrar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBorrar.Click
        EliminarDetalle(txtProblema)
    End Sub

#End Region

#Region "EVENTOS DE LAS ENTRADAS"

    ''' <summary>
    ''' Up and Down walk the fields in tab order.
    ''' </summary>
    Private Sub Campo_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtSucursal.KeyDown, txtTipoComprobante.KeyDown,
            txtFechaMovimiento.KeyDown, txtFechaProceso.KeyDown, txtTecnico.KeyDown, txtFechaRecepcion.KeyDown, txtHoraRecepcion.KeyDown,
            txtCliente.KeyDown, txtContacto2.KeyDown, txtRecepcion.KeyDown, txtProducto.KeyDown, txtMarca.KeyDown, txtModelo.KeyDown,
            txtESN.KeyDown, txtFechaPrometido.KeyDown, txtHoraPrometido.KeyDown, txtTecnicoAsignado.KeyDown, txtObservacion.KeyDown, txtProblema.KeyDown
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
            SelectNextControl(CType(sender, Control), e.KeyCode = Keys.Down, True, False, True)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only the keys of StringCadena enter the text fields (the date fields check their own).
    ''' Enter moves on (in the problem, it adds the line, or goes to Grabar when it is empty);
    ''' * opens the search list of a lookup field, or in a date field tells why its date is refused.
    ''' </summary>
    Private Sub Campo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtSucursal.KeyPress, txtTipoComprobante.KeyPress,
            txtFechaMovimiento.KeyPress, txtFechaProceso.KeyPress, txtTecnico.KeyPress, txtFechaRecepcion.KeyPress, txtHoraRecepcion.KeyPress,
            txtCliente.KeyPress, txtContacto2.KeyPress, txtRecepcion.KeyPress, txtProducto.KeyPress, txtMarca.KeyPress, txtModelo.KeyPress,
            txtESN.KeyPress, txtFechaPrometido.KeyPress, txtHoraPrometido.KeyPress, txtTecnicoAsignado.KeyPress, txtObservacion.KeyPress, txtProblema.KeyPress
        Dim caja As TextBox = CType(sender, TextBox)
        If Not TypeOf caja Is Fecha.Fecha AndAlso InStr(StringCadena, e.KeyChar) = 0 Then e.Handled = True : Exit Sub
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            If caja IsNot txtProblema Then
                SelectNextControl(caja, True, True, False, True)
            ElseIf txtProblema.Text.Trim = "" Then
                If cmdGrabar.Enabled Then cmdGrabar.Focus() Else cmdNuevo.Focus()
            Else
                AgregarDetalle()
            End If
        ElseIf e.KeyChar = "*"c Then
            If TypeOf caja Is Fecha.Fecha Then
                Mensaje(CType(caja, Fecha.Fecha).Mensaje)
            ElseIf Tablas.ContainsKey(caja.Name) Then
                e.Handled = True
                If Not caja.ReadOnly Then Buscar(caja)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The search list of a lookup field; the choice fills its code, number and description.
    ''' </summary>
    Private Sub Buscar(ByVal caja As TextBox)
        Select Case caja.Name
            Case "txtSucursal" : Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            Case "txtTipoComprobante" : Buscar_Tabla("TIPOCOMPROBANTE", "DESCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "Buscar Tipo de Comprobante", "", "", "", "", "", "", "", "", "", "", "", "")
            Case "txtTecnico" : Buscar_Tabla("OTTECNICO", "DESTECNICO", "CODTECNICO", "NUMTECNICO", "Buscar Recepción", "RECEPCION = 1 AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            Case "txtTecnicoAsignado" : Buscar_Tabla("OTTECNICO", "DESTECNICO", "CODTECNICO", "NUMTECNICO", "Buscar Técnico", "", "", "", "", "", "", "", "", "", "", "", "")
            Case "txtCliente" : Buscar_Tabla("CLIENTES", "RTRIM(APELLIDO)+' '+RTRIM(NOMBRE)", "CODCLIENTE", "NUMCLIENTE", "Buscar Clientes", "", "", "", "NUMCEDULA", "DNI", "RUC", "RUC", "FECHAINGRESO", "Fecha de Ingreso", "", "", "")
            Case "txtProducto" : Buscar_Tabla("PRODUCTOS", "DESPRODUCTO", "CODPRODUCTO", "CODIGOBARRA", "Buscar Productos", "", "", "", "CODIGOORIGINAL", "Código Original", "CONVERT(VARCHAR, FECHAINGRESO, 103)", "Ingreso", "", "", "", "", "")
            Case "txtRecepcion" : Buscar_Tabla("OTRECEPCION R INNER JOIN CLIENTES CL ON R.CODCLIENTE = CL.CODCLIENTE", "R.CONTACTO", "CODRECEPCION", "R.NUMRECEPCION", "Buscar Recepción",
                                               "R.CODEMPRESA = ", "", "", "RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)", "Cliente", "CONVERT(VARCHAR(10), R.FECHARECEPCION, 103)", "Fecha", "", "", "", "", "")
        End Select
        If Campo_clave_tablas <> 0 Then
            caja.Tag = Campo_clave_tablas
            caja.Text = Campo_numero_tablas
            Controls("lbl" & caja.Name.Substring(3)).Text = Campo_descripcion_tablas
        End If
    End Sub

    ''' <summary>
    ''' While Grabar is enabled, a typed number must exist: its code goes to Tag and its description
    ''' to the label beside it. A new voucher type also gives the next number of its range.
    ''' </summary>
    Private Sub Campo_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtSucursal.Validated, txtTipoComprobante.Validated,
            txtTecnico.Validated, txtTecnicoAsignado.Validated, txtCliente.Validated, txtProducto.Validated, txtRecepcion.Validated
        Dim caja As TextBox = CType(sender, TextBox)
        Dim t() As String = Tablas(caja.Name)
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, caja, CType(Controls("lbl" & caja.Name.Substring(3)), Label), t(0), t(1), t(2), t(3), EmpCodigo))
        If Not cmdGrabar.Enabled Then Exit Sub
        If caja Is txtTipoComprobante AndAlso Not txtTipoComprobante.ReadOnly Then NumeroComprobante()
        If caja Is txtCliente Then lblTelefono.Text = funcion.Descripcion_Tabla("RTRIM(TELEFONO)", "CLIENTES", "CODCLIENTE", Val(txtCliente.Tag), EmpCodigo)
    End Sub

    ''' <summary>
    ''' The next number of the voucher type comes from DETPC (one row per branch, voucher type and
    ''' PC): ULTIMO + 1, only up to RANGO2. Without a number the voucher type is refused.
    ''' </summary>
    Private Sub NumeroComprobante()
        lblNumero.Text = ""
        nomImpresora = ""
        If Val(txtTipoComprobante.Tag) = 0 Then Exit Sub
        Dim filtro As String = "CODSUCURSAL = " & Val(txtSucursal.Tag) & " AND CODCOMPROBANTE = " & Val(txtTipoComprobante.Tag) & " AND IP"
        Try
            nomImpresora = funcion.Descripcion_Tabla("IMPRESORA", "DETPC", filtro, IpMaquina, EmpCodigo)
            If funcion.Validar_Tabla_cod_string("ULTIMO", "DETPC", filtro, IpMaquina, EmpCodigo) Then
                Dim numero As Long = Val(funcion.Descripcion_Tabla("ULTIMO", "DETPC", filtro, IpMaquina, EmpCodigo)) + 1
                If numero <= funcion.Validar_Tabla("RANGO2", "DETPC", filtro, IpMaquina, EmpCodigo) Then lblNumero.Text = numero
            End If
        Catch
            Mensaje("A ocurrido un error con el nombre de impresora y el último número de comprobante")
        End Try
        If lblNumero.Text = "" Then
            Mensaje("Este comprobante no tiene un rango de número asignado")
            nomImpresora = ""
            txtTipoComprobante.Tag = 0
            txtTipoComprobante.Text = ""
            lblTipoComprobante.Text = ""
            txtTipoComprobante.Focus()
        ElseIf nomImpresora = "" Or nomImpresora = "0" Then
            Mensaje("Esta maquina no tiene definida una impresora válida")
        End If
    End Sub

    ''' <summary>
    ''' A new promise date tells how many open orders are already promised for that day.
    ''' </summary>
    Private Sub txtFechaPrometido_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtFechaPrometido.Validated
        If cmdGrabar.Enabled And txtFechaPrometido.FechaCadena <> "" Then
            Mensaje("Órdenes prometidas para el " & txtFechaPrometido.FechaCadena & ": " & objOrdenTrabajo.OrdenesPrometidas(txtFechaPrometido.FechaCadena))
        End If
    End Sub

#End Region

#Region "NUEVO, MODIFICAR, GRABAR, CANCELAR Y ELIMINAR"

    ''' <summary>
    ''' The branch defaults to SucCodigo and the dates of movement, process and reception to today;
    ''' the voucher type is left empty, so that its validation gives the number.
    ''' </summary>
    Private Sub Nuevo()
        HabilitarBotones(False)
        Limpiar()
        cmdGrabar.Text = "&Grabar"
        txtSucursal.ReadOnly = False
        txtTipoComprobante.ReadOnly = False
        txtTecnicoAsignado.ReadOnly = False
        txtSucursal.Tag = SucCodigo
        txtSucursal.Text = funcion.Descripcion_Tabla("NUMSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        lblSucursal.Text = funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        For Each fecha As Fecha.Fecha In {txtFechaMovimiento, txtFechaProceso, txtFechaRecepcion}
            fecha.FechaDate = Today
        Next
        txtHoraRecepcion.Text = Now.ToString("HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        txtSucursal.Focus()
    End Sub

    ''' <summary>
    ''' Branch, voucher type and number stay as stored; the assigned technician changes only with
    ''' the "Cambiar Tecnico" right (permisoMod).
    ''' </summary>
    Private Sub Modificar()
        If Val(Me.Tag) = 0 OrElse Cerrada("modificado") Then Exit Sub
        Dim form As New frmMensaje
        form.lblMensaje.Text = "Desea modificar el Comprobante"
        If form.ShowDialog() = DialogResult.Yes Then
            HabilitarBotones(False)
            cmdGrabar.Text = "&Grabar Mod."
            txtSucursal.ReadOnly = True
            txtTipoComprobante.ReadOnly = True
            txtTecnicoAsignado.ReadOnly = Not permisoMod
            txtTecnico.Focus()
        End If
        form.Dispose()
    End Sub

    ''' <summary>
    ''' The button text is the mode: "&amp;Grabar" inserts, "&amp;Grabar Mod." updates. A new order
    ''' is then shown from the list, where it is the last one, with its number.
    ''' </summary>
    Protected Overrides Sub Grabar()
        If Falta(Val(txtSucursal.Tag) = 0, "Ingrese una Sucursal", txtSucursal) OrElse
           Falta(Val(txtTipoComprobante.Tag) = 0, "Ingrese un Tipo de Comprobante", txtTipoComprobante) OrElse
           Falta(lblNumero.Text = "", "Este comprobante no tiene un rango asignado", txtTipoComprobante) OrElse
           Falta(txtFechaMovimiento.FechaCadena = "", "Ingrese una Fecha de Movimiento", txtFechaMovimiento) OrElse
           Falta(txtFechaProceso.FechaCadena = "", "Ingrese una Fecha de Proceso", txtFechaProceso) OrElse
           Falta(Val(txtTecnico.Tag) = 0, "Ingrese un encargado de la recepción", txtTecnico) OrElse
           Falta(Val(txtCliente.Tag) = 0, "Ingrese un Cliente", txtCliente) OrElse
           Falta(Val(txtProducto.Tag) = 0, "Ingrese un Producto", txtProducto) OrElse
           Falta(txtFechaPrometido.FechaCadena = "", "Ingrese una Fecha Prometida", txtFechaPrometido) OrElse
           Falta(dtDetalle.Rows.Count = 0, "Ingrese el detalle de la Orden de Trabajo", txtProblema) Then Exit Sub
        Dim nuevo As Boolean = cmdGrabar.Text = "&Grabar"
        Dim avisado As Short = If(chkAvisado.Checked, 1, 0)
        Dim recepcion As String = CStr(CLng(Val(txtRecepcion.Tag)))
        Dim hecho As Boolean
        If nuevo Then
            hecho = objOrdenTrabajo.Insertar(txtFechaMovimiento.FechaCadena, txtFechaProceso.FechaCadena, Val(txtTecnico.Tag), Val(txtCliente.Tag), txtMarca.Text.Trim, txtModelo.Text.Trim, txtESN.Text.Trim,
                chkGarantia.Checked, txtObservacion.Text.Trim, dtDetalle, IpMaquina, Val(txtSucursal.Tag), Val(txtTipoComprobante.Tag), UsuCodigo, EmpCodigo, txtFechaRecepcion.FechaCadena,
                txtHoraRecepcion.Text.Trim, txtFechaPrometido.FechaCadena, txtHoraPrometido.Text.Trim, Val(txtProducto.Tag), Val(txtTecnicoAsignado.Tag), avisado, recepcion, txtContacto2.Text.Trim)
        Else
            hecho = objOrdenTrabajo.Modificar(Val(Me.Tag), lblNumero.Text, Val(txtTipoComprobante.Tag), txtFechaMovimiento.FechaCadena, txtFechaProceso.FechaCadena, Val(txtTecnico.Tag), Val(txtCliente.Tag),
                txtMarca.Text.Trim, txtModelo.Text.Trim, txtESN.Text.Trim, chkGarantia.Checked, txtObservacion.Text.Trim, dtDetalle, Val(txtSucursal.Tag), UsuCodigo, EmpCodigo, txtFechaRecepcion.FechaCadena,
                txtHoraRecepcion.Text.Trim, txtFechaPrometido.FechaCadena, txtHoraPrometido.Text.Trim, Val(txtProducto.Tag), Val(txtTecnicoAsignado.Tag), avisado, recepcion, txtContacto2.Text.Trim)
        End If
        If Not hecho Then
            Mensaje(If(nuevo, "El registro no se ha guardado", "Registro No se Modifico"))
            Exit Sub
        End If
        Mensaje(If(nuevo, "Registro guardado correctamente", "Registro Modificado"))
        HabilitarBotones(True)
        cmdGrabar.Text = "&Grabar"
        CargarDatos = True
        If nuevo Then Ir(Integer.MaxValue) Else Mostrar()
        cmdNuevo.Focus()
    End Sub

    ''' <summary>
    ''' A modification goes back to the stored order; a new one clears the form and shows the list.
    ''' </summary>
    Private Sub Cancelar()
        HabilitarBotones(True)
        CargarDatos = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            Mostrar()
        Else
            Limpiar()
            Ir(BindingContext(dtCodigo).Position)
        End If
        cmdNuevo.Focus()
    End Sub

    Protected Overrides Sub Eliminar()
        If Val(Me.Tag) = 0 OrElse Cerrada("eliminado") Then Exit Sub
        Dim form As New frmMensaje
        form.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
        If form.ShowDialog() = DialogResult.Yes Then
            If objOrdenTrabajo.Eliminar(Val(Me.Tag), lblNumero.Text, Val(txtTipoComprobante.Tag), txtFechaMovimiento.FechaCadena, txtFechaProceso.FechaCadena, Val(txtTecnico.Tag), Val(txtCliente.Tag), dtDetalle, Val(txtSucursal.Tag), UsuCodigo, EmpCodigo) Then
                Limpiar()
                CargarDatos = True
                Ir(BindingContext(dtCodigo).Position)
                Mensaje("Registro Eliminado")
            Else
                Mensaje("Registro no eliminado")
            End If
        End If
        form.Dispose()
        cmdNuevo.Focus()
    End Sub

#End Region

#Region "NAVEGACION Y DATOS"

    Private Shared Sub Poner(ByVal caja As TextBox, ByVal etiqueta As Label, ByVal fila As DataRow, ByVal codigo As String, ByVal numero As String, ByVal descripcion As String)
        caja.Tag = If(IsDBNull(fila(codigo)), 0, fila(codigo))
        caja.Text = "" & fila(numero)
        etiqueta.Text = "" & fila(descripcion)
    End Sub

    ''' <summary>
    ''' Shows the stored order whose key is in Me.Tag, with its problem lines.
    ''' </summary>
    Protected Overrides Sub Mostrar()
        Dim tabla As DataTable = objOrdenTrabajo.DsRecorrerDescripcion(CLng(Val(Me.Tag)))
        If tabla.Rows.Count = 0 Then Exit Sub
        Dim fila As DataRow = tabla.Rows(0)
        Poner(txtSucursal, lblSucursal, fila, "CODSUCURSAL", "NUMSUCURSAL", "DESSUCURSAL")
        Poner(txtTipoComprobante, lblTipoComprobante, fila, "CODCOMPROBANTE", "NUMCOMPROBANTE", "TIPOCOMPROBANTE")
        Poner(txtTecnico, lblTecnico, fila, "CODTECNICO", "NUMTECNICO", "DESTECNICO")
        Poner(txtCliente, lblCliente, fila, "CODCLIENTE", "NUMCLIENTE", "DESCLIENTE")
        Poner(txtProducto, lblProducto, fila, "CODPRODUCTO", "CODIGOBARRA", "DESPRODUCTO")
        Poner(txtTecnicoAsignado, lblTecnicoAsignado, fila, "CODTECNICOASIGNADO", "NUMTECNICOASIGNADO", "DESTECNICOASIGNADO")
        Poner(txtRecepcion, lblRecepcion, fila, "CODRECEPCION", "NUMRECEPCION", "CONTACTO")
        lblNumero.Text = "" & fila("NUMERO")
        lblTelefono.Text = "" & fila("TELEFONO")
        txtFechaMovimiento.Text = "" & fila("FECHAMOVIMIENTO")
        txtFechaProceso.Text = "" & fila("FECHAPROCESO")
        txtFechaRecepcion.Text = "" & fila("FECHARECEPCION")
        txtHoraRecepcion.Text = "" & fila("HORARECEPCION")
        txtFechaPrometido.Text = "" & fila("FECHAPROMETIDO")
        txtHoraPrometido.Text = "" & fila("HORAPROMETIDO")
        txtContacto2.Text = "" & fila("CONTACTO2")
        txtMarca.Text = "" & fila("MARCA")
        txtModelo.Text = "" & fila("MODELO")
        txtESN.Text = "" & fila("ESN")
        txtObservacion.Text = "" & fila("OBSERVACION")
        chkGarantia.Checked = Val("" & fila("GARANTIA")) <> 0
        chkAvisado.Checked = Val("" & fila("AVISADO")) <> 0
        lblComprobantesEnlazados.Text = "" & fila("COMPROBANTESASOCIADOS")
        dtDetalle.Rows.Clear()
        For Each problema As DataRow In objOrdenTrabajo.DsRecorrerDetalle(CLng(Val(Me.Tag))).Rows
            dtDetalle.Rows.Add(dtDetalle.Rows.Count + 1, problema("DESCRIPCION"))
        Next
        NuevaLinea()
    End Sub

    Protected Overrides Sub NuevaLinea()
        linea = -1
        txtProblema.Text = ""
    End Sub

#End Region

#Region "FUNCIONES PARA EL DETALLE"

    ''' <summary>
    ''' Adds the typed problem as a new line, or replaces the line loaded from the grid.
    ''' </summary>
    Protected Overrides Sub AgregarDetalle()
        If Falta(txtProblema.Text.Trim = "", "Ingrese la descripción del Problema", txtProblema) Then Exit Sub
        If linea >= 0 Then
            dtDetalle.Rows(linea)("DESCRIPCION") = txtProblema.Text.Trim
        Else
            dtDetalle.Rows.Add(dtDetalle.Rows.Count + 1, txtProblema.Text.Trim)
        End If
        NuevaLinea()
        txtProblema.Focus()
    End Sub

    Protected Overrides Sub EditarLinea(ByVal fila As DataRow)
        txtProblema.Text = "" & fila("DESCRIPCION")
        txtProblema.Focus()
    End Sub

#End Region

End Class

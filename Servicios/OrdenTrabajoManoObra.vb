''' <summary>
''' The labour of a technician on a work order (Mano de Obra por Técnico): the lines of work done
''' (description, hours, amount, date and state) are saved over the order's labour as a whole.
''' </summary>
Public Class OrdenTrabajoManoObra

    ''' <summary>
    ''' The shown order's branch, voucher type and dates, which the audit of its labour records.
    ''' </summary>
    Dim codSucursal, codComprobante As Long
    Dim fechaMovimiento, fechaProceso As String

#Region "FUNCIONES Y PROCEDIMIENTOS DEL SISTEMA"

    ''' <summary>
    ''' The technician is typed only in entry mode.
    ''' </summary>
    Protected Overrides Sub HabilitarBotones(ByVal navegar As Boolean)
        MyBase.HabilitarBotones(navegar)
        txtTecnico.ReadOnly = navegar
    End Sub

    ''' <summary>
    ''' Empties the entry of a line; the date defaults to today.
    ''' </summary>
    Protected Overrides Sub NuevaLinea()
        linea = -1
        txtDescripcion.Text = ""
        txtHora.Text = ""
        txtImporte.Text = ""
        chkEstado.Checked = False
        txtFecha.FechaDate = Today
    End Sub

    ''' <summary>
    ''' The navigation list is read first; the form opens on its first order.
    ''' </summary>
    Private Sub OrdenTrabajoManoObra_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        txtHora.TxtMonedaDecimales = CANDECIMALESCANTIDAD
        txtImporte.TxtMonedaDecimales = CANDECIMALESIMPORTE
        ' Hours and amount are kept as the boxes show them, which InsertarManoObra reads back.
        For Each columna As String In {"LIN", "DESCRIPCION", "HORA", "IMPORTE", "FECHA", "ESTADO"}
            dtDetalle.Columns.Add(columna, If(columna = "LIN", GetType(Long), GetType(String)))
        Next
        Grilla(New DataGridTextMultiColumn With {.MappingName = "DESCRIPCION", .HeaderText = "Descripción", .Width = 500},
            New DataGridTextBoxColumn With {.MappingName = "HORA", .HeaderText = "Horas", .Width = 80, .Alignment = HorizontalAlignment.Right},
            New DataGridTextBoxColumn With {.MappingName = "IMPORTE", .HeaderText = "Importe", .Width = 120, .Alignment = HorizontalAlignment.Right},
            New DataGridTextBoxColumn With {.MappingName = "FECHA", .HeaderText = "Fecha", .Width = 80},
            New DataGridTextBoxColumn With {.MappingName = "ESTADO", .HeaderText = "Estado", .Width = 60})
        Me.Tag = 0
        txtTecnico.Tag = 0
        NuevaLinea()
        HabilitarBotones(True)
        Ir(0)
    End Sub

#End Region

#Region "EVENTOS DE LOS BOTONES"

    ''' <summary>
    ''' New labour and its modification both start the entry of the shown order's labour.
    ''' </summary>
    Private Sub cmdModificar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNuevo.Click, cmdModificar.Click
        Modificar()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelar.Click
        HabilitarBotones(True)
        NuevaLinea()
        Mostrar()
        cmdModificar.Focus()
    End Sub

    Private Sub cmdBorrar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBorrar.Click
        EliminarDetalle(txtDescripcion)
    End Sub

#End Region

#Region "EVENTOS DE LAS ENTRADAS"

    Private Sub Campo_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtTecnico.KeyDown, txtDescripcion.KeyDown, txtHora.KeyDown, txtImporte.KeyDown, txtFecha.KeyDown
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
            SelectNextControl(CType(sender, Control), e.KeyCode = Keys.Down, True, False, True)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only the keys of StringCadena enter the technician and the description. Enter moves on (an
    ''' empty description goes to Grabar, the date adds the line); * opens the technicians' list, or
    ''' in the date tells why it is refused.
    ''' </summary>
    Private Sub Campo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtTecnico.KeyPress, txtDescripcion.KeyPress, txtHora.KeyPress, txtImporte.KeyPress, txtFecha.KeyPress
        If (sender Is txtTecnico Or sender Is txtDescripcion) AndAlso InStr(StringCadena, e.KeyChar) = 0 Then e.Handled = True : Exit Sub
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            If sender Is txtFecha Then
                AgregarDetalle()
            ElseIf sender Is txtDescripcion AndAlso txtDescripcion.Text.Trim = "" Then
                If cmdGrabar.Enabled Then cmdGrabar.Focus() Else cmdModificar.Focus()
            Else
                SelectNextControl(CType(sender, Control), True, True, False, True)
            End If
        ElseIf e.KeyChar = "*"c AndAlso sender Is txtFecha Then
            Mensaje(txtFecha.Mensaje)
        ElseIf e.KeyChar = "*"c AndAlso sender Is txtTecnico Then
            e.Handled = True
            If txtTecnico.ReadOnly Then Exit Sub
            Buscar_Tabla("OTTECNICO", "DESTECNICO", "CODTECNICO", "NUMTECNICO", "Buscar Técnico", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                txtTecnico.Tag = Campo_clave_tablas
                txtTecnico.Text = Campo_numero_tablas
                lblTecnico.Text = Campo_descripcion_tablas
            End If
        End If
    End Sub

    Private Sub txtTecnico_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles txtTecnico.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txtTecnico, lblTecnico, "CODTECNICO", "OTTECNICO", "DESTECNICO", "NUMTECNICO", EmpCodigo))
    End Sub

#End Region

#Region "MODIFICAR, GRABAR Y ELIMINAR"

    ''' <summary>
    ''' Confirmation is asked only when the order already has labour.
    ''' </summary>
    Private Sub Modificar()
        If Val(Me.Tag) = 0 Then Mensaje("Seleccione una Orden de Trabajo") : Exit Sub
        If Cerrada("modificado") Then Exit Sub
        If dtDetalle.Rows.Count > 0 Then
            Dim form As New frmMensaje
            form.lblMensaje.Text = "Desea modificar el Comprobante"
            Dim si As Boolean = form.ShowDialog() = DialogResult.Yes
            form.Dispose()
            If Not si Then Exit Sub
        End If
        HabilitarBotones(False)
        txtTecnico.Focus()
    End Sub

    ''' <summary>
    ''' The lines replace the labour of the order, under the technician given.
    ''' </summary>
    Protected Overrides Sub Grabar()
        If Falta(Val(txtTecnico.Tag) = 0, "Ingrese un Técnico", txtTecnico) OrElse
           Falta(dtDetalle.Rows.Count = 0, "Ingrese el detalle de la Mano de Obra", txtDescripcion) Then Exit Sub
        If Not objOrdenTrabajo.InsertarManoObra(CLng(Val(Me.Tag)), dtDetalle, lblNumero.Text, codComprobante, fechaMovimiento, fechaProceso, Val(txtTecnico.Tag), codSucursal, UsuCodigo, EmpCodigo) Then
            Mensaje("Registro No se Modifico")
            Exit Sub
        End If
        Mensaje("Registro Modificado")
        HabilitarBotones(True)
        NuevaLinea()
        Mostrar()
        cmdModificar.Focus()
    End Sub

    Protected Overrides Sub Eliminar()
        If Val(Me.Tag) = 0 OrElse Cerrada("eliminado") Then Exit Sub
        Dim form As New frmMensaje
        form.lblMensaje.Text = "¿Está seguro de eliminar todos los registros?"
        If form.ShowDialog() = DialogResult.Yes Then
            If objOrdenTrabajo.EliminarManoObra(CLng(Val(Me.Tag)), Val(txtTecnico.Tag), lblNumero.Text, codComprobante, dtDetalle, fechaMovimiento, fechaProceso, codSucursal, UsuCodigo, EmpCodigo) Then
                Mostrar()
                Mensaje("Registros Eliminados")
            Else
                Mensaje("Registros no fueron Eliminados")
            End If
        End If
        form.Dispose()
        cmdModificar.Focus()
    End Sub

#End Region

#Region "NAVEGACION Y DATOS"

    ''' <summary>
    ''' Shows the order whose key is in Me.Tag and its labour, with the technician of its lines.
    ''' </summary>
    Protected Overrides Sub Mostrar()
        Dim tabla As DataTable = objOrdenTrabajo.DsRecorrerDescripcion(CLng(Val(Me.Tag)))
        If tabla.Rows.Count = 0 Then Exit Sub
        Dim fila As DataRow = tabla.Rows(0)
        codSucursal = fila("CODSUCURSAL")
        codComprobante = fila("CODCOMPROBANTE")
        fechaMovimiento = "" & fila("FECHAMOVIMIENTO")
        fechaProceso = "" & fila("FECHAPROCESO")
        lblNumero.Text = "" & fila("NUMERO")
        lblComprobante.Text = fila("NUMCOMPROBANTE") & " - " & fila("TIPOCOMPROBANTE")
        lblSucursal.Text = fila("NUMSUCURSAL") & " - " & fila("DESSUCURSAL")
        lblFecha.Text = fechaMovimiento
        lblCliente.Text = fila("NUMCLIENTE") & " - " & fila("DESCLIENTE")
        lblProducto.Text = fila("CODIGOBARRA") & " - " & fila("DESPRODUCTO") & "   ESN: " & fila("ESN")
        txtTecnico.Tag = 0
        txtTecnico.Text = ""
        lblTecnico.Text = ""
        dtDetalle.Rows.Clear()
        For Each mano As DataRow In objOrdenTrabajo.DsRecorrerManoObra(CLng(Val(Me.Tag))).Rows
            txtTecnico.Tag = mano("CODTECNICO")
            txtTecnico.Text = "" & mano("NUMTECNICO")
            lblTecnico.Text = "" & mano("DESTECNICO")
            dtDetalle.Rows.Add(dtDetalle.Rows.Count + 1, mano("DESCRIPCION"), CDec(mano("HORA")).ToString("N" & CANDECIMALESCANTIDAD),
                               CDec(mano("IMPORTE")).ToString("N" & CANDECIMALESIMPORTE), mano("FECHA"), If(Val("" & mano("ESTADO")) = 0, "No", "Si"))
        Next
    End Sub

#End Region

#Region "FUNCIONES PARA EL DETALLE"

    ''' <summary>
    ''' A line needs a description, its hours and a date; it is added, or replaces the line loaded
    ''' from the grid.
    ''' </summary>
    Protected Overrides Sub AgregarDetalle()
        If Falta(txtDescripcion.Text.Trim = "", "Ingrese una Descripción", txtDescripcion) OrElse
           Falta(Val(txtHora.TxtMonedaBase) = 0, "Ingrese las Horas trabajadas", txtHora) OrElse
           Falta(txtFecha.FechaCadena = "", "Ingrese una Fecha", txtFecha) Then Exit Sub
        If linea < 0 Then
            dtDetalle.Rows.Add(dtDetalle.Rows.Count + 1)
            linea = dtDetalle.Rows.Count - 1
        End If
        With dtDetalle.Rows(linea)
            .Item("DESCRIPCION") = txtDescripcion.Text.Trim
            .Item("HORA") = CDec(Val(txtHora.TxtMonedaBase)).ToString("N" & CANDECIMALESCANTIDAD)
            .Item("IMPORTE") = CDec(Val(txtImporte.TxtMonedaBase)).ToString("N" & CANDECIMALESIMPORTE)
            .Item("FECHA") = txtFecha.FechaCadena
            .Item("ESTADO") = If(chkEstado.Checked, "Si", "No")
        End With
        NuevaLinea()
        txtDescripcion.Focus()
    End Sub

    Protected Overrides Sub EditarLinea(ByVal fila As DataRow)
        With fila
            txtDescripcion.Text = "" & .Item("DESCRIPCION")
            txtHora.Text = "" & .Item("HORA")
            txtImporte.Text = "" & .Item("IMPORTE")
            txtFecha.Text = "" & .Item("FECHA")
            chkEstado.Checked = "" & .Item("ESTADO") = "Si"
        End With
        txtDescripcion.Focus()
    End Sub

#End Region

End Class

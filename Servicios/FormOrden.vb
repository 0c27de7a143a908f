''' <summary>
''' What the screens of a work order with its lines (OrdenTrabajo, OrdenTrabajoManoObra) share: the
''' gradient between two color pickers, Escape, the record buttons in Panel2, the line buttons and
''' the grid of lines, the list of orders that the navigation walks and the line loaded for editing.
''' </summary>
Public MustInherit Class FormOrden
    Inherits Form

    Friend WithEvents TopLeftColor, BottomRightColor As LaMarvin.Windows.Forms.ColorPicker
    Friend WithEvents Panel2 As Panel
    Friend WithEvents cmdNuevo, cmdModificar, cmdGrabar, cmdCancelar, cmdEliminar, cmdPrimero, cmdAnterior, cmdSiguiente, cmdUltimo, cmdBuscar As Button
    Friend WithEvents cmdVolcar, cmdBorrar As Button
    Friend WithEvents dgDetalle As DataGrid

    Protected objOrdenTrabajo As New SentOrdenTrabajo.OrdenTrabajo

    ''' <summary>
    ''' True when the list of orders must be read again before the next navigation.
    ''' </summary>
    Protected CargarDatos As Boolean = True
    Protected dtCodigo As New DataTable("CODIGO")
    Protected WithEvents dtDetalle As New DataTable("dtDetalle")

    ''' <summary>
    ''' 0-based index of the line loaded from the grid for editing; -1 while a new line is typed.
    ''' </summary>
    Protected linea As Integer = -1

    ''' <summary>
    ''' The header of the technician's column in the search list of orders.
    ''' </summary>
    Protected tituloTecnico As String = "Técnico"

    Private tabulador As Integer

    ''' <summary>Shows the stored order whose key is in Me.Tag.</summary>
    Protected MustOverride Sub Mostrar()
    Protected MustOverride Sub Grabar()
    Protected MustOverride Sub Eliminar()
    ''' <summary>Adds the typed line, or replaces the line loaded from the grid.</summary>
    Protected MustOverride Sub AgregarDetalle()
    ''' <summary>Empties the entry of a line.</summary>
    Protected MustOverride Sub NuevaLinea()
    ''' <summary>Loads the line of the grid into the entry.</summary>
    Protected MustOverride Sub EditarLinea(ByVal fila As DataRow)

#Region "DISEÑO"

    ''' <summary>
    ''' Places a caption at (x, y) and after it the control (and its description, if any, up to fin);
    ''' the controls take the tab order in which they are placed.
    ''' </summary>
    Protected Sub Campo(ByVal x As Integer, ByVal y As Integer, ByVal titulo As String, ByVal control As Control, ByVal ancho As Integer, Optional ByVal descripcion As Label = Nothing, Optional ByVal fin As Integer = 300)
        If titulo <> "" Then Controls.Add(New Label With {.Text = titulo, .Location = New Point(x, y + 2), .Size = New Size(128, 20), .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleRight})
        control.Location = New Point(x + 132, y + 2)
        control.Width = ancho
        control.TabIndex = tabulador : tabulador += 1
        If TypeOf control Is Label Then control.BackColor = Color.Transparent
        Controls.Add(control)
        If descripcion IsNot Nothing Then
            descripcion.Location = New Point(x + 136 + ancho, y + 2)
            descripcion.Size = New Size(fin - ancho, 20)
            descripcion.BackColor = Color.Transparent
            Controls.Add(descripcion)
        End If
    End Sub

    Protected Function Boton(ByVal nombre As String, ByVal texto As String, ByVal y As Integer) As Button
        Dim b As New Button With {.Name = nombre, .Text = texto, .Location = New Point(2, y), .Size = New Size(76, 24), .FlatStyle = FlatStyle.Popup, .BackColor = Color.Transparent}
        Panel2.Controls.Add(b)
        Return b
    End Function

    ''' <summary>
    ''' The color pickers at the corners of a form alto high, Panel2 (altoPanel high) with the record
    ''' buttons, the line buttons at yLinea and the grid of lines from yGrilla to the bottom.
    ''' </summary>
    Protected Sub Armar(ByVal alto As Integer, ByVal altoPanel As Integer, ByVal yLinea As Integer, ByVal yGrilla As Integer)
        TopLeftColor = New LaMarvin.Windows.Forms.ColorPicker With {.Name = "TopLeftColor", .Color = Color.Moccasin, .Location = New Point(0, 0), .Size = New Size(12, 12), .TextDisplayed = False}
        BottomRightColor = New LaMarvin.Windows.Forms.ColorPicker With {.Name = "BottomRightColor", .Color = Color.LightCoral, .Location = New Point(956, alto - 4), .Size = New Size(12, 12), .TextDisplayed = False, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        Panel2 = New Panel With {.Name = "Panel2", .Location = New Point(884, 8), .Size = New Size(80, altoPanel), .BackColor = Color.Transparent, .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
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
        cmdVolcar = New Button With {.Name = "cmdVolcar", .Text = "Agregar", .Location = New Point(680, yLinea), .Size = New Size(76, 24), .FlatStyle = FlatStyle.Popup}
        cmdBorrar = New Button With {.Name = "cmdBorrar", .Text = "Quitar", .Location = New Point(760, yLinea), .Size = New Size(76, 24), .FlatStyle = FlatStyle.Popup}
        dgDetalle = New DataGrid With {.Name = "dgDetalle", .Location = New Point(8, yGrilla), .Size = New Size(956, alto - 10 - yGrilla), .ReadOnly = True, .CaptionVisible = False, .TabStop = False,
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
    End Sub

    ''' <summary>
    ''' The line buttons follow the fields placed in the tab order; the parts of Armar join the form.
    ''' </summary>
    Protected Sub Terminar(ByVal alto As Integer)
        cmdVolcar.TabIndex = tabulador
        cmdBorrar.TabIndex = tabulador + 1
        Controls.AddRange(New Control() {TopLeftColor, BottomRightColor, Panel2, cmdVolcar, cmdBorrar, dgDetalle})
        AutoScaleBaseSize = New Size(5, 13)
        ClientSize = New Size(972, alto)
        KeyPreview = True
    End Sub

    ''' <summary>
    ''' The grid shows dtDetalle: its line number and then the columns given.
    ''' </summary>
    Protected Sub Grilla(ByVal ParamArray columnas() As DataGridColumnStyle)
        Dim estilo As New DataGridTableStyle With {.MappingName = dtDetalle.TableName, .AlternatingBackColor = Color.LightGray, .AllowSorting = False,
            .ReadOnly = True, .SelectionBackColor = Color.PaleGreen, .PreferredRowHeight = 40}
        estilo.GridColumnStyles.Add(New DataGridTextBoxColumn With {.MappingName = "LIN", .HeaderText = "Nº", .Width = 40})
        estilo.GridColumnStyles.AddRange(columnas)
        dgDetalle.TableStyles.Add(estilo)
        dgDetalle.DataSource = dtDetalle
    End Sub

#End Region

#Region "FUNCIONES Y PROCEDIMIENTOS DEL SISTEMA"

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Refresh()
    End Sub

    ''' <summary>
    ''' A diagonal gradient between the two color pickers; nothing while the form has no area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        If ClientRectangle.Width = 0 Or ClientRectangle.Height = 0 Then Exit Sub
        Using pincel As New Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(pincel, ClientRectangle)
        End Using
    End Sub

    ''' <summary>
    ''' Escape closes the form (KeyPreview is on).
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = Chr(27) Then Close()
    End Sub

    ''' <summary>
    ''' Browse mode (True): the record buttons; entry mode (False): Grabar, Cancelar and the line buttons.
    ''' </summary>
    Protected Overridable Sub HabilitarBotones(ByVal navegar As Boolean)
        For Each boton As Button In {cmdNuevo, cmdModificar, cmdEliminar, cmdBuscar, cmdPrimero, cmdAnterior, cmdSiguiente, cmdUltimo}
            boton.Enabled = navegar
        Next
        cmdGrabar.Enabled = Not navegar
        cmdCancelar.Enabled = Not navegar
        cmdVolcar.Visible = Not navegar
        cmdBorrar.Visible = Not navegar
    End Sub

    ''' <summary>
    ''' Shows the message of the first condition that holds and puts the cursor on its field.
    ''' </summary>
    Protected Function Falta(ByVal condicion As Boolean, ByVal texto As String, ByVal control As Control) As Boolean
        If condicion Then Mensaje(texto) : control.Focus()
        Return condicion
    End Function

    ''' <summary>
    ''' A closed order (with FECHACIERRE) can no longer be modified or deleted.
    ''' </summary>
    Protected Function Cerrada(ByVal accion As String) As Boolean
        If funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10), FECHACIERRE, 103), '')", "OTCABECERA", "CODOT", Val(Me.Tag), EmpCodigo) = "" Then Return False
        Mensaje("Este registro no puede ser " & accion & " porque está cerrado")
        Return True
    End Function

#End Region

#Region "BOTONES, NAVEGACION Y DETALLE"

    Private Sub cmdGrabar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdGrabar.Click
        Grabar()
    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEliminar.Click
        Eliminar()
    End Sub

    ''' <summary>
    ''' The search list of orders (branch, client and technician); the choice is shown.
    ''' </summary>
    Private Sub cmdBuscar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBuscar.Click
        Buscar_Tabla("OTCABECERA OT INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO",
            "CAST(OT.NUMOT AS VARCHAR)+' / '+TC.NUMTIPOCOMPRO +' ESN = ' + ISNULL(OT.ESN, '')", "CODOT", "CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103)", "Buscar Orden de Trabajo",
            "OT.CODEMPRESA = ", "", "", "NUMSUCURSAL", "Sucursal", "RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)", "Cliente", "T.DESTECNICO", tituloTecnico, "", "", "")
        If Campo_clave_tablas <> 0 Then
            Me.Tag = Campo_clave_tablas
            Mostrar()
        End If
    End Sub

    ''' <summary>
    ''' Navigation goes through the position of dtCodigo, kept within its rows.
    ''' </summary>
    Private Sub Navegar(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPrimero.Click, cmdAnterior.Click, cmdSiguiente.Click, cmdUltimo.Click
        Dim actual As Integer = BindingContext(dtCodigo).Position
        Ir(If(sender Is cmdPrimero, 0, If(sender Is cmdAnterior, actual - 1, If(sender Is cmdSiguiente, actual + 1, Integer.MaxValue))))
    End Sub

    ''' <summary>
    ''' Reads the list of orders when CargarDatos asks for it and shows the order at posicion.
    ''' </summary>
    Protected Sub Ir(ByVal posicion As Integer)
        If CargarDatos Then dtCodigo = objOrdenTrabajo.DsRecorrerCodigo(EmpCodigo) : CargarDatos = False
        With BindingContext(dtCodigo)
            If .Count = 0 Then Exit Sub
            .Position = Math.Max(0, Math.Min(posicion, .Count - 1))
            Me.Tag = CType(.Current, DataRowView)("CODOT")
        End With
        Mostrar()
    End Sub

    Private Sub cmdVolcar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdVolcar.Click
        AgregarDetalle()
    End Sub

    ''' <summary>
    ''' Removes the line loaded from the grid (when confirmed) and numbers the rest again from 1; the
    ''' entry of a line is emptied and its box (caja) takes the cursor.
    ''' </summary>
    Protected Sub EliminarDetalle(ByVal caja As Control)
        If linea < 0 Then Exit Sub
        Dim form As New frmMensaje
        form.lblMensaje.Text = "Desea eliminar este detalle?"
        If form.ShowDialog() = DialogResult.Yes Then
            dtDetalle.Rows.RemoveAt(linea)
            For i As Integer = 0 To dtDetalle.Rows.Count - 1
                dtDetalle.Rows(i)("LIN") = i + 1
            Next
        End If
        form.Dispose()
        NuevaLinea()
        caja.Focus()
    End Sub

    ''' <summary>
    ''' Under Mono the read-only grid makes no row for the first line of an empty table (the move to
    ''' that line fails in the grid before the list tells it of the line), so the list is read again.
    ''' </summary>
    Private Sub dtDetalle_RowChanged(ByVal sender As Object, ByVal e As DataRowChangeEventArgs) Handles dtDetalle.RowChanged
        If e.Action = DataRowAction.Add AndAlso dtDetalle.Rows.Count = 1 Then CType(BindingContext(dtDetalle), CurrencyManager).Refresh()
    End Sub

    ''' <summary>
    ''' In entry mode a click on a line loads it for editing or removal.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dgDetalle.MouseUp
        If Not cmdGrabar.Enabled Then Exit Sub
        Dim fila As Integer = dgDetalle.HitTest(e.X, e.Y).Row
        If fila < 0 OrElse fila >= dtDetalle.Rows.Count Then Exit Sub
        linea = fila
        dgDetalle.Select(fila)
        EditarLinea(dtDetalle.Rows(fila))
    End Sub

#End Region

End Class

Option Strict Off

''' <summary>
''' Movimientos › Pedido de Materiales: the materials a work order takes (sentPedidoMateriales), the
''' orders that Devolución de Materiales returns against. Branch, voucher type with its DETPC number,
''' date, work order (not closed), currency and rates, and the lines of material and quantity; the
''' record buttons as in DevolucionMateriales. "*" in a code field opens its list.
''' </summary>
Public Class PedidoMateriales
    Inherits FormRegistro

    Friend WithEvents TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6 As TextBox
    Friend WithEvents Label2, Label7, Label13, Label16, Label17 As Label
    Friend WithEvents Fecha1 As Fecha.Fecha
    Friend WithEvents TxtMoneda1, TxtMoneda2, TxtMoneda3 As TxtMoneda.TxtMoneda
    Friend WithEvents dgDetalle As DataGridView
    Friend WithEvents cmdNuevo, cmdModificar, cmdGrabar, cmdCancelar, cmdEliminar, cmdBuscar, cmdAgregar, cmdQuitar As Button
    Friend Tool1 As ToolTip

    Dim sentPedidoMateriales As New sentPedidoMateriales.PedidoMateriales
    Dim dtDetalle As New DataTable("dtDetalle")
    ' The material of the detail fields: currency, costs and VAT rate of PRODUCTOS.
    Dim material As DataRow

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        ClientSize = New Size(672, 456)
        Tool1 = New ToolTip
        Dim filas() As String = {"Sucursal*", "Tipo de Comprobante*", "Fecha de Movimiento", "Orden Nº*", "Moneda*", "Cotización 1", "Cotización 2"}
        TextBox1 = New TextBox : TextBox2 = New TextBox : Fecha1 = New Fecha.Fecha : TextBox4 = New TextBox
        TextBox3 = New TextBox : TxtMoneda1 = New TxtMoneda.TxtMoneda : TxtMoneda2 = New TxtMoneda.TxtMoneda
        Dim campos() As Control = {TextBox1, TextBox2, Fecha1, TextBox4, TextBox3, TxtMoneda1, TxtMoneda2}
        Dim nombres() As String = {"TextBox1", "TextBox2", "Fecha1", "TextBox4", "TextBox3", "TxtMoneda1", "TxtMoneda2"}
        For i As Integer = 0 To campos.Length - 1
            Controls.Add(New Label With {.Text = filas(i), .Location = New Point(8, 15 + 26 * i), .Size = New Size(140, 20), .TextAlign = ContentAlignment.MiddleRight})
            campos(i).Name = nombres(i)
            campos(i).Location = New Point(152, 15 + 26 * i)
            campos(i).Size = New Size(90, 20)
            campos(i).TabIndex = i
            If TypeOf campos(i) Is TextBox Then CType(campos(i), TextBox).CharacterCasing = CharacterCasing.Upper
            Controls.Add(campos(i))
        Next
        Label13 = New Label With {.Name = "Label13", .Location = New Point(248, 15), .Size = New Size(300, 20)}
        Label2 = New Label With {.Name = "Label2", .Location = New Point(248, 41), .Size = New Size(200, 20)}
        Label16 = New Label With {.Name = "Label16", .Location = New Point(452, 38), .Size = New Size(100, 24), .ForeColor = Color.IndianRed,
            .Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)}
        Label17 = New Label With {.Name = "Label17", .Location = New Point(248, 93), .Size = New Size(300, 20)}
        Label7 = New Label With {.Name = "Label7", .Location = New Point(248, 119), .Size = New Size(300, 20)}
        Controls.AddRange(New Control() {Label13, Label2, Label16, Label17, Label7})

        Controls.Add(New Label With {.Text = "Material*", .Location = New Point(8, 200), .AutoSize = True})
        Controls.Add(New Label With {.Text = "Cantidad", .Location = New Point(420, 200), .AutoSize = True})
        TextBox6 = New TextBox With {.Name = "TextBox6", .Location = New Point(8, 218), .Size = New Size(120, 20), .CharacterCasing = CharacterCasing.Upper, .TabIndex = 7}
        TextBox5 = New TextBox With {.Name = "TextBox5", .Location = New Point(132, 218), .Size = New Size(284, 20), .ReadOnly = True, .TabStop = False}
        TxtMoneda3 = New TxtMoneda.TxtMoneda With {.Name = "TxtMoneda3", .Location = New Point(420, 218), .Size = New Size(90, 20), .TabIndex = 8}
        cmdAgregar = New Button With {.Name = "cmdAgregar", .Text = "+", .Location = New Point(514, 216), .Size = New Size(24, 24), .TabIndex = 9}
        cmdQuitar = New Button With {.Name = "cmdQuitar", .Text = "-", .Location = New Point(540, 216), .Size = New Size(24, 24), .TabStop = False}
        Tool1.SetToolTip(cmdAgregar, "Agrega o actualiza el material")
        Tool1.SetToolTip(cmdQuitar, "Quita el material elegido")
        dgDetalle = New DataGridView With {.Name = "dgDetalle", .Location = New Point(8, 246), .Size = New Size(556, 200), .ReadOnly = True,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .MultiSelect = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .TabStop = False,
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        Controls.AddRange(New Control() {TextBox6, TextBox5, TxtMoneda3, cmdAgregar, cmdQuitar, dgDetalle})

        Dim b() As Button = Botones({"cmdNuevo", "Nuevo", "cmdModificar", "Modificar", "cmdGrabar", "&Grabar", "cmdCancelar", "Cancelar", "cmdEliminar", "Eliminar",
                                   "cmdPrimero", "<<", "cmdAnterior", "<", "cmdSiguiente", ">", "cmdUltimo", ">>", "cmdBuscar", "Buscar"})
        cmdNuevo = b(0) : cmdModificar = b(1) : cmdGrabar = b(2) : cmdCancelar = b(3) : cmdEliminar = b(4)
        cmdPrimero = b(5) : cmdAnterior = b(6) : cmdSiguiente = b(7) : cmdUltimo = b(8) : cmdBuscar = b(9)
        KeyPreview = True
        Name = "PedidoMateriales"
        Text = "Pedido de Materiales"
    End Sub

    ''' <summary>
    ''' Sets up the form after construction. The detail table gets its columns here, before it is
    ''' bound to the grid. The form then opens on the last row of the order list, or stays cleared
    ''' when that list is empty.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        For Each columna As String In {"LIN", "CODPRODUCTO", "CODIGOBARRA", "DESCRIPCION", "CODMONEDA", "COSTOULTIMO", "COSTOPP", "CANTIDAD", "PORCENTAJEIVA"}
            ' AndAlso binds tighter than OrElse, so the test reads as LIN, or a name starting with
            ' COD other than CODIGOBARRA. That makes LIN, CODPRODUCTO and CODMONEDA Long columns.
            ' CODIGOBARRA, DESCRIPCION, both costs, CANTIDAD and PORCENTAJEIVA are strings holding
            ' formatted numbers.
            dtDetalle.Columns.Add(columna, If(columna = "LIN" OrElse columna.StartsWith("COD") AndAlso columna <> "CODIGOBARRA", GetType(Long), GetType(String)))
        Next
        dgDetalle.DataSource = dtDetalle
        For Each columna As DataGridViewColumn In dgDetalle.Columns
            ' Only number, bar code, description and quantity are shown. The hidden columns still
            ' travel with dtDetalle into Insertar, Modificar and Eliminar.
            columna.Visible = {"LIN", "CODIGOBARRA", "DESCRIPCION", "CANTIDAD"}.Contains(columna.Name)
        Next
        dgDetalle.Columns("LIN").HeaderText = "Nº"
        dgDetalle.Columns("CODIGOBARRA").HeaderText = "Material"
        dgDetalle.Columns("DESCRIPCION").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dgDetalle.Columns("CANTIDAD").HeaderText = "Cantidad"
        TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
        TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
        TxtMoneda3.TxtMonedaDecimales = CANDECIMALESCANTIDAD
        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")
        ' Start in browse mode, so the fields stay read-only for record actions until Nuevo or
        ' Modificar is pressed.
        Habilitar(False)
        CargarCodigos()
        posicion = dtCodigo.Rows.Count - 1 : Mostrar()
    End Sub

    ''' <summary>
    ''' editando: the fields and Grabar/Cancelar are open, the record and navigation buttons closed.
    ''' </summary>
    Private Sub Habilitar(ByVal editando As Boolean)
        ' Navigation buttons are locked along with the record buttons, so the shown order cannot
        ' change while one is being edited.
        For Each boton As Button In {cmdNuevo, cmdModificar, cmdEliminar, cmdBuscar, cmdPrimero, cmdAnterior, cmdSiguiente, cmdUltimo}
            boton.Enabled = Not editando
        Next
        cmdGrabar.Enabled = editando
        cmdCancelar.Enabled = editando
        cmdAgregar.Enabled = editando
        cmdQuitar.Enabled = editando
        ' The caption of cmdGrabar is what cmdGrabar_Click uses to choose between insert and
        ' modify, so leaving edit mode must restore the insert caption.
        If Not editando Then cmdGrabar.Text = "&Grabar"
        ' Branch and voucher type are unlocked on every call. cmdModificar_Click therefore has to
        ' lock them after calling Habilitar(True), not before.
        TextBox1.ReadOnly = False
        TextBox2.ReadOnly = False
    End Sub

    Private Sub Limpiar()
        ' A form Tag of 0 means no order is shown. Modificar and Eliminar check for this and do
        ' nothing.
        Tag = 0
        For Each caja As TextBox In {TextBox1, TextBox2, TextBox3, TextBox4, TextBox6}
            caja.Tag = 0
            caja.Text = ""
        Next
        For Each texto As Control In New Control() {TextBox5, TxtMoneda1, TxtMoneda2, TxtMoneda3, Label2, Label7, Label13, Label16, Label17, Fecha1}
            texto.Text = ""
        Next
        ' Dropping the looked-up material makes cmdAgregar refuse to add until a material code is
        ' validated again.
        material = Nothing
        dtDetalle.Rows.Clear()
    End Sub

#Region " Registro "

    Private Sub cmdNuevo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNuevo.Click
        Limpiar()
        Habilitar(True)
        ' Puts the number of the current branch in the field. Calling its Validated handler then
        ' resolves the code into TextBox1.Tag and the name into Label13.
        TextBox1.Text = funcion.Descripcion_Tabla("NUMSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        TextBox1_Validated(Nothing, Nothing)
        ' The date must be set before the currency is validated, because TextBox3_Validated reads
        ' the exchange rates for Fecha1's date.
        Fecha1.Text = Now.ToString("dd/MM/yyyy")
        Dim moneda As DataTable = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
        If moneda.Rows.Count = 0 Then
            Mensaje("No existe una moneda predeterminada, por favor ingrese una")
        Else
            TextBox3.Text = moneda.Rows(0)("NUMMONEDA")
            TextBox3_Validated(Nothing, Nothing)
        End If
        ' Leaving the voucher type field runs TextBox2_Validated, which fetches the next number
        ' into Label16.
        TextBox2.Focus()
    End Sub

    Private Sub cmdModificar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdModificar.Click
        ' OrdenCerrada shows its own message when it returns True, so this only needs to exit.
        If Val(Tag) = 0 OrElse OrdenCerrada("modificado") Then Exit Sub
        If Confirmar("Desea modificar el Comprobante") Then
            Habilitar(True)
            cmdGrabar.Text = "&Grabar Mod."
            ' Locking branch and voucher type keeps the stored number in Label16.
            ' TextBox2_Validated also skips its numbering while the field is read-only.
            TextBox1.ReadOnly = True
            TextBox2.ReadOnly = True
            Fecha1.Focus()
        End If
    End Sub

    Private Sub cmdGrabar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdGrabar.Click
        ' The array holds pairs of control and message, read with Step 2. Label16 stands for the
        ' number: if it is blank, no DETPC range gave a number, and focus goes to TextBox2 since a
        ' label cannot take it.
        Dim faltan() As Object = {TextBox1, "Ingrese una Sucursal", TextBox2, "Ingrese un Tipo de Comprobante", Label16, "Este comprobante no tiene un rango asignado",
                                  Fecha1, "Ingrese una fecha de Movimiento", TextBox4, "Ingrese una Orden", TextBox3, "Ingrese una Moneda"}
        For i As Integer = 0 To faltan.Length - 1 Step 2
            Dim campo As Control = faltan(i)
            ' A date field can hold text yet give an empty FechaCadena, so Fecha1 is checked on
            ' both.
            If campo.Text.Trim = "" OrElse campo Is Fecha1 AndAlso Fecha1.FechaCadena = "" Then
                Mensaje(faltan(i + 1))
                If campo Is Label16 Then TextBox2.Focus() Else campo.Focus()
                Exit Sub
            End If
        Next
        For Each cotizacion As TxtMoneda.TxtMoneda In {TxtMoneda1, TxtMoneda2}
            ' IsNumeric is checked first so CDec does not throw on text. A rate of 0 is rejected
            ' as well.
            If Not IsNumeric(cotizacion.Text) OrElse CDec(cotizacion.Text) = 0 Then
                Mensaje("Ingrese una Cotización distinta de 0")
                cotizacion.Focus()
                Exit Sub
            End If
        Next
        If dtDetalle.Rows.Count = 0 Then
            Mensaje("Ingrese el detalle de Pedido")
            TextBox6.Focus()
            Exit Sub
        End If
        If cmdGrabar.Text = "&Grabar" Then
            ' Codes go in through the Tags set by each Validated handler, not the typed numbers.
            ' The previewed number in Label16 is not passed on insert, while Modificar and
            ' Eliminar do receive it.
            If Not sentPedidoMateriales.Insertar(Fecha1.FechaCadena, Val(TextBox4.Tag), Val(TextBox3.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, dtDetalle, IpMaquina, Val(TextBox1.Tag), Val(TextBox2.Tag), UsuCodigo, EmpCodigo, "") Then
                Mensaje("El registro no se ha guardado")
                Exit Sub
            End If
            Mensaje("Registro guardado correctamente")
            ' The order list is reloaded and the form moves to its last row before Mostrar shows
            ' it below.
            CargarCodigos()
            posicion = dtCodigo.Rows.Count - 1
        ElseIf sentPedidoMateriales.Modificar(Val(Tag), Label16.Text, Val(TextBox2.Tag), Fecha1.FechaCadena, Val(TextBox4.Tag), Val(TextBox3.Tag), TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, dtDetalle, Val(TextBox1.Tag), UsuCodigo, EmpCodigo, "") Then
            Mensaje("Registro Modificado")
        Else
            Mensaje("Registro No se Modifico")
            ' On a failed save the form stays in edit mode with its data, so the user can correct
            ' it and press Grabar again.
            Exit Sub
        End If
        Habilitar(False)
        Mostrar()
        cmdNuevo.Focus()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelar.Click
        Habilitar(False)
        ' Mostrar reloads the stored order from the database, which throws away edits to the
        ' fields and the lines.
        Mostrar()
        cmdNuevo.Focus()
    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEliminar.Click
        If Val(Tag) = 0 OrElse OrdenCerrada("eliminado") Then Exit Sub
        ' Any devolución that references this pedido through CODOTPEDIDO blocks deletion.
        If funcion.Validar_Tabla("COUNT(*)", "OTDEVOLUCIONCABECERA", "CODOTPEDIDO", Val(Tag), EmpCodigo) > 0 Then
            Mensaje("Este registro no puede ser eliminado por que tiene devoluciones")
            Exit Sub
        End If
        If Confirmar("¿Está seguro de eliminar este registro?") Then
            If sentPedidoMateriales.Eliminar(Val(Tag), Label16.Text, Val(TextBox2.Tag), Fecha1.FechaCadena, Val(TextBox4.Tag), dtDetalle, Val(TextBox1.Tag), UsuCodigo, EmpCodigo, "") Then
                ' After the list is reloaded, Mostrar clamps posicion. Deleting the last order
                ' therefore shows the new last one.
                CargarCodigos()
                Mostrar()
                Mensaje("Registro Eliminado")
            Else
                Mensaje("Registro no fue Eliminado")
            End If
        End If
        cmdNuevo.Focus()
    End Sub

    Private Function OrdenCerrada(ByVal accion As String) As Boolean
        ' FECHACIERRE is converted to dd/mm/yyyy text and NULL becomes an empty string. An empty
        ' result means the order is open. A closed order gives a date string, so the message is
        ' shown and True is returned.
        If funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10), FECHACIERRE, 103), '')", "OTCABECERA", "CODOT", Val(TextBox4.Tag), EmpCodigo) = "" Then Return False
        Mensaje("Este registro no puede ser " & accion & " por que la Orden a la cual hace referencia está cerrada")
        Return True
    End Function

#End Region

#Region " Navegación "

    Protected Overrides Sub CargarCodigos()
        ' dtCodigo is the list of order codes that Mostrar and navigation step through by
        ' posicion.
        dtCodigo = sentPedidoMateriales.DsRecorrerCodigo(EmpCodigo)
    End Sub

    Private Sub cmdBuscar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBuscar.Click
        buscar_Tabla("OTPEDIDOCABECERA P INNER JOIN TIPOCOMPROBANTE TC ON P.CODCOMPROBANTE = TC.CODCOMPROBANTE INNER JOIN SUCURSAL S ON P.CODSUCURSAL = S.CODSUCURSAL INNER JOIN OTCABECERA OT ON P.CODOT = OT.CODOT ",
            "CAST(P.NUMOTPEDIDO AS VARCHAR)+' / '+TC.NUMTIPOCOMPRO", "P.CODOTPEDIDO", "CONVERT(VARCHAR(10), P.FECHAMOV, 103)", "Buscar Pedido de Materiales", "P.CODEMPRESA = ", "", "", "S.NUMSUCURSAL", "Sucursal", "OT.NUMOT", "Orden Nº", "", "", "", "", "")
        ' A non-zero Campo_clave_tablas means a row was picked in the search list.
        If Campo_clave_tablas <> 0 Then Ir("CODOTPEDIDO = " & Campo_clave_tablas)
    End Sub

    ''' <summary>
    ''' Shows the order at posicion (kept within the list); an empty list shows nothing.
    ''' </summary>
    Protected Overrides Sub Mostrar()
        Limpiar()
        ' On an empty list the form stays cleared with Tag 0.
        If dtCodigo.Rows.Count = 0 Then posicion = 0 : Exit Sub
        ' Keeps posicion within range. For example, 5 with 3 rows becomes 2, and -1 becomes 0.
        posicion = Math.Max(0, Math.Min(posicion, dtCodigo.Rows.Count - 1))
        Tag = dtCodigo.Rows(posicion)("CODOTPEDIDO")
        Dim cabecera As DataTable = sentPedidoMateriales.DsRecorrerDescripcion(Val(Tag))
        ' If no header row is found, the fields stay blank but Tag keeps the code.
        If cabecera.Rows.Count = 0 Then Exit Sub
        With cabecera.Rows(0)
            TextBox1.Tag = .Item("CODSUCURSAL") : TextBox1.Text = .Item("NUMSUCURSAL") : Label13.Text = .Item("DESSUCURSAL")
            TextBox2.Tag = .Item("CODCOMPROBANTE") : TextBox2.Text = .Item("NUMCOMPROBANTE") : Label2.Text = .Item("TIPOCOMPROBANTE")
            Label16.Text = .Item("NUMERO") : Fecha1.Text = .Item("FECHAMOVIMIENTO")
            TextBox4.Tag = .Item("CODOT") : TextBox4.Text = .Item("NUMOT") : Label17.Text = DescripcionOrden(.Item("CODOT"))
            TextBox3.Tag = .Item("CODMONEDA") : TextBox3.Text = .Item("NUMMONEDA") : Label7.Text = .Item("DESMONEDA")
            TxtMoneda1.TextoSQL(.Item("COTIZACION1")) : TxtMoneda2.TextoSQL(.Item("COTIZACION2"))
        End With
        For Each fila As DataRow In sentPedidoMateriales.DsRecorrerDetalle(Val(Tag)).Rows
            ' LIN is renumbered 1..n in the order the rows arrive, not taken from the database.
            ' Costs, quantity and VAT rate are stored as formatted text.
            dtDetalle.Rows.Add(dtDetalle.Rows.Count + 1, fila("CODPRODUCTO"), fila("CODIGOBARRA"), fila("DESCRIPCION"), fila("CODMONEDA"),
                               Texto(fila("COSTOULTIMO")), Texto(fila("COSTOPP")), Texto(fila("CANTIDAD")), Texto(fila("PORCENTAJEIVA")))
        Next
    End Sub

    Private Function Texto(ByVal valor As Object) As String
        ' Every numeric detail value, costs and VAT rate included, uses the quantity decimal
        ' count. For example, with 2 decimals 3.5 becomes "3.50", with group and decimal
        ' separators taken from the current culture.
        Return CDec(valor).ToString("N" & CANDECIMALESCANTIDAD)
    End Function

#End Region

#Region " Campos "

    ''' <summary>
    ''' Enter goes to the next field; "*" opens the list of the field and takes the chosen number.
    ''' </summary>
    Private Sub Campo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, TextBox4.KeyPress, TextBox6.KeyPress, Fecha1.KeyPress, TxtMoneda1.KeyPress, TxtMoneda2.KeyPress, TxtMoneda3.KeyPress
        ' The late-bound assignment casts sender, so every control wired to this handler must be a
        ' TextBox at run time.
        Dim caja As TextBox = sender
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            ' Enter on the quantity adds or updates the line. In any other field it moves to the
            ' next tab stop.
            If caja Is TxtMoneda3 Then cmdAgregar.PerformClick() Else SelectNextControl(caja, True, True, False, False)
        ElseIf e.KeyChar = "*"c Then
            e.Handled = True
            ' The list opens only in edit mode, and not for branch or voucher type while they are
            ' locked during a modification.
            If caja.ReadOnly OrElse Not cmdGrabar.Enabled Then Exit Sub
            If caja Is TextBox1 Then
                buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            ElseIf caja Is TextBox2 Then
                buscar_Tabla("TIPOCOMPROBANTE", "DESCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "Buscar Tipo de Comprobante", "", "", "", "", "", "", "", "", "", "", "", "")
            ElseIf caja Is TextBox3 Then
                buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", "")
            ElseIf caja Is TextBox4 Then
                ' Only orders with no closing date are listed, with brand, model and ESN as extra
                ' columns.
                buscar_Tabla("OTCABECERA OT INNER JOIN CLIENTES C ON C.CODCLIENTE = OT.CODCLIENTE", "RTRIM(C.APELLIDO) + ' ' + RTRIM(C.NOMBRE)", "OT.CODOT", "OT.NUMOT", "Buscar Orden de Trabajo",
                             "OT.FECHACIERRE IS NULL AND OT.CODEMPRESA = ", "", "", "OT.MARCA", "Marca", "OT.MODELO", "Modelo", "OT.ESN", "ESN", "", "", "")
            ElseIf caja Is TextBox6 Then
                buscar_Tabla("PRODUCTOS", "DESPRODUCTO", "CODPRODUCTO", "CODIGOBARRA", "Buscar Materiales", "", "", "", "CODIGOORIGINAL", "Código Original", "", "", "", "", "", "", "")
            Else
                Exit Sub
            End If
            If Campo_clave_tablas <> 0 Then
                ' The chosen number is put in the field. Focusing it and then moving on makes
                ' WinForms raise its Validated event, which resolves the code into Tag and fills
                ' the description.
                caja.Text = Campo_numero_tablas
                caja.Focus()
                SelectNextControl(caja, True, True, False, False)
            End If
        End If
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox1, Label13, "CODSUCURSAL", "SUCURSAL", "DESSUCURSAL", "NUMSUCURSAL", EmpCodigo))
    End Sub

    ''' <summary>
    ''' The number of a new order: ULTIMO + 1 of the DETPC row of the branch, voucher type and PC,
    ''' within its range (RANGO2).
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox2, Label2, "CODCOMPROBANTE", "TIPOCOMPROBANTE", "DESCOMPROBANTE", "NUMTIPOCOMPRO", EmpCodigo))
        ' Numbering is done only for a new order. A modified order keeps its stored number.
        If Not cmdGrabar.Enabled OrElse TextBox2.ReadOnly Then Exit Sub
        Label16.Text = ""
        ' A Tag of 0 means the voucher type did not resolve, so there is nothing to number.
        If Val(TextBox2.Tag) = 0 Then Exit Sub
        ' The DETPC row is keyed by company, branch, voucher type and this machine's IP. The
        ' branch must therefore be resolved into TextBox1.Tag first.
        Dim detpc As DataTable = LeerTabla("SELECT ULTIMO, RANGO2 FROM DETPC WHERE CODEMPRESA = @P0 AND CODSUCURSAL = @P1 AND CODCOMPROBANTE = @P2 AND IP = @P3",
                                           EmpCodigo, Val(TextBox1.Tag), Val(TextBox2.Tag), IpMaquina)
        ' For example, ULTIMO 41 and RANGO2 50 show 42. ULTIMO 50 gives 51, which is past the
        ' range, so the voucher type is cleared.
        If detpc.Rows.Count > 0 AndAlso Val("" & detpc.Rows(0)("ULTIMO")) + 1 <= Val("" & detpc.Rows(0)("RANGO2")) Then
            Label16.Text = Val("" & detpc.Rows(0)("ULTIMO")) + 1
        Else
            Mensaje("Este comprobante no tiene un rango de número asignado")
            TextBox2.Tag = 0 : TextBox2.Text = "" : Label2.Text = ""
        End If
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox4.Validated
        ' The helper's description label is a throwaway here. Label17 is filled separately from
        ' DescripcionOrden with the client and vehicle.
        Dim etiqueta As New Label
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox4, etiqueta, "CODOT", "OTCABECERA", "NUMOT", "NUMOT", EmpCodigo))
        If Not cmdGrabar.Enabled Then Exit Sub
        Label17.Text = ""
        If Val(TextBox4.Tag) = 0 Then Exit Sub
        ' This repeats the closed-order test from OrdenCerrada. A closed order typed by hand is
        ' rejected even though the "*" list leaves it out.
        If funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10), FECHACIERRE, 103), '')", "OTCABECERA", "CODOT", Val(TextBox4.Tag), EmpCodigo) <> "" Then
            Mensaje("La Orden está cerrada")
            TextBox4.Tag = 0 : TextBox4.Text = ""
            TextBox4.Focus()
        Else
            Label17.Text = DescripcionOrden(TextBox4.Tag)
        End If
    End Sub

    Private Function DescripcionOrden(ByVal codOT As Object) As String
        Return funcion.Descripcion_Tabla2("C.APELLIDO) + ' ' + RTRIM(C.NOMBRE) + ' - ' + RTRIM(ISNULL(OT.MARCA, '')) + ' ' + RTRIM(ISNULL(OT.MODELO, '')",
                                          "OTCABECERA OT INNER JOIN CLIENTES C ON C.CODCLIENTE = OT.CODCLIENTE", "OT.CODOT", codOT)
    End Function

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox3, Label7, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo))
        If Not cmdGrabar.Enabled OrElse Val(TextBox3.Tag) = 0 Then Exit Sub
        ' Rates are read only when the currency is validated, so they follow the date Fecha1 holds
        ' at that moment.
        Dim cotizacion As DataTable = funcion.Moneda_Cotizacion(EmpCodigo, TextBox3.Tag, Fecha1.FechaCadena).Tables("Table")
        If cotizacion.Rows.Count > 0 Then
            TxtMoneda1.TextoSQL(cotizacion.Rows(0)("COTIZACION1VENTA"))
            TxtMoneda2.TextoSQL(cotizacion.Rows(0)("COTIZACION2VENTA"))
        Else
            Mensaje("No existe una cotización cargada para la fecha " & Fecha1.FechaCadena & " , por favor ingrese una")
        End If
    End Sub

    ''' <summary>
    ''' The material typed (CODIGOBARRA) with its currency, costs and VAT rate; a material already
    ''' in the lines shows its quantity, and adding it again changes that line.
    ''' </summary>
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox6.Validated
        ' The material and its description are reset first, so an empty or unknown code leaves
        ' cmdAgregar refusing to add.
        material = Nothing
        TextBox5.Text = ""
        If Not cmdGrabar.Enabled OrElse TextBox6.Text.Trim = "" Then Exit Sub
        ' The lookup is by trimmed bar code within the company. NULL currency, costs and VAT rate
        ' become 0. The LEFT JOIN also gives a VAT rate of 0 when no IVA row matches.
        Dim tabla As DataTable = LeerTabla("SELECT P.CODPRODUCTO, RTRIM(P.CODIGOBARRA) AS CODIGOBARRA, RTRIM(P.DESPRODUCTO) AS DESPRODUCTO, ISNULL(P.CODMONEDA, 0) AS CODMONEDA, " &
                                           "ISNULL(P.ULTIMOCOSTO, 0) AS ULTIMOCOSTO, ISNULL(P.COSTOPP, 0) AS COSTOPP, ISNULL(I.PORCENTAJEIVA, 0) AS PORCENTAJEIVA " &
                                           "FROM PRODUCTOS P LEFT OUTER JOIN IVA I ON I.CODIVA = P.CODIVA WHERE P.CODIGOBARRA = @P0 AND P.CODEMPRESA = @P1", TextBox6.Text.Trim, EmpCodigo)
        If tabla.Rows.Count = 0 Then
            Mensaje("El código ingresado no existe")
            TextBox6.Text = ""
            Exit Sub
        End If
        material = tabla.Rows(0)
        TextBox5.Text = material("DESPRODUCTO")
        ' CODPRODUCTO is a Long column, so the filter compares numbers. A product already in the
        ' lines prefills its quantity for editing.
        Dim linea As DataRow = dtDetalle.Select("CODPRODUCTO = " & material("CODPRODUCTO")).FirstOrDefault()
        If linea IsNot Nothing Then TxtMoneda3.TextoSQL(linea("CANTIDAD"))
    End Sub

    Private Sub dgDetalle_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgDetalle.CellClick
        ' A click on the header row gives index -1. Lines can only be picked while editing.
        If e.RowIndex < 0 OrElse Not cmdGrabar.Enabled Then Exit Sub
        ' This reuses the bar code lookup, so the following Agregar updates this same line.
        TextBox6.Text = dtDetalle.Rows(e.RowIndex)("CODIGOBARRA")
        TextBox6_Validated(Nothing, Nothing)
        TxtMoneda3.Focus()
    End Sub

    Private Sub cmdAgregar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAgregar.Click
        If material Is Nothing Then
            Mensaje("Ingrese un Material")
            TextBox6.Focus()
            Exit Sub
        End If
        ' Quantities must be numeric and greater than 0.
        If Not IsNumeric(TxtMoneda3.Text) OrElse CDec(TxtMoneda3.Text) <= 0 Then
            Mensaje("Ingrese la cantidad")
            TxtMoneda3.Focus()
            Exit Sub
        End If
        Dim linea As DataRow = dtDetalle.Select("CODPRODUCTO = " & material("CODPRODUCTO")).FirstOrDefault()
        If linea Is Nothing Then
            ' A new line gets the next LIN and an empty quantity, which the next statement fills
            ' with the typed text.
            linea = dtDetalle.Rows.Add(dtDetalle.Rows.Count + 1, material("CODPRODUCTO"), material("CODIGOBARRA"), material("DESPRODUCTO"), material("CODMONEDA"),
                                       Texto(material("ULTIMOCOSTO")), Texto(material("COSTOPP")), "", Texto(material("PORCENTAJEIVA")))
        End If
        linea("CANTIDAD") = TxtMoneda3.Text
        NuevoDetalle()
    End Sub

    Private Sub cmdQuitar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdQuitar.Click
        If dgDetalle.CurrentRow Is Nothing Then
            Mensaje("Seleccione una Linea!")
            Exit Sub
        End If
        If Confirmar("Desea eliminar este detalle?") Then
            dtDetalle.Rows.RemoveAt(dgDetalle.CurrentRow.Index)
            For i As Integer = 0 To dtDetalle.Rows.Count - 1
                dtDetalle.Rows(i)("LIN") = i + 1
            Next
        End If
        ' The entry fields are cleared even when the removal is declined.
        NuevoDetalle()
    End Sub

    Private Sub NuevoDetalle()
        ' The material is dropped so each new line needs a fresh lookup before cmdAgregar accepts
        ' it.
        material = Nothing
        TextBox6.Text = "" : TextBox5.Text = "" : TxtMoneda3.Text = ""
        TextBox6.Focus()
    End Sub

#End Region

End Class

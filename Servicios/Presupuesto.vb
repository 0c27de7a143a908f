Option Strict Off

''' <summary>
''' Movimientos › Presupuesto: the sales quotations (PRESUPUESTOVENTAS and its lines) that an
''' authorized work order gets from PresupuestoDeOrdenTrabajo. They are seen and searched here;
''' Nuevo makes the quotation of an authorized order that has none (its quotation was deleted),
''' Eliminar deletes one and frees its order, Anular marks it void (ESTADO 1) and Imprimir shows
''' it in the impPresupuesto report.
''' </summary>
Public Class Presupuesto
    Inherits FormRegistro

    Friend WithEvents TextBox1 As TextBox
    ''' <summary>
    ''' Label2 to Label7 show the data rows from Fecha to Totales that InitializeComponent places.
    ''' Label16 holds the quotation number, Label17 the order's client, and lblEstado shows ANULADO
    ''' when ESTADO is 1.
    ''' </summary>
    Friend WithEvents Label2, Label3, Label4, Label5, Label6, Label7, Label16, Label17, lblEstado As Label
    ''' <summary>
    ''' cmdImprimir reads the grid's bound table by the column aliases of Mostrar's detail query
    ''' (Nº, Código, Descripción, Cantidad, Precio, IVA %, Subtotal), so renaming an alias there
    ''' breaks printing.
    ''' </summary>
    Friend WithEvents dgDetalle As DataGridView
    Friend WithEvents cmdNuevo, cmdGrabar, cmdCancelar, cmdEliminar, cmdAnular, cmdImprimir, cmdBuscar As Button

    ''' <summary>
    ''' The header row Mostrar read for the quotation shown, or Nothing after Limpiar. cmdAnular and
    ''' cmdImprimir guard it only through Val(Tag), which Limpiar resets at the same time.
    ''' </summary>
    Dim cabecera As DataRow

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        ClientSize = New Size(672, 430)
        Dim filas() As String = {"Orden Nº*", "Fecha", "Sucursal", "Tipo de Comprobante", "Cliente", "Moneda / Cotización", "Totales"}
        TextBox1 = New TextBox With {.Name = "TextBox1", .Location = New Point(152, 15), .Size = New Size(90, 20), .TabIndex = 0}
        Label17 = New Label With {.Name = "Label17", .Location = New Point(248, 15), .Size = New Size(200, 20)}
        Label16 = New Label With {.Name = "Label16", .Location = New Point(452, 12), .Size = New Size(100, 24), .ForeColor = Color.IndianRed,
            .Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)}
        Label2 = New Label With {.Name = "Label2"} : Label3 = New Label With {.Name = "Label3"} : Label4 = New Label With {.Name = "Label4"}
        Label5 = New Label With {.Name = "Label5"} : Label6 = New Label With {.Name = "Label6"} : Label7 = New Label With {.Name = "Label7"}
        Dim datos() As Label = {Label2, Label3, Label4, Label5, Label6, Label7}
        For i As Integer = 0 To filas.Length - 1
            Controls.Add(New Label With {.Text = filas(i), .Location = New Point(8, 15 + 26 * i), .Size = New Size(140, 20), .TextAlign = ContentAlignment.MiddleRight})
            If i > 0 Then
                datos(i - 1).Location = New Point(152, 15 + 26 * i)
                datos(i - 1).Size = New Size(400, 20)
                Controls.Add(datos(i - 1))
            End If
        Next
        lblEstado = New Label With {.Name = "lblEstado", .Location = New Point(452, 41), .Size = New Size(100, 24), .ForeColor = Color.Red,
            .Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)}
        dgDetalle = New DataGridView With {.Name = "dgDetalle", .Location = New Point(8, 200), .Size = New Size(556, 220), .ReadOnly = True,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .TabStop = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells,
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        Controls.AddRange(New Control() {TextBox1, Label17, Label16, lblEstado, dgDetalle})
        lblEstado.BringToFront()

        Dim b() As Button = Botones({"cmdNuevo", "Nuevo", "cmdGrabar", "&Grabar", "cmdCancelar", "Cancelar", "cmdEliminar", "Eliminar", "cmdAnular", "Anular",
                                   "cmdImprimir", "Imprimir", "cmdPrimero", "<<", "cmdAnterior", "<", "cmdSiguiente", ">", "cmdUltimo", ">>", "cmdBuscar", "Buscar"})
        cmdNuevo = b(0) : cmdGrabar = b(1) : cmdCancelar = b(2) : cmdEliminar = b(3) : cmdAnular = b(4) : cmdImprimir = b(5)
        cmdPrimero = b(6) : cmdAnterior = b(7) : cmdSiguiente = b(8) : cmdUltimo = b(9) : cmdBuscar = b(10)
        KeyPreview = True
        Name = "Presupuesto"
        Text = "Presupuesto"
    End Sub

    ''' <summary>
    ''' Starts in browse mode on the last position. Because CargarCodigos orders ascending, that is
    ''' the highest CODPRESUPUESTO of the company.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Habilitar(False)
        CargarCodigos()
        ' With 3 codes this is 2. With none it is -1, and Mostrar then sets it to 0 and leaves the
        ' screen blank.
        posicion = dtCodigo.Rows.Count - 1
        Mostrar()
    End Sub

    ''' <summary>
    ''' Browse mode has every button on except Grabar and Cancelar; edit mode is the reverse. Only
    ''' edit mode leaves TextBox1 writable, and the * lookup and TextBox1_Validated both do nothing
    ''' while it is read-only, so browsing can never change the order's Tag.
    ''' </summary>
    Private Sub Habilitar(ByVal editando As Boolean)
        For Each boton As Button In {cmdNuevo, cmdEliminar, cmdAnular, cmdImprimir, cmdBuscar, cmdPrimero, cmdAnterior, cmdSiguiente, cmdUltimo}
            boton.Enabled = Not editando
        Next
        cmdGrabar.Enabled = editando
        cmdCancelar.Enabled = editando
        TextBox1.ReadOnly = Not editando
    End Sub

#Region " Registro "

    ''' <summary>
    ''' Only clears the screen, which sets both Tags to 0, and enters edit mode. The quotation
    ''' itself is made in cmdGrabar_Click.
    ''' </summary>
    Private Sub cmdNuevo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNuevo.Click
        Limpiar()
        Habilitar(True)
        TextBox1.Focus()
    End Sub

    Private Sub cmdGrabar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdGrabar.Click
        ' A nonzero Tag means TextBox1_Validated found the order authorized and without a
        ' quotation, because every failed check there leaves it at 0.
        If Val(TextBox1.Tag) = 0 Then
            Mensaje("Ingrese una Orden autorizada sin Presupuesto")
            TextBox1.Focus()
            Exit Sub
        End If
        ' alta 1 makes Cambiar audit this as a new record and take the audit number from the
        ' quotation the order now points at.
        If Not Cambiar("EXEC PresupuestoDeOrdenTrabajo @codOT = @CODOT", 1, 0) Then
            Mensaje("El registro no se ha guardado")
            Exit Sub
        End If
        Mensaje("Registro guardado correctamente")
        ' Looks up the quotation that order @CODOT now points at in OTCABECERA, which is the one
        ' just made, so the screen can go to it.
        Dim codigo As Long = funcion.Validar_Tabla("CODPRESUPUESTO", "OTCABECERA", "CODOT", Val(TextBox1.Tag), EmpCodigo)
        Habilitar(False)
        ' Browse mode is restored before Ir, so the screen it reaches is shown with the normal
        ' buttons on.
        Ir("CODPRESUPUESTO = " & codigo)
    End Sub

    ''' <summary>
    ''' Mostrar begins with Limpiar, so the typed order is discarded and the quotation at posicion
    ''' is shown again.
    ''' </summary>
    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelar.Click
        Habilitar(False)
        Mostrar()
    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEliminar.Click
        ' Tag is the CODPRESUPUESTO shown, and 0 when nothing is shown.
        If Val(Tag) = 0 OrElse Not Confirmar("¿Está seguro de eliminar este registro?") Then Exit Sub
        ' All three statements run in Cambiar's transaction. Unlinking the order first makes it
        ' match the Nuevo lookup again (ISNULL(CODPRESUPUESTO, 0) = 0), and the lines are deleted
        ' before their header. baja 1 audits the change as a deletion.
        If Cambiar("UPDATE OTCABECERA SET CODPRESUPUESTO = NULL WHERE CODPRESUPUESTO = @CODIGO " & vbNewLine &
                   "DELETE FROM PRESUPUESTOVENTASDETALLE WHERE CODPRESUPUESTO = @CODIGO " & vbNewLine &
                   "DELETE FROM PRESUPUESTOVENTAS WHERE CODPRESUPUESTO = @CODIGO", 0, 1) Then
            ' The list is reloaded because the code is gone. Mostrar then clamps posicion, so the
            ' next quotation is shown, or the new last one.
            CargarCodigos()
            Mostrar()
            Mensaje("Registro Eliminado")
        Else
            Mensaje("Registro no fue Eliminado")
        End If
    End Sub

    Private Sub cmdAnular_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAnular.Click
        If Val(Tag) = 0 Then Exit Sub
        ' The query returns ESTADO through ISNULL(..., 0), so a quotation never voided reads 0
        ' here.
        If Val("" & cabecera("ESTADO")) = 1 Then
            Mensaje("El Presupuesto ya está anulado")
        ElseIf Confirmar("¿Está seguro de anular este Presupuesto?") Then
            ' alta 0 and baja 0 make Cambiar audit this as a modification. The UPDATE also stores
            ' the current user, and Mostrar reloads the record so that ANULADO appears.
            If Cambiar("UPDATE PRESUPUESTOVENTAS SET ESTADO = 1, CODUSUARIO = @CODUSUARIO WHERE CODPRESUPUESTO = @CODIGO", 0, 0) Then
                Mensaje("Presupuesto Anulado")
                Mostrar()
            Else
                Mensaje("El Presupuesto no fue anulado")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs sql (@CODIGO the shown quotation, @CODOT the order typed, @CODUSUARIO) and its audit row
    ''' in one transaction: alta and baja 0,0 record a cancellation (a modification).
    ''' </summary>
    Private Function Cambiar(ByVal sql As String, ByVal alta As Integer, ByVal baja As Integer) As Boolean
        ' Whatever happens inside the Try, the connection given to ser.Abrir is handed to
        ' ser.Cerrar in Finally.
        Dim ser As New BD.ABD
        Dim sqlc As New SqlConnection
        Dim trans As SqlTransaction = Nothing
        ser.Abrir(sqlc)
        Try
            trans = sqlc.BeginTransaction()
            Dim cmd As New SqlCommand(sql, sqlc, trans)
            ' Every statement gets all three parameters, and any that the text does not name go
            ' unused. @CODIGO is the shown quotation and @CODOT the typed order.
            cmd.Parameters.AddWithValue("@CODIGO", Val(Tag))
            cmd.Parameters.AddWithValue("@CODOT", Val(TextBox1.Tag))
            cmd.Parameters.AddWithValue("@CODUSUARIO", UsuCodigo)
            cmd.ExecuteNonQuery()
            ' The same command, still inside the transaction, reads the number of the quotation
            ' linked to the order. It runs only for alta 1. In other cases Label16 is used
            ' instead, because after Eliminar's DELETE this SELECT would find nothing.
            cmd.CommandText = "SELECT CAST(PV.NUMPRESUPUESTO AS VARCHAR) FROM PRESUPUESTOVENTAS PV INNER JOIN OTCABECERA OT ON OT.CODPRESUPUESTO = PV.CODPRESUPUESTO WHERE OT.CODOT = @CODOT"
            Dim numero As String = If(alta = 1, "" & cmd.ExecuteScalar(), Label16.Text)
            ' Clearing the parameters lets InsertarMovimiento add its own to this same command, so
            ' the audit row commits or rolls back together with the change.
            cmd.Parameters.Clear()
            ' The flags are alta, modification and baja, where modification is 1 only when alta +
            ' baja is 0. Eliminar (0,1) gives 0,0,1 and Anular (0,0) gives 0,1,0. The line count
            ' is the grid's rows, which is 0 after Nuevo because Limpiar unbound the grid.
            Call New SentAuditoria.Auditoria().InsertarMovimiento("Presupuesto", SucDescripcion, "Presupuesto Orden Nº = " & TextBox1.Text, numero, "", "", "",
                Now.ToString("dd/MM/yyyy"), Now.ToString("dd/MM/yyyy"), "", "", dgDetalle.Rows.Count, alta, If(alta + baja = 0, 1, 0), baja, UsuCodigo, EmpCodigo, cmd)
            trans.Commit()
            Return True
        Catch ex As Exception
            ' trans is still Nothing when BeginTransaction itself failed, so there is nothing to
            ' roll back. Any failure returns False after showing the full exception text.
            If trans IsNot Nothing Then trans.Rollback()
            MsgBox(ex.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' The quotation shown, in the report's DataSet (Informes.xsd): the header in Cabecera, the lines
    ''' in Detalle, seen in VerInformes.
    ''' </summary>
    Private Sub cmdImprimir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdImprimir.Click
        If Val(Tag) = 0 Then Exit Sub
        Dim ds As New DataSet
        ' The schema beside the TalnoTec assembly gives empty Cabecera and Detalle tables with the
        ' columns impPresupuesto expects.
        ds.ReadXml(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(TalnoTec.Informes).Assembly.Location), "Informes.xsd"))
        Dim fila As DataRow = ds.Tables("Cabecera").NewRow()
        ' The fields are positional: campos(i) goes to Campo(i+1). Campo1 is the company, Campo10
        ' the state text, Campo11 is empty, and Campo12 and Campo13 are the voucher type, so
        ' reordering shifts them on the report.
        Dim campos() As Object = {EmpDescripcion, cabecera("FECHA"), cabecera("NUMSUCURSAL"), cabecera("DESSUCURSAL"), cabecera("NUMCLIENTE"),
                                  cabecera("DESCLIENTE"), cabecera("TELEFONO"), cabecera("DESMONEDA"), cabecera("NUMOT"), lblEstado.Text, "", cabecera("NUMTIPOCOMPRO"), cabecera("DESCOMPROBANTE")}
        For i As Integer = 0 To campos.Length - 1
            fila("Campo" & i + 1) = campos(i)
        Next
        fila("Numero1") = cabecera("NUMPRESUPUESTO")
        fila("Numero2") = cabecera("TOTAL")
        ds.Tables("Cabecera").Rows.Add(fila)
        ' Rows come from the bound table in the query's ORDER BY D.LINEA order, whatever sort the
        ' grid shows.
        For Each linea As DataRow In CType(dgDetalle.DataSource, DataTable).Rows
            ' The new row is added first and then taken back as the table's last row to be filled.
            ds.Tables("Detalle").Rows.Add(ds.Tables("Detalle").NewRow())
            Dim detalle As DataRow = ds.Tables("Detalle").Rows(ds.Tables("Detalle").Rows.Count - 1)
            detalle("Campo1") = linea("Código") : detalle("Campo2") = linea("Descripción")
            detalle("Numero1") = linea("Nº") : detalle("Numero2") = linea("Cantidad") : detalle("Numero3") = linea("Precio")
            detalle("Numero4") = linea("IVA %") : detalle("Numero5") = linea("Subtotal")
        Next
        ' Ver and reporte are module globals, so each print replaces the previous viewer and
        ' report references.
        Ver = New VerInformes
        reporte = New Reportes.CachedimpPresupuesto().CreateReport()
        reporte.SetDataSource(ds)
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

#End Region

#Region " Navegación "

    Protected Overrides Sub CargarCodigos()
        ' Only the session company's quotations are listed, in ascending order, so positions run
        ' from the lowest code to the highest.
        dtCodigo = LeerTabla("SELECT CODPRESUPUESTO FROM PRESUPUESTOVENTAS WHERE CODEMPRESA = @P0 ORDER BY CODPRESUPUESTO", EmpCodigo)
    End Sub

    Private Sub cmdBuscar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBuscar.Click
        buscar_Tabla("PRESUPUESTOVENTAS PV INNER JOIN CLIENTES C ON C.CODCLIENTE = PV.CODCLIENTE", "RTRIM(C.APELLIDO) + ' ' + RTRIM(C.NOMBRE)", "PV.CODPRESUPUESTO",
                     "PV.NUMPRESUPUESTO", "Buscar Presupuesto", "PV.CODEMPRESA = ", "", "", "CONVERT(VARCHAR(10), PV.FECHAPRESUPUESTO, 103)", "Fecha", "", "", "", "", "", "", "")
        ' A Campo_clave_tablas of 0 means nothing was chosen, and the screen stays where it was.
        If Campo_clave_tablas <> 0 Then Ir("CODPRESUPUESTO = " & Campo_clave_tablas)
    End Sub

    Private Sub Limpiar()
        ' Both Tags go to 0, so the guards in Grabar, Eliminar, Anular and Imprimir stop until a
        ' record or an order is loaded again.
        Tag = 0
        cabecera = Nothing
        TextBox1.Tag = 0
        For Each texto As Control In New Control() {TextBox1, Label2, Label3, Label4, Label5, Label6, Label7, Label16, Label17, lblEstado}
            texto.Text = ""
        Next
        dgDetalle.DataSource = Nothing
    End Sub

    ''' <summary>
    ''' Shows the quotation at posicion (kept within the list) with its order, lines and totals.
    ''' </summary>
    Protected Overrides Sub Mostrar()
        Limpiar()
        ' An empty list leaves posicion at 0 and a blank screen.
        If dtCodigo.Rows.Count = 0 Then posicion = 0 : Exit Sub
        ' This keeps posicion within the list. With 5 codes, 7 becomes 4 and -1 becomes 0.
        posicion = Math.Max(0, Math.Min(posicion, dtCodigo.Rows.Count - 1))
        Dim tabla As DataTable = LeerTabla(
            "SELECT PV.CODPRESUPUESTO, PV.NUMPRESUPUESTO, CONVERT(VARCHAR(10), PV.FECHAPRESUPUESTO, 103) AS FECHA, RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, " &
            "RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, RTRIM(TC.NUMTIPOCOMPRO) AS NUMTIPOCOMPRO, RTRIM(TC.DESCOMPROBANTE) AS DESCOMPROBANTE, " &
            "RTRIM(C.NUMCLIENTE) AS NUMCLIENTE, RTRIM(C.APELLIDO) + ' ' + RTRIM(C.NOMBRE) AS DESCLIENTE, RTRIM(C.TELEFONO) AS TELEFONO, " &
            "RTRIM(M.DESMONEDA) AS DESMONEDA, ISNULL(PV.COTIZACION1, 0) AS COTIZACION1, ISNULL(PV.TOTALGRAVADA, 0) AS TOTALGRAVADA, " &
            "ISNULL(PV.TOTALEXENTA, 0) AS TOTALEXENTA, ISNULL(PV.TOTALGRAVADA, 0) + ISNULL(PV.TOTALEXENTA, 0) AS TOTAL, ISNULL(PV.ESTADO, 0) AS ESTADO, " &
            "OT.CODOT, OT.NUMOT FROM PRESUPUESTOVENTAS PV " &
            "LEFT OUTER JOIN SUCURSAL S ON S.CODSUCURSAL = PV.CODSUCURSAL LEFT OUTER JOIN TIPOCOMPROBANTE TC ON TC.CODCOMPROBANTE = PV.CODCOMPROBANTE " &
            "LEFT OUTER JOIN CLIENTES C ON C.CODCLIENTE = PV.CODCLIENTE LEFT OUTER JOIN MONEDA M ON M.CODMONEDA = PV.CODMONEDA " &
            "LEFT OUTER JOIN OTCABECERA OT ON OT.CODPRESUPUESTO = PV.CODPRESUPUESTO WHERE PV.CODPRESUPUESTO = @P0", dtCodigo.Rows(posicion)("CODPRESUPUESTO"))
        ' If the quotation was deleted after the list was read, the screen stays blank with Tag 0.
        If tabla.Rows.Count = 0 Then Exit Sub
        cabecera = tabla.Rows(0)
        Tag = cabecera("CODPRESUPUESTO")
        ' The order is joined with LEFT JOIN, so a quotation that no order points at gives a null
        ' CODOT, stored as 0.
        TextBox1.Tag = If(IsDBNull(cabecera("CODOT")), 0, cabecera("CODOT"))
        TextBox1.Text = "" & cabecera("NUMOT")
        Label16.Text = cabecera("NUMPRESUPUESTO")
        Label2.Text = "" & cabecera("FECHA")
        Label3.Text = cabecera("NUMSUCURSAL") & " " & cabecera("DESSUCURSAL")
        Label4.Text = cabecera("NUMTIPOCOMPRO") & " " & cabecera("DESCOMPROBANTE")
        Label5.Text = cabecera("NUMCLIENTE") & " " & cabecera("DESCLIENTE")
        ' Amounts use CANDECIMALESIMPORTE decimals. With 2 the format is "N2", and 1234.5 shows as
        ' 1.234,50 in the es-PY culture of the session.
        Label6.Text = cabecera("DESMONEDA") & " / " & CDec(cabecera("COTIZACION1")).ToString("N" & CANDECIMALESIMPORTE)
        Label7.Text = "Gravada " & CDec(cabecera("TOTALGRAVADA")).ToString("N" & CANDECIMALESIMPORTE) & "   Exenta " & CDec(cabecera("TOTALEXENTA")).ToString("N" & CANDECIMALESIMPORTE) &
                      "   Total " & CDec(cabecera("TOTAL")).ToString("N" & CANDECIMALESIMPORTE)
        lblEstado.Text = If(Val("" & cabecera("ESTADO")) = 1, "ANULADO", "")
        ' Subtotal is quantity times the net price, computed in the query without IVA.
        dgDetalle.DataSource = LeerTabla(
            "SELECT D.LINEA AS [Nº], RTRIM(ISNULL(P.CODIGOBARRA, '')) AS [Código], RTRIM(D.DESCRIPCION) AS [Descripción], D.CANTIDAD AS Cantidad, " &
            "D.PRECIOVENTANETO AS Precio, ISNULL(D.PORCENTAJEIVA, 0) AS [IVA %], D.CANTIDAD * D.PRECIOVENTANETO AS Subtotal " &
            "FROM PRESUPUESTOVENTASDETALLE D LEFT OUTER JOIN PRODUCTOS P ON P.CODPRODUCTO = D.CODPRODUCTO WHERE D.CODPRESUPUESTO = @P0 ORDER BY D.LINEA", Val(Tag))
    End Sub

#End Region

#Region " Orden "

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Enter moves focus to Grabar, which makes TextBox1_Validated check the order on the way
        ' out.
        If e.KeyChar = Chr(13) Then
            e.Handled = True
            cmdGrabar.Focus()
        ElseIf e.KeyChar = "*"c Then
            e.Handled = True
            If TextBox1.ReadOnly Then Exit Sub
            buscar_Tabla("OTCABECERA OT INNER JOIN CLIENTES C ON C.CODCLIENTE = OT.CODCLIENTE", "RTRIM(C.APELLIDO) + ' ' + RTRIM(C.NOMBRE)", "OT.CODOT", "OT.NUMOT", "Buscar Orden Autorizada",
                         "OT.FECHAAUTORI IS NOT NULL AND ISNULL(OT.CODPRESUPUESTO, 0) = 0 AND OT.CODEMPRESA = ", "", "", "OT.MARCA", "Marca", "OT.MODELO", "Modelo", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                ' Only the number is filled in. The Tag is set when focus leaves for cmdGrabar,
                ' through TextBox1_Validated, which checks the order again.
                TextBox1.Text = Campo_numero_tablas
                cmdGrabar.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The order typed must be authorized and have no quotation.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.Validated
        If TextBox1.ReadOnly Then Exit Sub
        ' Resetting first means every rejected or empty entry leaves the Tag at 0, so Grabar
        ' refuses it.
        TextBox1.Tag = 0
        Label17.Text = ""
        If TextBox1.Text.Trim = "" Then Exit Sub
        ' NUMOT is matched as the trimmed text within the session company.
        Dim orden As DataTable = LeerTabla("SELECT OT.CODOT, OT.FECHAAUTORI, ISNULL(OT.CODPRESUPUESTO, 0) AS CODPRESUPUESTO, RTRIM(C.APELLIDO) + ' ' + RTRIM(C.NOMBRE) AS DESCLIENTE " &
                                           "FROM OTCABECERA OT LEFT OUTER JOIN CLIENTES C ON C.CODCLIENTE = OT.CODCLIENTE WHERE OT.NUMOT = @P0 AND OT.CODEMPRESA = @P1", TextBox1.Text.Trim, EmpCodigo)
        If orden.Rows.Count = 0 Then
            Mensaje("El código ingresado no existe")
        ElseIf IsDBNull(orden.Rows(0)("FECHAAUTORI")) Then
            Mensaje("La Orden no está autorizada")
        ElseIf Val("" & orden.Rows(0)("CODPRESUPUESTO")) <> 0 Then
            Mensaje("La Orden ya tiene un Presupuesto")
        Else
            TextBox1.Tag = orden.Rows(0)("CODOT")
            Label17.Text = "" & orden.Rows(0)("DESCLIENTE")
            Exit Sub
        End If
        ' Each rejection also clears the text; an accepted order exits before this line.
        TextBox1.Text = ""
    End Sub

#End Region

End Class

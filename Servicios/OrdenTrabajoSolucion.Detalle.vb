Imports MetroFramework
Imports System.Drawing
Partial Public Class OrdenTrabajoSolucion
    Inherits System.Windows.Forms.Form


#Region "DECLARACION DE VARIABLE"

#Region " Código generado por el Diseñador de Windows Forms "
    ''' <summary>
    ''' Supplies the price reader used by cargarprecio. It also supplies the problem and solution
    ''' rows loaded for the order in Me.Tag.
    ''' </summary>
    Dim sentOrdenTrabajo As New Global.SentOrdenTrabajo.OrdenTrabajo
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' Shared reader filled by sugerirprecio; cargarprecio closes it before each of its exits.
    ''' </summary>
    Dim dr As SqlClient.SqlDataReader
    Dim dtDetalleProblema As DataTable
    Dim dtDetalleSolucion As DataTable
    ''' <summary>
    ''' A value of 2 (e_Estado.modificando) makes the next MakeDatasetDetalleSolucion overwrite
    ''' Rows(linea) instead of appending. dgDetalle_MouseUp sets it, and the delete routines reset
    ''' it to 0.
    ''' </summary>
    Dim estadoDetalle As Integer
    ''' <summary>
    ''' 0-based index into dtDetalleSolucion of the row being edited or deleted. It is set by a grid
    ''' click or by the duplicate search in AgregarDetalle.
    ''' </summary>
    Dim linea As Integer
    Dim tipocliente As Integer
    Dim porcentaje As Decimal
    ''' <summary>
    ''' Used as a flag in cargarprecio: any nonzero value takes PRECIO, and zero takes PRECIOBRUTO.
    ''' </summary>
    Dim ClienteExento As Integer


    ''' <summary>
    ''' Price list of the client whose number is in TextBox4.Text, passed to cargarprecio.
    ''' </summary>
    Dim listaprecio As Long

    ''' <summary>
    ''' Family of the product picked in cmdMostrar_Click. The description "INTERNOS" skips the price
    ''' suggestion, and AgregarNuevoDetalle clears both fields.
    ''' </summary>
    Dim CODFAMILIA As Long
    Dim DESFAMILIA As String


    ''' <summary>
    ''' Default VAT and currency that AgregarNuevoDetalle writes back into TextBox11 and TextBox10
    ''' each time the input line is reset.
    ''' </summary>
    Dim CodIVA As Long
    Dim DesIVA As String
    Dim CodMoneda As Long
    Dim DesMoneda As String

    ' An order code set before Show opens the form on that order.
    Public codOrdenTrabajo As Long
    Dim CargarDatos As Boolean = True
    Dim dtCodigo, dtDescripcion As DataTable
    Dim Color1, Color2 As String
    Dim actualizaDetalle As Boolean
    ''' <summary>
    ''' Hold the LIN number and the DataRow of the row most recently appended by either MakeDataset
    ''' method.
    ''' </summary>
    Dim i As Integer
    Dim newRow1 As DataRow
    ''' <summary>
    ''' MakeDatasetDetalleSolucion tests the literal 2, which is modificando here.
    ''' </summary>
    Enum e_Estado
        sinedicion = 0
        modificando = 2
    End Enum

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Friend WithEvents TxtProducto As System.Windows.Forms.TextBox
    Friend WithEvents dgDetalle As System.Windows.Forms.DataGrid
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Volcar1 As System.Windows.Forms.PictureBox
    Friend WithEvents Borrar1 As System.Windows.Forms.PictureBox
    Friend WithEvents Volcar2 As System.Windows.Forms.PictureBox
    Friend WithEvents Borrar2 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdGrabar As System.Windows.Forms.Button
    Friend WithEvents cmdModificar As System.Windows.Forms.Button

#End Region
#End Region

#Region "Datalle"
    ''' <summary>
    ''' Validates the input line, then adds it to dtDetalleSolucion or replaces an existing row. It
    ''' redraws the solution grid and resets the fields.
    ''' </summary>
    Private Sub AgregarDetalle()
        Dim lbl As New Label
        If TextBox6.Text = "" Then
            Mensaje("Ingrese una Descripción")
            TextBox6.Focus()
            Exit Sub
        End If
        ' Currency, VAT, price and quantity are required only when TextBox6.Tag holds a product
        ' code; a free-text line with Tag 0 passes with them empty.
        If TextBox10.Text = "" And TextBox6.Tag <> 0 Then
            Mensaje("Ingrese una Moneda")
            TextBox10.Focus()
            Exit Sub
        Else
            ' lbl is a Label that is never placed on the form. Any message returned by the check
            ' is shown, but the add goes on either way.
            Mensaje(Principal.funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox10, lbl, _
                                                        "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", _
                                                        Principal.EmpCodigo))
        End If
        If TextBox11.Text = "" And TextBox6.Tag <> 0 Then
            Mensaje("Ingrese un porcentaje de IVA")
            TextBox11.Focus()
            Exit Sub
        Else
            Mensaje(Principal.funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox11, lbl, _
                                                        "CODIVA", "IVA", "DESIVA", "PORCENTAJEIVA", _
                                                        Principal.EmpCodigo))
        End If
        ' OrElse keeps Decimal.Parse from running on text that is not numeric. "abc" and "0" both
        ' get the price message when a product is set.
        If (Not IsNumeric(TxtMoneda1.Text) OrElse Decimal.Parse(TxtMoneda1.Text) = 0) And TextBox6.Tag <> 0 Then
            Mensaje("Ingrese un precio")
            TxtMoneda1.Focus()
            Exit Sub
        End If

        If (Not IsNumeric(TxtMoneda4.Text) OrElse Decimal.Parse(TxtMoneda4.Text) = 0) And TextBox6.Tag <> 0 Then
            Mensaje("Ingrese una cantidad")
            TxtMoneda4.Focus()
            Exit Sub
        End If
        ' Siesta becomes 1 when any row has the same CODPRODUCTO as the current Tag. Because the
        ' loop does not stop, linea ends on the last such row.
        Dim Siesta As Byte
        Siesta = 0
        If dtDetalleSolucion.Rows.Count > 0 Then
            For Each dr As DataRow In dtDetalleSolucion.Rows
                If dr.Item("CODPRODUCTO").ToString = TextBox6.Tag Then Siesta = 1 : linea = dtDetalleSolucion.Rows.IndexOf(dr)
            Next
            ' With no match, a row in edit state (estadoDetalle = 2) is overwritten in place at
            ' linea; otherwise a row is appended. MakeDatasetDetalleSolucion must run before
            ' AgregarNuevoDetalle, which clears the fields it reads.
            If Siesta = 0 Then
                MakeDatasetDetalleSolucion()
                MakeStyleDetalleSolucion()
                MostrarDatagrid()
                AgregarNuevoDetalle()
            Else
                ' On a match the old row is deleted and estadoDetalle reset, so the edited line is
                ' appended at the end. Example: editing row 1 of 3 with the same product leaves it
                ' as row 3.
                EliminarDetalle2()
                MakeDatasetDetalleSolucion()
                MakeStyleDetalleSolucion()
                MostrarDatagrid()
                AgregarNuevoDetalle()

            End If
        Else
            MakeDatasetDetalleSolucion()
            MakeStyleDetalleSolucion()
            MostrarDatagrid()
            AgregarNuevoDetalle()
        End If
    End Sub
    ''' <summary>
    ''' Resets the input line: no product, default currency and VAT, empty price, and quantity 1.
    ''' Focus goes to TxtProducto only while cmdGrabar is enabled.
    ''' </summary>
    Private Sub AgregarNuevoDetalle()
        Volcar1.BringToFront()
        Volcar2.SendToBack()

        Borrar1.BringToFront()
        Borrar2.SendToBack()

        ' Tag 0 means no product is chosen; AgregarDetalle and TextBox6_Validated both branch on
        ' it.
        TextBox6.Tag = 0
        TextBox6.Text = ""
        TextBox10.Tag = CodMoneda
        TextBox10.Text = DesMoneda
        TextBox11.Tag = CodIVA
        TextBox11.Text = DesIVA
        TxtMoneda1.Text = ""
        TxtMoneda4.Text = "1"
        CODFAMILIA = 0
        DESFAMILIA = ""

        If cmdGrabar.Enabled = True Then
            TxtProducto.Focus()
        Else
            cmdModificar.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Copies Rows(linea) back into the input fields for editing. TextBox11 gets the VAT percentage
    ''' text while its Tag gets CODIVA. Totals are then recomputed from all rows.
    ''' </summary>
    Private Sub CargarLineaDetalle()

        TextBox6.Tag = dtDetalleSolucion.Rows(linea).Item("CODPRODUCTO")
        TextBox6.Text = dtDetalleSolucion.Rows(linea).Item("DESCRIPCION")
        TextBox10.Tag = dtDetalleSolucion.Rows(linea).Item("CODMONEDA")
        TextBox10.Text = dtDetalleSolucion.Rows(linea).Item("MONEDA")
        TextBox11.Tag = dtDetalleSolucion.Rows(linea).Item("CODIVA")
        TextBox11.Text = dtDetalleSolucion.Rows(linea).Item("PORCENTAJEIVA")
        TxtMoneda4.Text = dtDetalleSolucion.Rows(linea).Item("CANTIDAD")
        TxtMoneda1.Text = dtDetalleSolucion.Rows(linea).Item("PRECIO")

        TxtMoneda1.Enabled = True


        maketotales()


    End Sub
    ''' <summary>
    ''' Deletes the row at linea after a Yes in frmMensaje, then renumbers LIN and recomputes
    ''' totals. When no line is loaded (TextBox6 empty) it only clears the grid selection and
    ''' returns, without redrawing.
    ''' </summary>
    Private Sub EliminarDetalle()
        If linea >= 0 Then
            If TextBox6.Text = "" Then
                Try
                    ' Any error from UnSelect is ignored; focus still moves to TextBox1.
                    dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
                Catch ex As Exception

                Finally
                    TextBox1.Focus()
                End Try
                Exit Sub
            End If
            Dim objMensaje As New frmMensaje

            objMensaje.lblMensaje.Text = "Desea eliminar este detalle?"
            objMensaje.ShowDialog()

            If objMensaje.DialogResult = DialogResult.Yes Then

                Dim ds As New DataSet
                Dim linea2 As Integer
                linea2 = linea
                linea = 0
                Try
                    ' An index out of range shows "Seleccione una Linea!", and the renumbering
                    ' below still runs.
                    dtDetalleSolucion.Rows(linea2).Delete()
                Catch ex As Exception
                    Mensaje("Seleccione una Linea!")
                End Try
                ' Renumbers LIN from 1. Example: deleting the second of rows 1, 2, 3 leaves rows
                ' numbered 1 and 2.
                For linea2 = 0 To dtDetalleSolucion.Rows.Count - 1
                    dtDetalleSolucion.Rows(linea2).Item("Lin") = linea2 + 1
                Next
                estadoDetalle = e_Estado.sinedicion
                maketotales()
            Else
                dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
            End If
            objMensaje.Dispose()
        End If



        ' Runs after both answers, so the grid returns to the solution view with a blank input
        ' line.
        MostrarDatagrid()
        AgregarNuevoDetalle()
    End Sub
    ''' <summary>
    ''' Same deletion as EliminarDetalle, but with no question, no totals and no redraw.
    ''' AgregarDetalle's following MakeDatasetDetalleSolucion recomputes the totals.
    ''' </summary>
    Private Sub EliminarDetalle2()
        If linea < 0 Then Exit Sub
        If TextBox6.Text = "" Then
            Try
                dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
            Catch ex As Exception

            Finally
                TextBox1.Focus()
            End Try
            Exit Sub
        End If

        Dim ds As New DataSet
        Dim linea2 As Integer
        linea2 = linea
        linea = 0
        Try
            dtDetalleSolucion.Rows(linea2).Delete()
        Catch ex As Exception
            Mensaje("Seleccione una Linea!")
        End Try
        For linea2 = 0 To dtDetalleSolucion.Rows.Count - 1
            dtDetalleSolucion.Rows(linea2).Item("Lin") = linea2 + 1
        Next
        estadoDetalle = e_Estado.sinedicion
    End Sub
    ''' <summary>
    ''' tipo 0 shows the solution table with the description locked. Any other value shows the
    ''' problem table with the description editable. The style is built before binding, and the last
    ''' row becomes current.
    ''' </summary>
    Private Sub MostrarDatagrid(Optional ByVal tipo As Byte = 0)
        If tipo = 0 Then
            TextBox6.ReadOnly = True
            MakeStyleDetalleSolucion()
            If dtDetalleSolucion.Rows.Count <> 0 Then
                dgDetalle.DataSource = dtDetalleSolucion
                ' DataGridCell takes row then column, so this is the first column of the last row.
                Dim currentCell As New DataGridCell(dtDetalleSolucion.Rows.Count - 1, 0)
                dgDetalle.CurrentCell = currentCell
            Else
                ' An empty table unbinds the grid and drops its style, so nothing is drawn.
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
            Label22.Text = "SOLUCIÓN"
        Else
            TextBox6.ReadOnly = False
            MakeStyleDetalleProblema()
            If dtDetalleProblema.Rows.Count <> 0 Then
                dgDetalle.DataSource = dtDetalleProblema
                Dim currentCell As New DataGridCell(dtDetalleProblema.Rows.Count - 1, 0)
                dgDetalle.CurrentCell = currentCell
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
            Label22.Text = "PROBLEMA"
        End If


        AgregarNuevoDetalle()
    End Sub
    ''' <summary>
    ''' Reads DECIMALES for the currency whose NUMMONEDA is in TextBox10. Only zero versus nonzero
    ''' matters: 0 gives the price box 0 decimals, and any other count gives CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        Dim CantiDecimales As Integer
        Dim cantDecima As String
        CantiDecimales = Principal.funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "NUMMONEDA", TextBox10.Text, Principal.EmpCodigo)
        If CantiDecimales = 0 Then
            cantDecima = 0
            TxtMoneda1.TxtMonedaDecimales = cantDecima
        Else
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' With cmdGrabar disabled, or on the problem grid, a click only moves focus. On the solution
    ''' grid the clicked row is loaded for editing and estadoDetalle becomes 2.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        If cmdGrabar.Enabled = False Then
            cmdModificar.Focus()
            Exit Sub
        End If
        If dgDetalle.DataSource Is dtDetalleProblema Then
            If cmdModificar.Enabled = True Then
                cmdModificar.Focus()
                Exit Sub
            Else
                TextBox6.Focus()
                Exit Sub
            End If
        End If
        Dim linea2 As Integer
        Try
            Dim dg As DataGrid = CType(sender, DataGrid)
            ' HitTest maps the mouse point to a grid row. If any step below throws, for example on
            ' a click outside the rows, linea returns to its previous value.
            Dim myHitTest As DataGrid.HitTestInfo = dg.HitTest(e.X, e.Y)
            linea2 = linea
            linea = myHitTest.Row
            dgDetalle.Select(myHitTest.Row)
            estadoDetalle = e_Estado.modificando
            CargarLineaDetalle()
        Catch ex As Exception
            linea = linea2
        Finally
            TextBox6.Focus()
        End Try
    End Sub
    Private Sub dgDetalle_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgDetalle.Scroll
        If cmdGrabar.Enabled = False Then
            cmdModificar.Focus()
            Exit Sub
        End If

        TextBox6.Focus()
    End Sub
    ''' <summary>
    ''' Volcar and Borrar are image pairs: moving over the first shows the second, and leaving the
    ''' second restores the first.
    ''' </summary>
    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub
    Private Sub Volcar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.MouseLeave
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub
    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Borrar1.MouseMove
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub
    Private Sub Borrar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.MouseLeave
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub

    Private Sub cmdSolucion_Click(sender As Object, e As EventArgs) Handles cmdSolucion.Click
        MostrarDatagrid()
    End Sub

    Private Sub cmdProblema_Click(sender As Object, e As EventArgs) Handles cmdProblema.Click
        MostrarDatagrid(1)
    End Sub

    ''' <summary>
    ''' Searches active products with stock above 0 in the branch whose code is in TextBox1.Tag.
    ''' Campo_clave_tablas = 0 means nothing was chosen.
    ''' </summary>
    Private Sub cmdMostrar_Click(sender As Object, e As EventArgs) Handles cmdMostrar.Click
        Buscar_Tabla("PRODUCTOS P INNER JOIN PRODUCTOSUCURSAL PS ON P.CODPRODUCTO = PS.CODPRODUCTO ",
                         "P.DESPRODUCTO", "P.CODPRODUCTO", "P.CODIGOBARRA", "Buscar Productos", "P.PRODUCTOACTIVO = 1 AND PS.CODSUCURSAL = " & TextBox1.Tag & " AND ISNULL(PS.CANTIDAD,0) > 0 AND P.CODEMPRESA = ", "", "", "CODIGOORIGINAL", "Código Original", "CONVERT(VARCHAR, FECHAINGRESO, 103)", "Ingreso", "", "", "", "", "")
        If Campo_clave_tablas = 0 Then Exit Sub
        ' The client code is read from TextBox4.Tag, but the price list is found by the client
        ' number in TextBox4.Text.
        tipocliente = Principal.funcion.Validar_Tabla("CODTIPOCLIENTE", "CLIENTES", "CODCLIENTE", TextBox4.Tag, Principal.EmpCodigo)
        listaprecio = sentFuncion.Validar_Tabla("CODLISTA", "CLIENTES", "NUMCLIENTE", TextBox4.Text, Principal.EmpCodigo)
        CODFAMILIA = Principal.funcion.Validar_Tabla("CODFAMILIA", "PRODUCTOS", "CODPRODUCTO", Campo_clave_tablas, Principal.EmpCodigo)
        DESFAMILIA = Principal.funcion.Descripcion_Tabla("DESFAMILIA", "FAMILIA", "CODFAMILIA", CODFAMILIA, Principal.EmpCodigo)

        Dim ActualizaStock As Byte
        ActualizaStock = Principal.funcion.Validar_Tabla("ACTUALIZARSTOCK", "PRODUCTOS", "CODPRODUCTO", Campo_clave_tablas, Principal.EmpCodigo)

        TextBox6.Tag = Campo_clave_tablas
        TextBox6.Text = Campo_descripcion_tablas

        ' Products of the "INTERNOS" family skip the price suggestion and keep whatever price is
        ' in the box.
        If DESFAMILIA <> "INTERNOS" Then cargarprecio(listaprecio, Campo_clave_tablas, ActualizaStock)
        ' Products with ACTUALIZARSTOCK above 0 get a locked currency field.
        If ActualizaStock > 0 Then TextBox10.ReadOnly = True Else TextBox10.ReadOnly = False
        TextBox10.Tag = Principal.funcion.Descripcion_Tabla("CODMONEDA", "PRECIO", "CODPRODUCTO", Campo_clave_tablas, Principal.EmpCodigo)
        ' TextBox10.Text holds the currency number (NUMMONEDA), which is what DecimalMoneda and
        ' the currency check look up by.
        TextBox10.Text = Principal.funcion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", TextBox10.Tag, Principal.EmpCodigo)
        TextBox11.Tag = Principal.funcion.Descripcion_Tabla("CODIVA", "PRODUCTOS", "CODPRODUCTO", Campo_clave_tablas, Principal.EmpCodigo)
        TextBox11.Text = Principal.funcion.Descripcion_Tabla("NUMIVA", "IVA", "CODIVA", TextBox11.Tag, Principal.EmpCodigo)
        TxtMoneda4.Text = 1
        TxtMoneda4.Focus()

    End Sub
    ''' <summary>
    ''' Fills the price from the suggested-price row, rounded to that row's DECIMALES. Example:
    ''' 12.3456 with 2 gives 12.35. A zero or missing price becomes 0 only when ActualizaStock is 0;
    ''' otherwise a message is shown.
    ''' </summary>
    Private Sub cargarprecio(ByVal listaprecio As Long, ByVal codproducto As Long, Optional ByVal ActualizaStock As Byte = 1)
        dr = sentOrdenTrabajo.sugerirprecio(listaprecio, codproducto)

        If dr.HasRows Then
            dr.Read()
            If ClienteExento Then
                If Not (dr("PRECIO") = 0) Then
                    TxtMoneda1.Text = Math.Round(CDbl(dr("PRECIO")), CInt(dr("DECIMALES")))
                    TxtMoneda1.TextoSQL(TxtMoneda1.Text)
                Else
                    If ActualizaStock = 0 Then
                        TxtMoneda1.Text = 0
                        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
                    Else
                        Mensaje("Este Producto no posee precio")
                        TextBox6.Focus()
                        dr.Close()
                        Exit Sub
                    End If
                End If
            Else
                If Not (dr("PRECIOBRUTO") = 0) Then
                    TxtMoneda1.Text = Math.Round(CDbl(dr("PRECIOBRUTO")), CInt(dr("DECIMALES")))
                    TxtMoneda1.TextoSQL(TxtMoneda1.Text)
                Else
                    If ActualizaStock = 0 Then
                        TxtMoneda1.Text = 0
                        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
                    Else
                        Mensaje("Este Producto no posee precio")
                        TextBox6.Focus()
                        dr.Close()
                        Exit Sub
                    End If
                End If

            End If
            dr.Close()
        Else
            If ActualizaStock = 0 Then
                TxtMoneda1.Text = 0
                TxtMoneda1.TextoSQL(TxtMoneda1.Text)
                dr.Close()
                Exit Sub
            End If
            Mensaje("Este Producto no posee precio")
            dr.Close()
            AgregarNuevoDetalle()
        End If
    End Sub
#End Region



    Private Sub cmdReporte_Click(sender As Object, e As EventArgs) Handles cmdReporte.Click
        infOrdenTrabajoSolucion()
    End Sub

    ''' <summary>
    ''' Opens the order report for Val(Me.Tag) in a maximized viewer with the group tree hidden.
    ''' </summary>
    Private Sub infOrdenTrabajoSolucion()
        Ver = New VerInformes
        reporte = New Reportes.impOrdenTrabajoSolucion
        reporte.SetDataSource(informe.ImpOrdenTrabajoSolucion(Val(Me.Tag)))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()

    End Sub

    ''' <summary>
    ''' With Tag 0 the typed text is tried as a barcode. A match loads that product and locks
    ''' currency and VAT; otherwise the line stays free text with an editable price.
    ''' </summary>
    Private Sub TextBox6_Validated(sender As Object, e As EventArgs) Handles TextBox6.Validated
        If TextBox6.Tag = 0 Then
            TxtMoneda1.ReadOnly = False
            If Principal.funcion.Validar_Tabla("CODPRODUCTO", "PRODUCTOS", "CODIGOBARRA", TextBox6.Text.Trim, Principal.EmpCodigo) > 0 Then
                TextBox6.Tag = Principal.funcion.Validar_Tabla("CODPRODUCTO", "PRODUCTOS", "CODIGOBARRA", TextBox6.Text.Trim, Principal.EmpCodigo)
                CargarDetalleDeProductos(TextBox6)
                TextBox10.ReadOnly = True
                TextBox11.ReadOnly = True
            End If
            Exit Sub
        End If
        ' Overridden just below: the price is locked exactly when the product's ACTUALIZARSTOCK is
        ' above 0.
        TxtMoneda1.ReadOnly = True
        If Principal.funcion.Validar_Tabla("ACTUALIZARSTOCK", "PRODUCTOS", "CODPRODUCTO", TextBox6.Tag, Principal.EmpCodigo) > 0 Then
            TxtMoneda1.ReadOnly = True
        Else
            TxtMoneda1.ReadOnly = False
        End If
    End Sub

    Private Sub Fecha5_Validated(sender As Object, e As EventArgs) Handles Fecha5.Validated
        Mensaje(Fecha5.Mensaje)
    End Sub

    ''' <summary>
    ''' Same StringCadena filter as the other key handlers. Enter moves to TextBox6, and '*' opens
    ''' the product search and puts the result into this field.
    ''' </summary>
    Private Sub TxtProducto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtProducto.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TextBox6.Focus()
            End If
            If tecla = 42 Then
                Buscar_Tabla("PRODUCTOS P INNER JOIN PRODUCTOSUCURSAL PS ON P.CODPRODUCTO = PS.CODPRODUCTO ",
                         "P.DESPRODUCTO", "P.CODPRODUCTO", "P.CODIGOBARRA", "Buscar Productos", "P.PRODUCTOACTIVO = 1 AND PS.CODSUCURSAL = " & TextBox1.Tag & " AND ISNULL(PS.CANTIDAD,0) > 0 AND P.CODEMPRESA = ", "", "", "CODIGOORIGINAL", "Código Original", "CONVERT(VARCHAR, FECHAINGRESO, 103)", "Ingreso", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TxtProducto.Tag = Campo_clave_tablas
                    TxtProducto.Text = Campo_numero_tablas
                End If
                tecla = 0
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Nonempty text must be a product barcode. A match sets TextBox6.Tag and loads the product;
    ''' the field is emptied either way, ready for the next scan.
    ''' </summary>
    Private Sub TxtProducto_Validated(sender As Object, e As EventArgs) Handles TxtProducto.Validated
        If TxtProducto.Text <> "" Then
            If Principal.funcion.Validar_Tabla("isnull(CODPRODUCTO, 0)", "PRODUCTOS", "CODIGOBARRA", TxtProducto.Text.Trim, Principal.EmpCodigo) > 0 Then
                TextBox6.Tag = Principal.funcion.Validar_Tabla("CODPRODUCTO", "PRODUCTOS", "CODIGOBARRA", TxtProducto.Text.Trim, Principal.EmpCodigo)
                CargarDetalleDeProductos(TextBox6)
                TxtProducto.Text = ""
            Else
                Mensaje("Agregue un codigo de producto valido")
                TxtProducto.Text = ""
                TxtProducto.Focus()
            End If
        End If
    End Sub

    Private Sub TextBox6_TextChanged(sender As Object, e As EventArgs) Handles TextBox6.TextChanged

    End Sub

    Private Sub TxtProducto_TextChanged(sender As Object, e As EventArgs) Handles TxtProducto.TextChanged

    End Sub

    Private Sub TxtMoneda4_TextChanged(sender As Object, e As EventArgs) Handles TxtMoneda4.TextChanged

    End Sub

    ''' <summary>
    ''' Keeps this field in the arrow-key chain between Fecha5 and TextBox6.
    ''' </summary>
    Private Sub TxtProducto_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtProducto.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda2_TextChanged(sender As Object, e As EventArgs) Handles TxtMoneda2.TextChanged

    End Sub

    Private Sub TextBox15_TextChanged(sender As Object, e As EventArgs) Handles TextBox15.TextChanged

    End Sub

    Private Sub TxtMoneda1_TextChanged(sender As Object, e As EventArgs) Handles TxtMoneda1.TextChanged

    End Sub

    Private Sub TextBox11_TextChanged(sender As Object, e As EventArgs) Handles TextBox11.TextChanged

    End Sub

    Private Sub TextBox10_TextChanged(sender As Object, e As EventArgs) Handles TextBox10.TextChanged

    End Sub

    ''' <summary>
    ''' Checks the quantity only for lines with a product, against the branch stock in TextBox1.Tag.
    ''' It warns and refocuses but does not block leaving the field.
    ''' </summary>
    Private Sub TxtMoneda4_Validated(sender As Object, e As EventArgs) Handles TxtMoneda4.Validated
        If TextBox6.Tag > 0 Then
            Dim CantidadStock As Integer
            ' The '.' is swapped for ',' before the text becomes an Integer. Example: "5.00"
            ' becomes "5,00", read as 5 where the comma is the decimal separator, so a quantity of
            ' 6 is warned.
            CantidadStock = Principal.funcion.Descripcion_Tabla2("CANTIDAD", "PRODUCTOSUCURSAL", "CODSUCURSAL = " & TextBox1.Tag & " AND CODPRODUCTO", TextBox6.Tag).Replace(".", ",")
            If IsNumeric(TxtMoneda4.Text) AndAlso TxtMoneda4.Text > CantidadStock Then
                Mensaje("La cantidad supera el stock actual, favor verifique")
                TxtMoneda4.Focus()
            End If
        End If
    End Sub
End Class

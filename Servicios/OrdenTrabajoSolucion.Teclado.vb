' Handles keyboard navigation, lookup validation and the two detail grids of the work-order
' solution form. KeyPress handlers filter typed characters against StringCadena and act on Enter,
' while KeyDown handlers link the fields with the Up and Down arrows. Detail rows travel through
' the editor controls: the loaders copy each stored row into TextBox6, TextBox10, TextBox11,
' TxtMoneda1 and TxtMoneda4, and the MakeDataset methods read those same controls back into the
' in-memory tables. The MakeTable methods must run before any loader, and each MakeStyle method
' binds dgDetalle by table name after clearing the other's style. The class-level fields i and
' newRow1 are shared by both MakeDataset methods.
Imports System.Data
Imports System.Data.SqlClient
Partial Public Class OrdenTrabajoSolucion
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Accepts only characters found in StringCadena, so Enter and '*' act only if StringCadena
    ''' contains them too; anything else is rejected first. Setting KeyAscii to 0 changes only the
    ''' local copy, so a key is suppressed solely through e.Handled at the end.
    ''' </summary>
    Private Sub TextBox11_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox11.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtMoneda4.Focus()
            End If
            If KeyAscii = 42 Then
                ' The '*' key opens the IVA search; the SQL Server expression LTRIM(STR(...))
                ' shows the percentage as text with CANDECIMALESCANTIDAD decimals and no leading
                ' spaces, e.g. 21 with 2 decimals becomes 21.00.
                Buscar_Tabla("IVA", "DESIVA", "CODIVA", "LTRIM(STR(PORCENTAJEIVA, 9, " & CANDECIMALESCANTIDAD & "))", "Buscar IVA", "", "", "", "", "", "", "", "", "", "", "", "")
                ' A zero Campo_clave_tablas means nothing was picked and the box is left as it
                ' was; otherwise the key goes to Tag and Campo_numero_tablas to Text, and the
                ' Validated handler checks them when focus leaves.
                If Campo_clave_tablas <> 0 Then TextBox11.Tag = Campo_clave_tablas : TextBox11.Text = Campo_numero_tablas
                ' Zeroing here discards the '*' itself instead of typing it into the box.
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same character filter as TextBox11; Enter adds the edited detail line through AgregarDetalle
    ''' when cmdGrabar is enabled, otherwise it moves focus to cmdModificar. Enter itself is not
    ''' marked handled.
    ''' </summary>
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                If cmdGrabar.Enabled = True Then
                    AgregarDetalle()
                Else
                    cmdModificar.Focus()
                End If
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter-key chains for the header fields: Fecha3 to TextBox12 to TextBox4, TextBox13 to
    ''' TextBox3, and Fecha4 to TextBox14 to TextBox15 to TextBox5.
    ''' </summary>
    Private Sub Fecha3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha3.KeyPress
        If Asc(e.KeyChar) = 13 Then
            TextBox12.Focus()
        End If
    End Sub

    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        If Asc(e.KeyChar) = 13 Then
            TextBox4.Focus()
        End If
    End Sub

    Private Sub TextBox13_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox13.KeyPress
        If Asc(e.KeyChar) = 13 Then
            TextBox3.Focus()
        End If
    End Sub

    Private Sub Fecha4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha4.KeyPress
        If Asc(e.KeyChar) = 13 Then
            TextBox14.Focus()
        End If
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        If Asc(e.KeyChar) = 13 Then
            TextBox15.Focus()
        End If
    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        If Asc(e.KeyChar) = 13 Then
            TextBox5.Focus()
        End If
    End Sub

    ''' <summary>
    ''' No character filter applies here, so every typed key reaches the box.
    ''' </summary>
    Private Sub TxtMoneda4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            ' When cmdGrabar is disabled, Enter goes to cmdModificar instead of the price box.
            If cmdGrabar.Enabled = True Then
                If TextBox6.Tag > 0 Then
                    ' Both outcomes of the stock lookup send focus to TxtMoneda1, as does a
                    ' product Tag that is not greater than 0.
                    Dim Stock As Byte = funcion.Validar_Tabla("ACTUALIZARSTOCK", "PRODUCTOS", "CODPRODUCTO", TextBox6.Tag, EmpCodigo)
                    If Stock > 0 Then
                        TxtMoneda1.Focus()
                    Else
                        TxtMoneda1.Focus()
                    End If
                Else
                    TxtMoneda1.Focus()
                End If
            Else
                cmdModificar.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True

        End If
    End Sub

    ''' <summary>
    ''' Enter moves to TxtProducto; '*' shows Fecha5's own Mensaje text and, since it is not marked
    ''' handled, still reaches the control.
    ''' </summary>
    Private Sub Fecha5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TxtProducto.Focus()
        End If
        If KeyAscii = 42 Then Mensaje(Fecha5.Mensaje) : Exit Sub
    End Sub

    ''' <summary>
    ''' Marking Enter handled keeps the carriage return out of TextBox16 while focus moves to
    ''' Fecha5.
    ''' </summary>
    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Fecha5.Focus()
            e.Handled = True
        End If
    End Sub

    'KEY-DOWN

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' Arrow keys walk a fixed sequence of fields; going Down it runs TxtMoneda1, TextBox1,
        ' TextBox2, Fecha1, Fecha2, TextBox7, Fecha3, TextBox12, TextBox4, TextBox13, TextBox3,
        ' TextBox8, TextBox9, Fecha4, TextBox14, TextBox15, TextBox5, Fecha5 and TxtProducto, and
        ' Up reverses each step. Neighbouring handlers must agree, so inserting a field means
        ' editing the handlers on both sides of it.
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()
                ' Handled keeps the arrow from also being processed by the control that is losing
                ' focus.
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox12.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox13.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox13.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox8.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox9.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox8.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox15.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        ' The detail editor has its own sequence: TextBox6, TextBox10, TextBox11, TxtMoneda4 and
        ' TxtMoneda1, which then continues Down into TextBox1 at the top of the header sequence;
        ' Up from TextBox6 returns to TxtProducto.
        Select Case e.KeyCode
            Case Keys.Up
                TxtProducto.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox11.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox11_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox11.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox12.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox12_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox12.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox13_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox13.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox14.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox14_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox14.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox15.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox15_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox15.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox14.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TxtMoneda4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox11.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TxtProducto.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' TextBox16 sits outside the sequence: Up goes to TxtMoneda1 and Down to Fecha5, but no other
    ''' handler moves focus to it.
    ''' </summary>
    Private Sub TextBox16_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox16.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha5.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        ' A new Label is passed and discarded, so no control on the form receives the looked-up
        ' description; only the returned message is shown.
        Dim msg As String = funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox10, New Label, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo)
        Mensaje(msg)
        ' DecimalMoneda is skipped when the currency box is empty.
        If TextBox10.Text <> "" Then DecimalMoneda()

    End Sub

    Private Sub TextBox11_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.Validated
        ' Same check for the IVA code, using PORCENTAJEIVA as the field shown for the code.
        Dim msg As String = funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox11, New Label, "CODIVA", "IVA", "DESIVA", "PORCENTAJEIVA", EmpCodigo)
        Mensaje(msg)
    End Sub

    'Detalle de la Orden de Trabajo 
    Private Sub CargarDetalleProblema()
        ' Rebuilds the problem list for the order whose key is in Me.Tag; Val turns a missing or
        ' non-numeric Tag into 0. Each stored description passes through TextBox6, because
        ' MakeDatasetDetalleProblema reads that box rather than taking a parameter.
        Dim dts As New DataTable
        dts = sentOrdenTrabajo.DsRecorrerDetalle(Val(Me.Tag))
        ' AgregarNuevoDetalle runs before the loop, after every copied row and once more in
        ' Finally, so it brackets each use of the editor controls.
        AgregarNuevoDetalle()
        ' Clearing requires dtDetalleProblema to exist, so MakeTableDetalleProblema must have run
        ' first.
        dtDetalleProblema.Rows.Clear()
        Try
            Dim i As Integer
            For i = 0 To dts.Rows.Count - 1
                ' A DBNull description cannot be converted to String; the exception ends the loop
                ' and is shown in a message box, and the rows already added remain.
                TextBox6.Text = dts.Rows(i)("DESCRIPCION")
                MakeDatasetDetalleProblema()
                AgregarNuevoDetalle()
            Next i
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dts.Dispose()
            ' Runs on success and on error alike.
            AgregarNuevoDetalle()
        End Try
    End Sub

    Private Sub MakeTableDetalleProblema()
        ' The name dtDetalle must equal the MappingName in MakeStyleDetalleProblema, or the grid
        ' does not apply that style. Calling this again replaces the table and discards all rows.
        dtDetalleProblema = New DataTable("dtDetalle")
        dtDetalleProblema.Clear()

        Dim LIN As New DataColumn("LIN", GetType(Int64))
        Dim DESCRIPCION As New DataColumn("DESCRIPCION", GetType(String))

        dtDetalleProblema.Columns.Add(LIN)
        dtDetalleProblema.Columns.Add(DESCRIPCION)

    End Sub

    Private Sub MakeDatasetDetalleProblema()

        ' LIN is one-based and matches the new row's position: with 3 rows present it becomes 4,
        ' and the row is reached at index 3. Clearing the table restarts the numbering at 1.
        i = dtDetalleProblema.Rows.Count + 1
        newRow1 = dtDetalleProblema.NewRow()
        newRow1.Item("LIN") = i
        dtDetalleProblema.Rows.Add(newRow1)

        ' Reads TextBox6, so callers must load the description into that box first.
        dtDetalleProblema.Rows(i - 1)("DESCRIPCION") = TextBox6.Text

    End Sub

    Private Sub MakeStyleDetalleProblema()

        ' Only the columns added below are displayed; with sorting off, rows stay in LIN order.
        Dim StyleArt As New DataGridTableStyle
        StyleArt.MappingName = "dtDetalle"
        StyleArt.AlternatingBackColor = Color.LightGray
        StyleArt.AllowSorting = False
        StyleArt.ReadOnly = True
        Dim ColumnLin As New DataGridTextBoxColumn
        With ColumnLin
            .MappingName = "LIN"
            .HeaderText = "Nº"
            .Width = 40
        End With
        StyleArt.GridColumnStyles.Add(ColumnLin)
        Dim ColumDes As New DataGridTextMultiColumn

        With ColumDes
            .MappingName = "DESCRIPCION"
            .HeaderText = "Descripción"
            ' The description column takes the form width less 200 pixels: a 900-pixel form gives
            ' 700. The width is computed once here and does not follow later resizing.
            .Width = CInt(Me.Width) - 200
        End With
        StyleArt.GridColumnStyles.Add(ColumDes)

        With StyleArt
            .SelectionBackColor = Color.PaleGreen
            .PreferredRowHeight = 40
        End With

        dgDetalle.ReadOnly = True
        ' Clearing first leaves only this style attached; MakeStyleDetalleSolucion also clears, so
        ' whichever runs last decides the grid layout.
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(StyleArt)
    End Sub

    'Detalle de la solucion de la orden
    Private Sub CargarDetalleSolucion()
        ' Rebuilds the solution lines for the order in Me.Tag, loading every field of a stored row
        ' into the editor controls so MakeDatasetDetalleSolucion can copy them back.
        Dim dts As New DataTable
        dts = sentOrdenTrabajo.DsRecorrerSolucion(Val(Me.Tag))
        AgregarNuevoDetalle()
        dtDetalleSolucion.Rows.Clear()
        Try
            Dim i As Integer
            For i = 0 To dts.Rows.Count - 1
                TextBox6.Tag = dts.Rows(i)("CODPRODUCTO")
                TextBox6.Text = dts.Rows(i)("DESCRIPCION")
                TextBox10.Tag = dts.Rows(i)("CODMONEDA")
                TextBox10.Text = dts.Rows(i)("MONEDA")
                ' The percentage is rounded to CANDECIMALESCANTIDAD places with Math.Round's
                ' default round-half-to-even rule: at 0 places, 10.5 becomes 10 and 11.5 becomes
                ' 12.
                TextBox11.Text = Math.Round(CDec(dts.Rows(i)("PORCENTAJEIVA")), CInt(CANDECIMALESCANTIDAD))
                ' PRECIO and CANTIDAD must be non-null numbers; a DBNull raises an
                ' InvalidCastException that ends the loop through the Catch block.
                Dim Valor As Decimal = dts.Rows(i)("PRECIO")
                Dim Cantidad As Decimal = dts.Rows(i)("CANTIDAD")
                ' DecimalMoneda runs after TextBox10 holds this row's currency and before the
                ' amounts are written; keep that order when changing the loop.
                DecimalMoneda()
                TxtMoneda1.TextoSQL(Valor)
                TxtMoneda4.TextoSQL(Cantidad)
                ' If estadoDetalle is 2 at this point, the row overwrites index linea instead of
                ' being appended.
                MakeDatasetDetalleSolucion()
                AgregarNuevoDetalle()
            Next i
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dts.Dispose()
            AgregarNuevoDetalle()
        End Try
    End Sub

    Private Sub MakeTableDetalleSolucion()
        ' The amount columns are strings; maketotales converts them with CDec, so they must stay
        ' parseable in the current culture. CODMONEDA and CODIVA are Int32, so the Tags copied
        ' into them must convert to integers. The name dtSolucion must match
        ' MakeStyleDetalleSolucion.
        dtDetalleSolucion = New DataTable("dtSolucion")
        dtDetalleSolucion.Clear()
        Dim LIN As New DataColumn("LIN", GetType(Int64))
        Dim CODPRODUCTO As New DataColumn("CODPRODUCTO", GetType(String))
        Dim DESCRIPCION As New DataColumn("DESCRIPCION", GetType(String))
        Dim CODMONEDA As New DataColumn("CODMONEDA", GetType(Int32))
        Dim MONEDA As New DataColumn("MONEDA", GetType(String))
        Dim CODIVA As New DataColumn("CODIVA", GetType(Int32))
        Dim PORCENTAJEIVA As New DataColumn("PORCENTAJEIVA", GetType(String))
        Dim CANTIDAD As New DataColumn("CANTIDAD", GetType(String))
        Dim PRECIO As New DataColumn("PRECIO", GetType(String))

        dtDetalleSolucion.Columns.Add(LIN)
        dtDetalleSolucion.Columns.Add(CODPRODUCTO)
        dtDetalleSolucion.Columns.Add(DESCRIPCION)
        dtDetalleSolucion.Columns.Add(CODMONEDA)
        dtDetalleSolucion.Columns.Add(MONEDA)
        dtDetalleSolucion.Columns.Add(CODIVA)
        dtDetalleSolucion.Columns.Add(PORCENTAJEIVA)
        dtDetalleSolucion.Columns.Add(CANTIDAD)
        dtDetalleSolucion.Columns.Add(PRECIO)
    End Sub

    Private Sub MakeDatasetDetalleSolucion()
        ' estadoDetalle 2 marks an edit of the existing row at index linea; both values are reset
        ' to 0 afterwards, so the next call appends. Any other value appends a new row.
        If estadoDetalle = 2 Then
            dtDetalleSolucion.Rows(linea)("CODPRODUCTO") = TextBox6.Tag
            dtDetalleSolucion.Rows(linea)("DESCRIPCION") = TextBox6.Text
            dtDetalleSolucion.Rows(linea)("CODMONEDA") = TextBox10.Tag
            dtDetalleSolucion.Rows(linea)("MONEDA") = TextBox10.Text
            dtDetalleSolucion.Rows(linea)("CODIVA") = TextBox11.Tag
            ' Blank boxes store 0 instead of empty text, so the CDec conversion in maketotales
            ' does not fail on empty text.
            dtDetalleSolucion.Rows(linea)("PORCENTAJEIVA") = IIf(TextBox11.Text.Trim = "", 0, TextBox11.Text.Trim)
            dtDetalleSolucion.Rows(linea)("PRECIO") = IIf(TxtMoneda1.Text.Trim = "", 0, TxtMoneda1.Text.Trim)
            dtDetalleSolucion.Rows(linea)("CANTIDAD") = IIf(TxtMoneda4.Text.Trim = "", 0, TxtMoneda4.Text.Trim)
            linea = 0
            estadoDetalle = 0
        Else
            ' Same one-based LIN scheme as the problem table; an edited row keeps its existing
            ' LIN.
            i = dtDetalleSolucion.Rows.Count + 1
            newRow1 = dtDetalleSolucion.NewRow()
            newRow1.Item("LIN") = i
            dtDetalleSolucion.Rows.Add(newRow1)

            dtDetalleSolucion.Rows(i - 1)("CODPRODUCTO") = TextBox6.Tag
            dtDetalleSolucion.Rows(i - 1)("DESCRIPCION") = TextBox6.Text
            dtDetalleSolucion.Rows(i - 1)("CODMONEDA") = TextBox10.Tag
            dtDetalleSolucion.Rows(i - 1)("MONEDA") = TextBox10.Text
            dtDetalleSolucion.Rows(i - 1)("CODIVA") = TextBox11.Tag
            dtDetalleSolucion.Rows(i - 1)("PORCENTAJEIVA") = IIf(TextBox11.Text.Trim = "", 0, TextBox11.Text.Trim)
            dtDetalleSolucion.Rows(i - 1)("PRECIO") = IIf(TxtMoneda1.Text.Trim = "", 0, TxtMoneda1.Text.Trim)
            dtDetalleSolucion.Rows(i - 1)("CANTIDAD") = IIf(TxtMoneda4.Text.Trim = "", 0, TxtMoneda4.Text.Trim)
        End If
        ' Totals are recomputed after every insert or edit.
        maketotales()
    End Sub

    ''' <summary>
    ''' Sums PRECIO times CANTIDAD over all rows: lines of 10.50 x 2 and 3 x 4 give 21 + 12 = 33.
    ''' IVA is not applied, so both total boxes get the same figure, and an empty table gives 0.
    ''' </summary>
    Private Sub maketotales()
        Dim pf1 As Decimal = 0
        Dim pf2 As Decimal = 0
        Dim pft As Decimal = 0

        For iz As Integer = 1 To dtDetalleSolucion.Rows.Count
            pf1 = CDec(dtDetalleSolucion.Rows(iz - 1)("PRECIO"))
            pf2 = CDec(dtDetalleSolucion.Rows(iz - 1)("CANTIDAD"))
            pft = pft + (pf1 * pf2)
        Next iz

        ' pft is turned into text in the current culture before TextoSQL receives that text.
        TxtMoneda3.Text = pft
        TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        TxtMoneda2.Text = pft
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)
    End Sub

    Private Sub MakeStyleDetalleSolucion()

        ' Builds the grid style for dtSolucion; the product, currency and IVA codes stay in the
        ' table but are not displayed.
        Dim StyleArt As New DataGridTableStyle
        StyleArt.MappingName = "dtSolucion"
        StyleArt.AlternatingBackColor = Color.LightGray
        StyleArt.AllowSorting = False
        StyleArt.ReadOnly = True
        Dim ColumnLin As New DataGridTextBoxColumn
        With ColumnLin
            .MappingName = "LIN"
            .HeaderText = "Nº"
            .Width = 40
        End With
        StyleArt.GridColumnStyles.Add(ColumnLin)
        Dim ColumDes As New DataGridTextMultiColumn
        With ColumDes
            .MappingName = "DESCRIPCION"
            .HeaderText = "Descripción"
            ' The description column gets the form width minus 200 and the four 80-pixel columns:
            ' a 1000-pixel form gives 1000 - 520 = 480. Adding or widening a column means
            ' adjusting this sum.
            .Width = CInt(Me.Width) - 200 - 80 - 80 - 80 - 80
        End With
        StyleArt.GridColumnStyles.Add(ColumDes)

        Dim ColumnMon As New DataGridTextBoxColumn
        With ColumnMon
            .MappingName = "MONEDA"
            .HeaderText = "Moneda"
            .Width = 80
        End With
        StyleArt.GridColumnStyles.Add(ColumnMon)

        Dim ColumnIva As New DataGridTextBoxColumn
        With ColumnIva
            .MappingName = "PORCENTAJEIVA"
            .HeaderText = "IVA"
            .Width = 80
        End With
        StyleArt.GridColumnStyles.Add(ColumnIva)

        Dim ColumnCantidad As New DataGridTextBoxColumn
        With ColumnCantidad
            .MappingName = "CANTIDAD"
            .HeaderText = "Cantidad"
            .Width = 80
        End With
        StyleArt.GridColumnStyles.Add(ColumnCantidad)

        Dim ColumnPrecio As New DataGridTextBoxColumn
        With ColumnPrecio
            .MappingName = "PRECIO"
            .HeaderText = "Precio"
            .Width = 80
        End With
        StyleArt.GridColumnStyles.Add(ColumnPrecio)

        With StyleArt
            .SelectionBackColor = Color.PaleGreen
            .PreferredRowHeight = 40
        End With

        ' As with the problem style, existing styles are cleared, so dgDetalle uses the layout of
        ' whichever table was styled last.
        dgDetalle.ReadOnly = True
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(StyleArt)
    End Sub

End Class

' Loads one work order into the solution form's controls, prints its voucher, and steers keyboard
' entry from field to field. The order code comes from dtCodigo's current row into Me.Tag. The
' header row returned by sentOrdenTrabajo is then bound control by control, so each control picks
' up its value, and LimpiarDatabinds runs again afterwards. Codes go into each control's Tag and
' the visible numbers or descriptions into Text. Later steps, such as the printer lookup, printing
' and product loading, read those Tags, so the header has to be loaded before them. The KeyPress
' handlers drop characters not found in StringCadena and move focus on Enter, while '*' shows a
' field message or opens a search.
Partial Public Class OrdenTrabajoSolucion
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Fills the form from the work order selected in dtCodigo. Bindings are added one at a time,
    ''' and each control takes its value from the current row of dtDescripcion as it is bound.
    ''' Because of that, values bound earlier (TextBox1.Tag, TextBox2.Tag, TextBox4.Text) can be
    ''' read a few lines later for the printer and exemption lookups.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        ' Me.Tag receives CODOT from dtCodigo's current row, and everything below is keyed on
        ' Val(Me.Tag).
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtCodigo, "CODOT"))

        ' Empties the previous rows before the variable is pointed at the freshly queried table.
        dtDescripcion.Rows.Clear()

        dtDescripcion = sentOrdenTrabajo.DsRecorrerDescripcion(Val(Me.Tag))
        ' Val of an empty or non-numeric Tag is 0, so with no order selected nothing is bound and
        ' only the closing LimpiarDatabinds runs.
        If Val(Me.Tag) <> 0 Then
            TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "CODSUCURSAL"))
            TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "NUMSUCURSAL"))
            Label13.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "DESSUCURSAL"))

            TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "CODCOMPROBANTE"))
            TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "NUMCOMPROBANTE"))
            Label2.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "TIPOCOMPROBANTE"))

            ' Printer for this branch and voucher type on this machine. The filter string ends
            ' with the IP column name, and IpMaquina is passed as its value. It reads TextBox1.Tag
            ' and TextBox2.Tag, so it must stay after those two bindings. An empty result is dealt
            ' with later, in ImprimirComprobante.
            nomImpresora = funcion.Descripcion_Tabla("IMPRESORA", "DETPC", "CODSUCURSAL = " & TextBox1.Tag & " AND CODCOMPROBANTE = " & TextBox2.Tag & " AND IP", IpMaquina, EmpCodigo)

            Label16.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "NUMERO"))
            Me.Fecha1.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "FECHAMOVIMIENTO"))
            Me.Fecha2.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "FECHAPROCESO"))

            Me.Fecha3.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "FECHARECEPCION"))
            Me.Fecha4.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "FECHAPROMETIDO"))
            Me.Fecha5.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "FECHASOLUCION"))

            TextBox12.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "HORARECEPCION"))
            TextBox14.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "HORAPROMETIDO"))

            TextBox7.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "CODTECNICO"))
            TextBox7.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "NUMTECNICO"))
            Label15.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "DESTECNICO"))

            TextBox4.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "CODCLIENTE"))
            TextBox4.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "NUMCLIENTE"))
            Label18.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "DESCLIENTE"))
            ' Exemption flag of the customer whose number was just bound into TextBox4.Text. Val
            ' turns an empty or non-numeric result into 0.
            ClienteExento = Val(funcion.Descripcion_Tabla("CLIENTEEXENTO", "CLIENTES", "NUMCLIENTE", TextBox4.Text.Trim, EmpCodigo))

            TextBox13.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "CODPRODUCTO"))
            TextBox13.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "CODIGOBARRA"))
            Label26.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "DESPRODUCTO"))

            TextBox3.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "MARCA"))
            TextBox8.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "MODELO"))
            TextBox9.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "ESN"))
            CheckBox1.DataBindings.Add(New System.Windows.Forms.Binding("Checked", dtDescripcion, "GARANTIA"))
            TextBox15.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "CODTECNICOASIGNADO"))
            TextBox15.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "NUMTECNICOASIGNADO"))
            Label30.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "DESTECNICOASIGNADO"))

            TextBox5.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "OBSERVACION"))
            TextBox16.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "INFORMECLIENTE"))
            LblComprobantesEnlazados.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "COMPROBANTESASOCIADOS"))

            ' Each prefix gets one status date appended, and the five are joined into a single
            ' summary line for Label11.
            Dim Cadena1 As String = "Presupuestado: "
            Dim Cadena2 As String = "Autorizado: "
            Dim Cadena3 As String = "Finalizado: "
            Dim Cadena4 As String = "Cerrado: "
            Dim Cadena5 As String = "Rechazado: "

            ' Label11.Tag serves as a scratch slot. Binding it to a column loads that column's
            ' value for the current row, the value is appended, and clearing the binding frees the
            ' Tag for the next column.
            Label11.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "FECHASOLUCION"))
            Cadena1 = Cadena1 & Label11.Tag
            Label11.DataBindings.Clear()
            Label11.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "FECHAAUTORIZACION"))
            Cadena2 = Cadena2 & Label11.Tag
            Label11.DataBindings.Clear()
            Label11.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "FECHAFIN"))
            Cadena3 = Cadena3 & Label11.Tag
            Label11.DataBindings.Clear()
            Label11.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "FECHACIERRE"))
            Cadena4 = Cadena4 & Label11.Tag
            Label11.DataBindings.Clear()
            Label11.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "FECHARECHAZADO"))
            Cadena5 = Cadena5 & Label11.Tag
            Label11.DataBindings.Clear()
            ' Result looks like "Presupuestado: <date>      -----      Autorizado: <date>",
            ' continuing the same way through all five entries.
            Label11.Text = Cadena1 & "      -----      " & Cadena2 & "      -----      " & Cadena3 & "      -----      " & Cadena4 & "      -----      " & Cadena5

            ' actualizaDetalle decides whether the problem and solution detail is reloaded. When
            ' it is false, the header is refreshed and the detail already on screen stays.
            If actualizaDetalle Then
                CargarDetalleProblema()
                ' TxtMoneda2 is blanked between the two loads only on this path;
                ' AsignarDataBindsBuscar leaves it alone.
                TxtMoneda2.Text = ""
                CargarDetalleSolucion()
                MostrarDatagrid(0)
            End If
            ' Limpio los databinds
        End If
        ' Runs on both paths, after every bound value has been read.
        LimpiarDatabinds()
    End Sub

    ''' <summary>
    ''' Same load as AsignarDataBinds, with three differences: it keeps the current Me.Tag instead
    ''' of binding it to dtCodigo, it always reloads the problem and solution detail, and it never
    ''' clears TxtMoneda2. Any change to the field list has to be made in both methods.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()
        LimpiarDatabinds()

        dtDescripcion.Rows.Clear()

        ' Me.Tag must already hold the order code when this is called, because it is not bound
        ' here.
        dtDescripcion = sentOrdenTrabajo.DsRecorrerDescripcion(Val(Me.Tag))
        If Val(Me.Tag) <> 0 Then
            TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "CODSUCURSAL"))
            TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "NUMSUCURSAL"))
            Label13.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "DESSUCURSAL"))

            TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "CODCOMPROBANTE"))
            TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "NUMCOMPROBANTE"))
            Label2.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "TIPOCOMPROBANTE"))

            ' Same printer lookup as in AsignarDataBinds, and it likewise depends on the two Tags
            ' bound just above.
            nomImpresora = funcion.Descripcion_Tabla("IMPRESORA", "DETPC", "CODSUCURSAL = " & TextBox1.Tag & " AND CODCOMPROBANTE = " & TextBox2.Tag & " AND IP", IpMaquina, EmpCodigo)
            Label16.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "NUMERO"))
            Me.Fecha1.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "FECHAMOVIMIENTO"))
            Me.Fecha2.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "FECHAPROCESO"))

            Me.Fecha3.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "FECHARECEPCION"))
            Me.Fecha4.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "FECHAPROMETIDO"))
            Me.Fecha5.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "FECHASOLUCION"))

            TextBox12.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "HORARECEPCION"))
            TextBox14.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "HORAPROMETIDO"))

            TextBox7.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "CODTECNICO"))
            TextBox7.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "NUMTECNICO"))
            Label15.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "DESTECNICO"))

            TextBox4.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "CODCLIENTE"))
            TextBox4.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "NUMCLIENTE"))
            Label18.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "DESCLIENTE"))
            ClienteExento = Val(funcion.Descripcion_Tabla("CLIENTEEXENTO", "CLIENTES", "NUMCLIENTE", TextBox4.Text.Trim, EmpCodigo))

            TextBox13.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "CODPRODUCTO"))
            TextBox13.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "CODIGOBARRA"))
            Label26.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "DESPRODUCTO"))

            TextBox3.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "MARCA"))
            TextBox8.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "MODELO"))
            TextBox9.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "ESN"))
            CheckBox1.DataBindings.Add(New System.Windows.Forms.Binding("Checked", dtDescripcion, "GARANTIA"))
            TextBox15.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "CODTECNICOASIGNADO"))
            TextBox15.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "NUMTECNICOASIGNADO"))
            Label30.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "DESTECNICOASIGNADO"))

            TextBox5.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "OBSERVACION"))
            TextBox16.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "INFORMECLIENTE"))
            LblComprobantesEnlazados.DataBindings.Add(New System.Windows.Forms.Binding("Text", dtDescripcion, "COMPROBANTESASOCIADOS"))

            Dim Cadena1 As String = "Presupuestado: "
            Dim Cadena2 As String = "Autorizado: "
            Dim Cadena3 As String = "Finalizado: "
            Dim Cadena4 As String = "Cerrado: "
            Dim Cadena5 As String = "Rechazado: "

            Label11.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "FECHASOLUCION"))
            Cadena1 = Cadena1 & Label11.Tag
            Label11.DataBindings.Clear()
            Label11.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "FECHAAUTORIZACION"))
            Cadena2 = Cadena2 & Label11.Tag
            Label11.DataBindings.Clear()
            Label11.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "FECHAFIN"))
            Cadena3 = Cadena3 & Label11.Tag
            Label11.DataBindings.Clear()
            Label11.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "FECHACIERRE"))
            Cadena4 = Cadena4 & Label11.Tag
            Label11.DataBindings.Clear()
            Label11.DataBindings.Add(New System.Windows.Forms.Binding("Tag", dtDescripcion, "FECHARECHAZADO"))
            Cadena5 = Cadena5 & Label11.Tag
            Label11.DataBindings.Clear()
            Label11.Text = Cadena1 & "      -----      " & Cadena2 & "      -----      " & Cadena3 & "      -----      " & Cadena4 & "      -----      " & Cadena5

            ' The detail is reloaded unconditionally here, whatever actualizaDetalle holds.
            CargarDetalleProblema()
            CargarDetalleSolucion()
            MostrarDatagrid(0)
        End If
        LimpiarDatabinds()
    End Sub

    ''' <summary>
    ''' Asks for confirmation through frmMensaje, makes sure a printer name is known, and sends the
    ''' order report straight to that printer. The report data is fetched by Me.Tag, so an order
    ''' must be loaded first.
    ''' </summary>
    Private Sub ImprimirComprobante()
        Dim msg As New frmMensaje
        msg.lblMensaje.Text = "Desea imprimir este Comprobante"
        msg.ShowDialog()
        If msg.DialogResult = DialogResult.Yes Then
            ' Each OK repeats the same DETPC query. The loop therefore ends only when that query
            ' returns a name, for example once a printer is configured for this IP, or when the
            ' user cancels.
            While nomImpresora = ""
                Mensaje("No ha seleccionado una impresora")
                If MsgBox("Ingrese un nombre de impresora... Seleccione OK para imprimir", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "Impresión de Comprobante") = vbOK Then
                    nomImpresora = funcion.Descripcion_Tabla("IMPRESORA", "DETPC", "CODSUCURSAL = " & TextBox1.Tag & " AND CODCOMPROBANTE = " & TextBox2.Tag & " AND IP", IpMaquina, EmpCodigo)
                Else
                    Exit While
                End If
            End While

            ' The name can still be empty here only if the user chose Cancel in the loop above.
            If nomImpresora = "" Then
                Mensaje("Comprobante no impreso")
            Else
                Mensaje("Imprimiendo Comprobante")
                Ver = New VerInformes
                reporte = New Reportes.impOrdenTrabajoSolucion

                reporte.SetDataSource(informe.ImpOrdenTrabajoSolucion(Val(Me.Tag)))
                reporte.PrintOptions.PrinterName = nomImpresora
                ' One copy, uncollated, with start and end page both 0, which Crystal Reports
                ' treats as all pages.
                reporte.PrintToPrinter(1, False, 0, 0)
            End If
        Else
            Mensaje("Comprobante no impreso")
        End If
        ' Reached on every path, including when printing is declined.
        msg.Dispose()
    End Sub

    ''' <summary>
    ''' Keys not found in StringCadena are swallowed by setting Handled. Enter (13) must itself be
    ''' in StringCadena to reach the focus move. Struc is not zeroed after the move, so the Enter
    ''' still reaches TextBox1.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        Dim Struc As Short
        Struc = Asc(e.KeyChar)
        ' InStr returns 0 when the character is absent. For example, if StringCadena holds only
        ' digits and Chr(13), typing "a" yields 0 and the key is dropped.
        If InStr(StringCadena, Chr(Struc)) = 0 Then
            Struc = 0
        Else
            If Struc = 13 Then
                TextBox2.Focus()
            End If
        End If
        If Struc = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter as TextBox1; Enter moves to Fecha1 and is not swallowed.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim Struc As Short
        Struc = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Struc)) = 0 Then
            Struc = 0
        Else
            If Struc = 13 Then
                Me.Fecha1.Focus()
            End If
        End If
        If Struc = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' No character filter here. Enter goes to Fecha2 and '*' (42) shows Fecha1.Mensaje, and both
    ''' keys still reach the control because Handled is never set.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim Struc As Short
        Struc = Asc(e.KeyChar)
        If Struc = 13 Then
            Me.Fecha2.Focus()
        End If
        If Struc = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Works like Fecha1; Enter moves on to TextBox7.
    ''' </summary>
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim Struc As Short
        Struc = Asc(e.KeyChar)
        If Struc = 13 Then
            TextBox7.Focus()
        End If
        If Struc = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to Fecha3, and setting Struc to 0 also swallows that Enter, so TextBox7 never
    ''' receives it.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress

        Dim Struc As Short
        Struc = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Struc)) = 0 Then
            Struc = 0
        Else
            If Struc = 13 Then
                Fecha3.Focus()
                Struc = 0
            End If
        End If
        If Struc = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter moves to TextBox13 and, as in TextBox1, is passed on to the box.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim Struc As Short
        Struc = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Struc)) = 0 Then
            Struc = 0
        Else
            If Struc = 13 Then
                TextBox13.Focus()
            End If
        End If
        If Struc = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' TextBox3, TextBox8 and TextBox9 form an Enter chain ending at Fecha4, and each one swallows
    ''' the Enter after moving focus.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress

        Dim Struc As Short
        Struc = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Struc)) = 0 Then
            Struc = 0
        Else
            If Struc = 13 Then
                TextBox8.Focus()
                Struc = 0
            End If
        End If
        If Struc = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress

        Dim Struc As Short
        Struc = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Struc)) = 0 Then
            Struc = 0
        Else
            If Struc = 13 Then
                TextBox9.Focus()
                Struc = 0
            End If
        End If
        If Struc = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress

        Dim Struc As Short
        Struc = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Struc)) = 0 Then
            Struc = 0
        Else
            If Struc = 13 Then
                Fecha4.Focus()
                Struc = 0
            End If
        End If
        If Struc = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter jumps from TextBox5 to Fecha5 and is swallowed.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress

        Dim Struc As Short
        Struc = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Struc)) = 0 Then
            Struc = 0
        Else
            If Struc = 13 Then
                Fecha5.Focus()
                Struc = 0
            End If
        End If
        If Struc = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter on an empty TextBox6 leaves line entry and goes to cmdGrabar, or to cmdModificar when
    ''' cmdGrabar is disabled. With text present it continues to TextBox10. Here the Enter is
    ''' swallowed by setting Handled directly rather than by zeroing Struc.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress

        Dim Struc As Short
        Struc = Asc(e.KeyChar)

        If InStr(StringCadena, Chr(Struc)) = 0 Then
            Struc = 0
        Else
            If Struc = 13 Then
                If TextBox6.Text = "" Then
                    If cmdGrabar.Enabled Then
                        cmdGrabar.Focus()
                    Else
                        cmdModificar.Focus()
                    End If
                Else
                    TextBox10.Focus()
                End If
                e.Handled = True
            End If
        End If
        If Struc = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Loads customer and product data for the given product box and fills the line-entry fields.
    ''' It does nothing while producto.Tag is Nothing.
    ''' </summary>
    Public Sub CargarDetalleDeProductos(ByVal producto As System.Windows.Forms.TextBox)
        If Not producto.Tag = Nothing Then
            Dim tb As New SentOrdenTrabajo.OrdenTrabajo.Tablas()
            ' The product is producto.Tag and the customer comes from TextBox4.Tag.
            tb = sentOrdenTrabajo.ConsultaProducto(TextBox4.Tag, producto.Tag)

            '=============
            'cliente
            '=============
            tipocliente = tb.Cliente.Rows(0)("CODTIPOCLIENTE")
            ' Rows(0) is read directly, so both the customer and product tables must hold at least
            ' one row; an empty table throws IndexOutOfRangeException.
            listaprecio = tb.Cliente.Rows(0)("CODLISTA")


            '=============
            'Producto
            '=============
            CODFAMILIA = tb.Producto.Rows(0)("CODFAMILIA")
            DESFAMILIA = tb.Producto.Rows(0)("DESFAMILIA")
            ' Read before pricing because it is passed to cargarprecio and also decides whether
            ' TxtMoneda1 can be edited.
            Dim actualizarStock As Byte = tb.Producto.Rows(0)("ACTUALIZARSTOCK")
            TextBox6.Text = tb.Producto.Rows(0)("DESPRODUCTO")

            '=============
            'Precio
            '=============

            If Not DESFAMILIA = "INTERNOS" Then
                ' Products in the INTERNOS family skip price loading entirely.
                cargarprecio(listaprecio, producto.Tag, actualizarStock)
            End If
            ' Example: actualizarStock 1 makes TxtMoneda1 read-only, while 0 leaves it editable.
            If actualizarStock > 0 Then
                TxtMoneda1.ReadOnly = True
            Else
                TxtMoneda1.ReadOnly = False
            End If


            '=============
            'Moneda
            '=============
            TextBox10.Tag = tb.Producto.Rows(0)("CODMONEDA")
            ' Code in Tag and visible number in Text, the same split the header fields use.
            TextBox10.Text = tb.Producto.Rows(0)("NUMMONEDA")


            '=============
            'Iva
            '=============
            TextBox11.Tag = tb.Producto.Rows(0)("CODIVA")
            TextBox11.Text = tb.Producto.Rows(0)("NUMIVA")
            TxtMoneda4.TextoSQL(1)
            ' Focus ends on TxtMoneda4, the next field to fill once a product is chosen.
            TxtMoneda4.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter goes to TxtMoneda4 and '*' opens the currency search. Both keys must be present in
    ''' StringCadena to get past the filter.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim Struc As Short
        Struc = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(Struc)) = 0 Then
            Struc = 0
        Else
            If Struc = 13 Then
                TxtMoneda4.Focus()
            End If
            If Struc = 42 Then
                MdBuscador.Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", "")
                ' A key of 0 means nothing was picked, so the current currency stays.
                If Not MdBuscador.Campo_clave_tablas = 0 Then
                    TextBox10.Tag = MdBuscador.Campo_clave_tablas
                    TextBox10.Text = MdBuscador.Campo_numero_tablas
                End If
                ' Zeroing Struc swallows the '*' so it is not typed into the box.
                Struc = 0
            End If
        End If
        If Struc = 0 Then
            e.Handled = True
        End If
    End Sub
End Class

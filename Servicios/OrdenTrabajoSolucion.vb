' Windows form that shows work orders one at a time and lets the user record or remove the
' proposed solution lines for the order on screen. On load it builds its tables and captions,
' restores window state and gradient colours from ElriVo.xml, loads the list of order codes and
' fetches exchange rates for the movement date. On closing it writes the window state and colours
' back to the same file. Me.Tag holds the code of the order on screen, with zero meaning none, and
' the Grabar button caption doubles as the edit-mode flag that Modificar sets and Grabar checks.
' The CargarDatos flag makes VerificarDatos refetch the code list only after a save, cancel or
' delete, before the next navigation rebinds the controls.
Imports System.Xml
Imports System.IO
Imports System.Data.SqlClient
Imports System.Reflection

Partial Public Class OrdenTrabajoSolucion
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A change in either colour picker repaints at once, because OnPaintBackground reads both
    ''' pickers' colours directly rather than Color1 and Color2.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Redibuja el fondo del formulario
        Me.Refresh()
        ' Color1 and Color2 only change here, and _Closing writes whatever they hold back to
        ' ElriVo.xml.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of the default background fill.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' Definimos un objeto LinearGradientBrush del tamaño de la ventana del formulario
        Dim Pincel As System.Drawing.Brush
        ' Pincel stays Nothing if the constructor throws, for example when a minimized form has a
        ' zero-size client area. The Finally test therefore guards Dispose, and the empty Catch
        ' just leaves the background unpainted.
        Try
            Pincel = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            ' Pintamos el fondo del formulario
            e.Graphics.FillRectangle(Pincel, Me.ClientRectangle)
        Catch
        Finally
            If Pincel IsNot Nothing Then Pincel.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the grid again through MostrarDatagrid(0) and repaints so the gradient stretches to
    ''' the new size. Grid errors are ignored so a resize still reaches the repaint.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            MostrarDatagrid(0)
        Catch ex As Exception
        End Try
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml next to the executable. Under configuration/Usuario, "add" entries keyed
    ''' by the form Name hold the window state ("1" maximized, anything else normal). Name &amp;
    ''' "Color1" and Name &amp; "Color2" hold colour names.
    ''' </summary>
    Private Sub Configuraciones()
        ' The settings file is looked up in the folder of the running assembly, not the current
        ' directory; if it is missing, Load throws and the exception reaches _Load.
        Dim assem As Assembly = Assembly.GetExecutingAssembly
        Dim AssemInfo As String = assem.Location
        Dim AssemInfoDirectory As String = AssemInfo
        AssemInfoDirectory = Path.GetDirectoryName(AssemInfo)
        Dim MyFile As New FileInfo(AssemInfoDirectory & "\ElriVo.xml")
        Dim doc As XmlDocument = New XmlDocument()
        doc.Load(MyFile.FullName)
        Dim node As XmlNode
        ' If the configuration or Usuario element is absent, the indexer yields Nothing and the
        ' loop throws. An add element without a key or value attribute also throws when .Value is
        ' read.
        For Each node In doc("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If node.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next node
    End Sub

    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        ' Passing "0" shows nothing. Any other text, including an empty string, sets the popup
        ' title, message and fade settings and shows it.
        If mensaje_desplegar <> "0" Then WinPopup1.WinPopupTitulo = "OndaNet" : WinPopup1.WinPopupMensaje = mensaje_desplegar : WinPopup1.WinPopupAutoHide = True : WinPopup1.WinPopupGosthSpeed = 25 : WinPopup1.WinPopupAutoShow = True : WinPopup1.WinPopupGosth = True
    End Sub

    ''' <summary>
    ''' Only rewrites add entries that already exist for this form; no entry is created for a
    ''' missing key. A minimized form is saved as "0", the same as a normal one, and a missing file
    ''' or section throws out of the closing handler.
    ''' </summary>
    Private Sub _Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim assem As Assembly = Assembly.GetExecutingAssembly
        Dim AssemInfo As String = assem.Location
        Dim AssemInfoDirectory As String = AssemInfo
        AssemInfoDirectory = Path.GetDirectoryName(AssemInfo)
        Dim MyFile As New FileInfo(AssemInfoDirectory & "\ElriVo.xml")
        Dim doc As XmlDocument = New XmlDocument()
        doc.Load(MyFile.FullName)
        Dim node As XmlNode
        For Each node In doc("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        node.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        node.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    node.Attributes.GetNamedItem("value").Value = Color1
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    node.Attributes.GetNamedItem("value").Value = Color2
                End If
            End If
        Next node
        ' The whole document is saved back over the same file, so entries belonging to other forms
        ' are written back unchanged.
        doc.Save(MyFile.FullName)
    End Sub

    ''' <summary>
    ''' Asc of the Escape character is 27, the same value as Keys.Escape, so only the Esc key closes
    ''' the form. Texto attaches this handler to the form's KeyPress.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Key As Short
        Key = Asc(e.KeyChar)
        If Key = Keys.Escape Then Me.Close()
    End Sub
    ''' <summary>
    ''' Browse mode turns on navigation, search, edit and delete, turns off save and cancel, and
    ''' hides the detail add and remove buttons. DeshabilitarBotones sets the opposite state for
    ''' edit mode.
    ''' </summary>
    Private Sub HabilitarBotones()
        cmdModificar.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdBuscar.Enabled = True
        cmdPrimero.Enabled = True
        cmdAnterior.Enabled = True
        cmdSiguiente.Enabled = True
        cmdUltimo.Enabled = True
        Volcar1.Visible = False
        Volcar2.Visible = False
        Borrar1.Visible = False
        Borrar2.Visible = False
    End Sub
    Private Sub DeshabilitarBotones()
        cmdModificar.Enabled = False
        cmdGrabar.Enabled = True
        cmdCancelar.Enabled = True
        cmdEliminar.Enabled = False
        cmdBuscar.Enabled = False
        cmdPrimero.Enabled = False
        cmdAnterior.Enabled = False
        cmdSiguiente.Enabled = False
        cmdUltimo.Enabled = False
        Volcar1.Visible = True
        Volcar2.Visible = True
        Borrar1.Visible = True
        Borrar2.Visible = True
    End Sub
    ''' <summary>
    ''' Refetches the order codes only when CargarDatos is set, then clears the flag. Repeated
    ''' navigation therefore reuses the same table until a save, cancel or delete sets the flag
    ''' again.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos Then
            ' The old table's rows are emptied before the reference is replaced with the newly
            ' fetched table.
            dtCodigo.Rows.Clear()
            dtCodigo = sentOrdenTrabajo.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub
    ''' <summary>
    ''' Me.Tag and the TextBox Tags go back to 0 because Grabar, Eliminar and Modificar read them
    ''' with Val as the selected order and related codes. A Me.Tag of 0 means no order is selected.
    ''' </summary>
    Private Sub Limpiar()
        actualizaDetalle = True
        Me.Tag = 0
        TextBox1.Tag = 0
        TextBox1.Text = ""
        TextBox2.Tag = 0
        TextBox2.Text = ""
        TextBox4.Tag = 0
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Tag = 0
        TextBox7.Text = ""
        TextBox3.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox12.Text = ""
        TextBox13.Tag = 0
        TextBox13.Text = ""
        TextBox14.Text = ""
        TextBox15.Tag = 0
        TextBox15.Text = ""
        TextBox16.Text = ""

        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""
        TxtMoneda3.Visible = False
        TxtMoneda3.Text = ""
        cotizacion1.Text = ""
        cotizacion2.Text = ""
        cotizacion1.Tag = ""
        cotizacion2.Tag = ""

        Label2.Text = ""
        Label11.Text = ""
        Label13.Text = ""
        Label15.Text = ""
        Label16.Text = ""
        Label18.Text = ""
        Label26.Text = ""
        Label30.Text = ""
        CheckBox1.Checked = False

        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha3.ResetText()
        Fecha4.ResetText()
        Fecha5.ResetText()

        ' Both detail tables are emptied but kept, and the grid loses its source and styles so
        ' stale rows are not shown. linea and estadoDetalle restart at 0.
        dtDetalleProblema.Rows.Clear()
        dtDetalleSolucion.Rows.Clear()
        dgDetalle.DataSource = Nothing
        dgDetalle.TableStyles.Clear()
        linea = 0
        estadoDetalle = 0
        ' Any error from UnSelect, such as when the grid has no current row after losing its
        ' source, is ignored.
        Try
            dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Must run before Limpiar, which clears rows of the detail tables created here.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")

        MakeTableDetalleProblema()
        MakeTableDetalleSolucion()

        ' Looks up the IVA and currency codes using PRIORIDAD = "1" as the filter, then fetches
        ' the matching description for each code found.
        CodIVA = sentFuncion.Validar_Tabla("CODIVA", "IVA", "PRIORIDAD", "1", EmpCodigo)
        DesIVA = sentFuncion.Descripcion_Tabla("NUMIVA", "IVA", "CODIVA", CodIVA, EmpCodigo)
        CodMoneda = sentFuncion.Validar_Tabla("CODMONEDA", "MONEDA", "PRIORIDAD", "1", EmpCodigo)
        DesMoneda = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", CodMoneda, EmpCodigo)

        Label1.Text = "Sucursal*"
        Label3.Text = "Tipo de Comprobante*"
        Label4.Text = "Número"
        Label5.Text = "Fecha de Movimiento"
        Label7.Text = "Fecha de Proceso"
        Label8.Text = "Técnico*"
        Label12.Text = "Observación"
        Label14.Text = "Descripción"
        Label17.Text = "Cliente*"
        Label6.Text = "Marca"
        Label9.Text = "Modelo"
        Label10.Text = "ESN"
        Label19.Text = "Moneda*"
        Label20.Text = "IVA*"
        Label21.Text = "Precio"
        Label23.Text = "Total de la Solución"
        Label24.Text = "Fecha de Recepción"
        Label25.Text = "Hora de Recepción"
        Label27.Text = "Producto"
        Label28.Text = "Fecha Prometida"
        Label29.Text = "Hora Prometida"
        Label31.Text = "Técnico Asignado"
        Label32.Text = "Cantidad"
        Label33.Text = "Fecha Presupuestada"
        Label34.Text = "Informe al Cliente"
        CheckBox1.Text = "Garantía"
        TxtProducto.Text = ""
        LblComprobantesEnlazados.Text = ""
        Label4.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        Label16.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        Label16.ForeColor = Color.IndianRed
        Label11.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        Label11.ForeColor = Color.IndianRed
        Label22.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        Label22.ForeColor = Color.IndianRed
        cmdGrabar.Text = "&Grabar"

        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")
        AddHandler KeyPress, AddressOf Salir 'Para que se cierre con ESC
    End Sub
    ''' <summary>
    ''' Fetches the rates for the date in Fecha1 and copies them into cotizacion1 and cotizacion2,
    ''' which Grabar passes on when saving.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Try
            Dim dsCotizacion As New DataSet
            dsCotizacion = funcion.Moneda_Cotizacion2(EmpCodigo, Fecha1.FechaCadena)

            cotizacion1.DataBindings.Clear()
            cotizacion2.DataBindings.Clear()
            ' Binding Text to the first table, named Table, loads the current row's rate into each
            ' box. The bindings are then cleared, so the text stays as a plain value that is no
            ' longer tied to the data set.
            cotizacion1.DataBindings.Add(New Binding("Text", dsCotizacion, "Table.Cotizacion1Venta"))
            cotizacion2.DataBindings.Add(New Binding("Text", dsCotizacion, "Table.Cotizacion2Venta"))

            cotizacion1.DataBindings.Clear()
            cotizacion2.DataBindings.Clear()

            cotizacion1.TextoSQL(cotizacion1.Text)
            cotizacion2.TextoSQL(cotizacion2.Text)

            ' The Tag bindings stay attached, so each Tag follows the MONEDA1 or MONEDA2 column of
            ' the current row of the rate data set.
            cotizacion1.DataBindings.Add(New Binding("Tag", dsCotizacion, "Table.MONEDA1"))
            cotizacion2.DataBindings.Add(New Binding("Tag", dsCotizacion, "Table.MONEDA2"))


        Catch ex As Exception
            Mensaje(ex.Message)
        Finally
            ' Runs even after an exception, so a failed lookup can show both the error and this
            ' prompt. Empty rate text is also the signal Grabar uses to stop before saving.
            If cotizacion1.Text.Length = 0 Or cotizacion2.Text.Length = 0 Then
                Mensaje("No existe una cotización cargada para la fecha " & Fecha1.FechaCadena & " , por favor ingrese una")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Order matters here. Texto creates the tables that Limpiar clears, settings are applied
    ''' before the first load, and rates are fetched last, after any order given by codOrdenTrabajo
    ''' has been loaded.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Me.Texto()
        Limpiar()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
        ' A nonzero codOrdenTrabajo opens that order directly instead of leaving the form on the
        ' browsed list.
        If codOrdenTrabajo <> 0 Then
            Me.Tag = codOrdenTrabajo
            AsignarDataBindsBuscar()
        End If
        MonedaCotizacion()
    End Sub
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
    End Sub
    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Modificar()
    End Sub
    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Grabar()
    End Sub
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Cancelar()
    End Sub
    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Eliminar()
    End Sub
    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Primero()
    End Sub
    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Anterior()
    End Sub
    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Siguiente()
    End Sub
    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Ultimo()
    End Sub
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub
    Private Sub Volcar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        AgregarDetalle()
    End Sub
    Private Sub Borrar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarDetalle()
    End Sub

    ''' <summary>
    ''' Editing is refused when the order has a closing date or a budget code above 0. Both values
    ''' are read live from OTCABECERA for the code in Me.Tag.
    ''' </summary>
    Private Sub Modificar()
        If funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10), FECHACIERRE, 103), '')", "OTCABECERA", "CODOT", Val(Me.Tag), EmpCodigo) <> "" Then
            Mensaje("Este registro no puede ser modificado porque está cerrado")
            Return
        End If
        If funcion.Numero_Tabla("ISNULL(CODPRESUPUESTO,0)", "OTCABECERA", "CODOT", Val(Me.Tag), EmpCodigo) > 0 Then
            Mensaje("Este registro no puede ser modificado porque está ya se genero un presupuesto")
            Return
        End If
        ' Confirmation is asked only when solution lines already exist; with none, the form goes
        ' straight to edit mode.
        If dtDetalleSolucion.Rows.Count > 0 Then
            Dim modif As New frmMensaje
            modif.lblMensaje.Text = "Desea modificar el Comprobante"
            modif.ShowDialog()
            If modif.DialogResult = Windows.Forms.DialogResult.Yes Then
                DeshabilitarBotones()

                ' This caption is the edit-mode flag: Grabar calls InsertarSolucion only when the
                ' caption is exactly "&Grabar Mod.".
                cmdGrabar.Text = "&Grabar Mod."

                Fecha5.Focus()
            End If
            modif.Dispose()
        Else
            DeshabilitarBotones()

            cmdGrabar.Text = "&Grabar Mod."
            Fecha5.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Locks the header fields and leaves only TextBox15 enabled and writable.
    ''' </summary>
    Private Sub ModificarTecnico()
        Fecha5.Enabled = False
        TxtProducto.Enabled = False
        TextBox6.Enabled = False
        TextBox10.Enabled = False
        TxtMoneda1.Enabled = False
        TxtMoneda4.Enabled = False
        TextBox15.Enabled = True
        TextBox15.ReadOnly = False

    End Sub

    ''' <summary>
    ''' Checks run in order: an order must be selected, a budget date entered and at least one
    ''' solution line present. The first failure shows a message and stops the save.
    ''' </summary>
    Private Sub Grabar()
        If Val(Me.Tag) = 0 Then
            Mensaje("Seleccione una Orden de Trabajo")
            cmdModificar.Focus()
            Return
        End If

        If Fecha5.FechaCadena = "" Then
            Mensaje("Ingrese una Fecha de Presupuesto")
            Fecha5.Focus()
            Return
        End If
        ' With no lines, AgregarNuevoDetalle is called and nothing is saved.
        If dtDetalleSolucion.Rows.Count = 0 Then
            Mensaje("Ingrese el detalle de la solución propuesta")
            AgregarNuevoDetalle()
            Return
        End If
        ' Rates are re-read just before saving so the values sent match the date in Fecha1.
        ' Without them MonedaCotizacion has asked for the rate, and nothing is saved.
        MonedaCotizacion()
        If cotizacion1.Text.Length = 0 Or cotizacion2.Text.Length = 0 Then Return
        If cmdGrabar.Text = "&Grabar Mod." Then
            If sentOrdenTrabajo.InsertarSolucion(Val(Me.Tag), Label16.Text, Val(TextBox2.Tag), dtDetalleSolucion, Fecha1.FechaCadena, Fecha2.FechaCadena, Val(TextBox7.Tag), Val(TextBox4.Tag), Val(TextBox1.Tag), UsuCodigo, EmpCodigo, TxtMoneda3.TxtMonedaBase, Fecha5.FechaCadena, TextBox16.Text.Trim, TextBox15.Tag, cotizacion1.Text, cotizacion2.Text) Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
                ' On failure the form stays in edit mode with the edit caption, so Grabar can be
                ' pressed again.
                Return
            End If
        End If
        HabilitarBotones()
        cmdModificar.Focus()
        ' Setting CargarDatos makes the next VerificarDatos refetch the code list.
        CargarDatos = True
        ' In edit mode only the caption is reset and the record stays on screen. Otherwise the
        ' form is cleared, the codes are reloaded with actualizaDetalle held False, and the form
        ' moves to the last record.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            actualizaDetalle = False
            VerificarDatos()
            actualizaDetalle = True
            Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
            AsignarDataBinds()
        End If

    End Sub
    ''' <summary>
    ''' Discards the edit by returning to browse mode, clearing the form and refetching the code
    ''' list.
    ''' </summary>
    Private Sub Cancelar()
        HabilitarBotones()
        cmdModificar.Focus()
        CargarDatos = True
        Limpiar()
        VerificarDatos()
    End Sub
    ''' <summary>
    ''' Deleting needs a selected order with no closing date, plus a Yes in the confirmation dialog.
    ''' </summary>
    Private Sub Eliminar()
        Dim des As frmMensaje
        If Val(Me.Tag) <> 0 Then
            If funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10), FECHACIERRE, 103), '')", "OTCABECERA", "CODOT", Val(Me.Tag), EmpCodigo) <> "" Then
                Mensaje("Este registro no puede ser eliminado por que está cerrado")
                Return
            End If

            des = New frmMensaje
            des.lblMensaje.Text = "¿Está seguro de eliminar todos los registros?"
            des.ShowDialog()
            If des.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentOrdenTrabajo.EliminarSolucion(Val(Me.Tag), Label16.Text, Val(TextBox2.Tag), dtDetalleSolucion, Fecha1.FechaCadena, Fecha2.FechaCadena, Val(TextBox7.Tag), Val(TextBox4.Tag), Val(TextBox1.Tag), UsuCodigo, EmpCodigo) Then
                    ' After a successful delete the form is cleared and the code list is
                    ' refetched.
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    Mensaje("Registros Eliminados")
                Else
                    Mensaje("Registros no fueron Eliminados")
                End If
            End If
        End If
        cmdModificar.Focus()
    End Sub
    ''' <summary>
    ''' Each navigation step first refreshes the codes if needed, then moves the position on
    ''' dtCodigo and rebinds the controls to the new row.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub
    Private Sub Anterior()
        VerificarDatos()
        ' The currency manager clamps the position to the table's range, so Anterior on the first
        ' record stays at 0 and Siguiente on the last stays put.
        Me.BindingContext(dtCodigo).Position -= 1
        AsignarDataBinds()
    End Sub
    Private Sub Siguiente()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub
    Private Sub Ultimo()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub

    ''' <summary>
    ''' Opens the shared search over orders joined to voucher type, branch, client and technician,
    ''' limited by the OT.CODEMPRESA condition.
    ''' </summary>
    Private Sub Buscar()
        MdBuscador.Buscar_Tabla("OTCABECERA OT INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO", _
             "CAST(OT.NUMOT AS VARCHAR)+' / '+TC.NUMTIPOCOMPRO +' ESN = ' + ISNULL(OT.ESN, '')", _
             "CODOT", _
             "CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103)", _
             "Buscar Orden de Trabajo", _
             "OT.CODEMPRESA = ", "", "", "NUMSUCURSAL", "Sucursal", "RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)", "Cliente", "T.DESTECNICO", "Técnico", "", "", "")
        ' A key of 0 from the search leaves the current record unchanged; any other key becomes
        ' Me.Tag and loads that order.
        If MdBuscador.Campo_clave_tablas <> 0 Then
            Me.Tag = MdBuscador.Campo_clave_tablas
            AsignarDataBindsBuscar()
        End If
    End Sub
    ''' <summary>
    ''' Removes the bindings from the form and its fields so they can be bound again, since adding a
    ''' second binding to the same property throws.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox12.DataBindings.Clear()
        TextBox13.DataBindings.Clear()
        TextBox14.DataBindings.Clear()
        TextBox15.DataBindings.Clear()
        TextBox16.DataBindings.Clear()
        CheckBox1.DataBindings.Clear()
        Fecha1.DataBindings.Clear()
        Fecha2.DataBindings.Clear()
        Fecha3.DataBindings.Clear()
        Fecha4.DataBindings.Clear()
        Fecha5.DataBindings.Clear()
        Label2.DataBindings.Clear()
        Label11.DataBindings.Clear()
        Label13.DataBindings.Clear()
        Label15.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label18.DataBindings.Clear()
        Label26.DataBindings.Clear()

        Label29.DataBindings.Clear()
        Label30.DataBindings.Clear()
        LblComprobantesEnlazados.DataBindings.Clear()
        ' The date controls are refreshed so they repaint after losing their bindings.
        Fecha1.Refresh()
        Fecha2.Refresh()
        Fecha3.Refresh()
        Fecha4.Refresh()
        Fecha5.Refresh()

    End Sub

    ''' <summary>
    ''' The product code is kept in TextBox9.Tag, where other code can read it.
    ''' </summary>
    Public Sub DatabindsMoneda(ByVal codProducto As String)
        Dim ds As New Data.DataSet
        Dim dsC As New DataSet
        TextBox9.Tag = codProducto

        ds.Dispose()
        ds.Clear()
    End Sub

 End Class

' Drives a Windows Forms screen that creates, browses, modifies and deletes test orders, each made
' of header fields and an in-memory list of detail lines. Browsing keeps the list of order codes
' in dtCodigo and moves a BindingContext position over it. AsignarDataBinds then reads the header
' for that code into dtDescripcion, binds it to the controls, optionally fills dtDetalle through
' CargarDetalle, and removes the bindings again so the controls keep plain values. Detail lines
' are typed into txtProducto, txtCantidad and txtObservacion and copied into dtDetalle, with
' estadoDetalle and linea deciding whether a row is appended or row linea is overwritten. Grabar
' hands the header values and the whole dtDetalle to SentTesteo, choosing insert or modify from
' the caption of cmdGrabar, while cmdGrabar.Enabled serves as the edit-mode flag throughout.
' Window state and the two gradient colours are read from ElriVo.xml on Load and written back on
' Closing.
Imports Funcion
Public Class OrdenDeTesteo
    ''' <summary>
    ''' Used only for the COUNT(1) query on TESTEODETALLE_OBS that Grabar and Eliminar run before
    ''' modifying or deleting an order.
    ''' </summary>
    Private sentFuncion As Funcion.Funcion = New Funcion.Funcion
    ''' <summary>
    ''' Source of the code list, header and detail tables, and target of the insert, modify and
    ''' delete calls for orders.
    ''' </summary>
    Private SentTesteo As SentTesteo.SentTesteo = New SentTesteo.SentTesteo

    ''' <summary>
    ''' True means dtCodigo is stale and VerificarDatos must reload it before the next navigation.
    ''' It starts True so the first navigation loads the list, and it is set again after a save, a
    ''' cancel or a successful delete.
    ''' </summary>
    Private CargarDatos As Boolean = True
    'VARIABLES PARA DATA SET CABECERA
    Private dtCodigo As DataTable
    ''' <summary>
    ''' Header of the single order being shown, replaced by DsRecorrerDescripcion on each
    ''' AsignarDataBinds or AsignarDataBindsBuscar; the header controls bind to its current row.
    ''' </summary>
    Private dtDescripcion As DataTable
    'VARIABLES PARA DATA SET DETALLE
    Private dtDetalle As DataTable

    ''' <summary>
    ''' Colour names taken from the two colour pickers by ColorChanged and written to ElriVo.xml by
    ''' _Closing; they stay Nothing until a picker raises ColorChanged.
    ''' </summary>
    Private Color1 As String
    Private Color2 As String

    ''' <summary>
    ''' Detail edit state: 2 while row linea of dtDetalle has been picked in the grid for editing, 0
    ''' otherwise. MakeDatasetDetalle overwrites that row when it is 2 and appends a row in any
    ''' other case.
    ''' </summary>
    Private estadoDetalle As Integer
    ''' <summary>
    ''' Zero-based index of the picked detail row; it matches in dtDetalle and in the grid because
    ''' the table style turns sorting off.
    ''' </summary>
    Private linea As Integer
    Private newRow1 As DataRow
    Private i As Integer
    ''' <summary>
    ''' CODPRODUCTO of the detail row currently loaded into the entry fields, or 0 for a fresh line.
    ''' txtProducto_Validated skips the duplicate check while the product equals it, so
    ''' re-validating an edited line does not flag the line itself.
    ''' </summary>
    Private codproducto As Integer

    ''' <summary>
    ''' When True, AsignarDataBinds and AsignarDataBindsBuscar also rebuild dtDetalle from the
    ''' database; Grabar turns it off briefly so the bind inside VerificarDatos does not load detail
    ''' for the wrong record.
    ''' </summary>
    Private actualizaDetalle As Boolean

#Region "Formulario"
    ''' <summary>
    ''' Keeps the current colour names for _Closing and repaints the gradient. For a colour without
    ''' a known name, Color.Name returns its hexadecimal ARGB text instead of a name.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of the default background. Any exception is swallowed, for example the one
    ''' LinearGradientBrush raises for a rectangle of zero width or height, so the background is
    ''' simply left unpainted; the brush is disposed in Finally only if it was created.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim oLinearBrush As Drawing.Brush
        Try

            oLinearBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(oLinearBrush, Me.ClientRectangle)
        Catch

        Finally
            If Not oLinearBrush Is Nothing Then oLinearBrush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The Observación column width is derived from Me.Width, so the grid style is rebuilt on every
    ''' resize; errors are ignored, and Refresh repaints the gradient for the new size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            MakeStyleDetalle()
        Catch ex As Exception

        End Try
        Me.Refresh()

    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. Under configuration/Usuario,
    ''' each "add" element has a key and a value. The form Name key holds "1" for maximized, and
    ''' Name &amp; "Color1" and Name &amp; "Color2" hold colour names for Color.FromName. A missing
    ''' file, node or key attribute raises an exception out of the Load handler.
    ''' </summary>
    Private Sub Configuraciones()
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim archivo As String
        archivo = asm.Location
        Dim archivoconfig As String
        archivoconfig = archivo
        ' The file is looked up beside the executing assembly, keeping only the folder part of its
        ' location, so ElriVo.xml must sit next to the program.
        archivoconfig = System.IO.Path.GetDirectoryName(archivo)
        Dim Mc As New System.IO.FileInfo(archivoconfig & "\ElriVo.xml")
        Dim doc As System.Xml.XmlDocument = New System.Xml.XmlDocument
        doc.Load(Mc.FullName)
        Dim xn As System.Xml.XmlNode
        ' doc("configuration")("Usuario") picks the first element of each name. Every child of
        ' Usuario is visited, but only elements named add are read, so comments and other node
        ' kinds are skipped.
        For Each xn In doc("configuration")("Usuario")
            If xn.Name = "add" Then
                ' Three keys are compared against one node, so a single add element sets at most
                ' one of window state, Color1 or Color2. Example: for a form whose Name is
                ' OrdenDeTesteo the keys are OrdenDeTesteo, OrdenDeTesteoColor1 and
                ' OrdenDeTesteoColor2.
                If xn.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any value other than "1" gives a normal window.
                    If xn.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If

                If xn.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = System.Drawing.Color.FromName(xn.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If xn.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = System.Drawing.Color.FromName(xn.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If

        Next xn

    End Sub
    ''' <summary>
    ''' Mirrors Configuraciones: reloads ElriVo.xml, overwrites the value of each add element whose
    ''' key matches this form, and saves the file in place. Keys missing from the file are not
    ''' created, so only settings already present are kept; a missing file or node raises an
    ''' exception out of the handler, as on Load.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim archivo As String
        archivo = asm.Location
        Dim archivoconfig As String
        archivoconfig = archivo
        archivoconfig = System.IO.Path.GetDirectoryName(archivo)
        Dim Mc As New System.IO.FileInfo(archivoconfig & "\ElriVo.xml")
        Dim doc As System.Xml.XmlDocument = New System.Xml.XmlDocument
        doc.Load(Mc.FullName)
        Dim xn As System.Xml.XmlNode
        For Each xn In doc("configuration")("Usuario")
            If xn.Name = "add" Then
                If xn.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Minimized counts as not maximized and is stored as "0", so the next Load
                    ' opens the window normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        xn.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        xn.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                ' The names last captured by ColorChanged are written here, not the colours read
                ' at Load.
                If xn.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    xn.Attributes.GetNamedItem("value").Value = Color1
                End If
                If xn.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    xn.Attributes.GetNamedItem("value").Value = Color2
                End If

            End If
        Next xn
        ' Saving rewrites the whole document at the same path.
        doc.Save(Mc.FullName)
    End Sub
    ''' <summary>
    ''' Closes the form on Escape, character 27. It has no Handles clause; Texto attaches it to the
    ''' form's KeyPress with AddHandler.
    ''' </summary>
    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Puts the toolbar into browse mode: navigation, new, modify and delete on, save and cancel
    ''' off. Other handlers test cmdGrabar.Enabled to know the mode, and this form sets it only here
    ''' and in DeshabilitarBotones.
    ''' </summary>
    Private Sub HabilitarBotones()
        cmdNuevo.Enabled = True
        cmdModificar.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdBuscar.Enabled = True
        cmdPrimero.Enabled = True
        cmdAnterior.Enabled = True
        cmdSiguiente.Enabled = True
        cmdUltimo.Enabled = True
        ' Each detail action has two overlapping images, and only the second reacts to a click.
        ' Both are hidden while browsing so lines cannot be added or removed.
        Volcar1.Visible = False
        Volcar2.Visible = False
        Borrar1.Visible = False
        Borrar2.Visible = False
    End Sub
    ''' <summary>
    ''' Edit mode, the reverse of HabilitarBotones: save and cancel are enabled, the other toolbar
    ''' buttons it touches are disabled, and the detail images are shown.
    ''' </summary>
    Private Sub DeshabilitarBotones()
        cmdNuevo.Enabled = False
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
    ''' Reloads the code list only when CargarDatos marks it stale, then shows the record at the
    ''' current position with AsignarDataBinds. The old table's rows are cleared before the
    ''' reference is replaced. Callers that set a position afterwards therefore bind twice, once
    ''' here and once after moving.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos = True Then
            dtCodigo.Rows.Clear()
            dtCodigo = Me.SentTesteo.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub
    ''' <summary>
    ''' Resets the header, the entry fields and dtDetalle to an empty order. Me.Tag = 0 marks that
    ''' no saved order is loaded, which Eliminar checks through Val(Me.Tag). actualizaDetalle is set
    ''' True so the next bind loads detail again.
    ''' </summary>
    Private Sub Limpiar()
        actualizaDetalle = True
        Me.Tag = 0
        txtSucursal.Tag = 0
        txtSucursal.Text = ""
        txtTipoComprobante.Tag = 0
        txtTipoComprobante.Text = ""
        txtTecnico.Tag = 0
        txtTecnico.Text = ""
        txtProducto.Tag = 0
        txtProducto.Text = ""
        txtCantidad.Text = ""
        txtObservacion.Text = ""
        lblSucursal.Text = ""
        lblTipoComprobante.Text = ""
        lblNumero.Text = ""
        lblTecnico.Text = ""
        lblProducto.Text = ""
        txtFechaAsignacion.ResetText()
        txt_fechaFin.ResetText()

        dtDetalle.Rows.Clear()
        ' The grid is detached and its style removed; MakeStyleDetalle and a new DataSource are
        ' needed before lines show again.
        dgDetalle.DataSource = Nothing
        dgDetalle.TableStyles.Clear()
        linea = 0
        estadoDetalle = 0
        ' UnSelect can fail when the detached grid has no valid current row, so the error is
        ' ignored.
        Try
            dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' One-time setup run from Load. It creates the three tables the rest of the form assumes are
    ''' not Nothing, so it must precede Limpiar, which clears dtDetalle. It also sets fonts, the
    ''' initial save caption, tooltips and the Escape handler.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        MakeTableDetalle()
        Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        lblNumero.Font = New System.Drawing.Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        lblNumero.ForeColor = System.Drawing.Color.IndianRed
        ' The exact text "&Grabar" is the new-record marker compared in Grabar and Cancelar;
        ' Modificar swaps it for "&Grabar Mod.".
        cmdGrabar.Text = "&Grabar"
        Tool1.SetToolTip(cmdNuevo, "Crea un registro nuevo")
        Tool1.SetToolTip(cmdModificar, "Modifica un registro")
        Tool1.SetToolTip(cmdGrabar, "Graba los datos introducidos")
        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdCancelar, "Cancela la acción actual")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")
        Tool1.SetToolTip(cmdReporte, "Imprime la recepción")

        AddHandler Me.KeyPress, AddressOf Me.Salir
    End Sub
    ''' <summary>
    ''' Order matters: Texto builds the tables that Limpiar clears, Configuraciones applies the
    ''' saved window state and colours, and Nuevo leaves the form ready for a new order with the
    ''' default branch and today's date.
    ''' </summary>
    Private Sub OrdenDeTesteo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Texto()
        Limpiar()
        Configuraciones()
        HabilitarBotones()
        Nuevo()
    End Sub
    ''' <summary>
    ''' Rebuilds dtDetalle for the order in Me.Tag by feeding each database row through the entry
    ''' controls and MakeDatasetDetalle, the same path a typed line takes, so LINEA is renumbered
    ''' from 1 in read order. It relies on estadoDetalle not being 2; otherwise each row would
    ''' overwrite row linea instead of being appended.
    ''' </summary>
    Private Sub CargarDetalle()
        Dim dtDetalleArc As DataTable = New DataTable

        dtDetalleArc = Me.SentTesteo.DsRecorrerDetalleOrdenTesteo(Val(Me.Tag))

        ' Resets the entry fields and codproducto before they are reused as a buffer for each row.
        AgregarNuevoDetalle()

        dtDetalle.Rows.Clear()

        Try
            Dim i As Integer
            Dim cantidad As Decimal

            ' An exception on any row ends the loop and shows the full exception text in MsgBox.
            ' Rows copied before it stay in dtDetalle, and the Finally block still shows them.
            For i = 0 To dtDetalleArc.Rows.Count - 1
                txtProducto.Tag = dtDetalleArc.Rows(i).Item("CODPRODUCTO")
                txtProducto.Text = dtDetalleArc.Rows(i).Item("CODIGOBARRA")
                lblProducto.Text = dtDetalleArc.Rows(i).Item("DESPRODUCTO")
                cantidad = dtDetalleArc.Rows(i).Item("CANTIDAD")
                ' The decimal quantity goes through txtCantidad.TextoSQL, and MakeDatasetDetalle
                ' then stores the control's Text, so CANTIDAD holds the control's text form of the
                ' number.
                txtCantidad.TextoSQL(cantidad)
                txtObservacion.Text = dtDetalleArc.Rows(i).Item("OBSERVACION")
                MakeDatasetDetalle()
                AgregarNuevoDetalle()
            Next i
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        Finally
            dtDetalleArc.Dispose()
            MakeStyleDetalle()

            ' Example: with 3 rows fila is 2, so the grid's current cell moves to the last line;
            ' with none, the grid is detached.
            If dtDetalle.Rows.Count <> 0 Then
                dgDetalle.DataSource = dtDetalle
                Dim fila As Integer
                fila = dtDetalle.Rows.Count - 1
                dgDetalle.CurrentCell = New DataGridCell(fila, 0)
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
            ' The last row's values are still in the entry fields, so they are cleared again here.
            AgregarNuevoDetalle()
        End Try

    End Sub
    ''' <summary>
    ''' Defines the in-memory detail schema. The table name must stay "dtDetalle" because the grid
    ''' style's MappingName matches it by that name. CANTIDAD is a String column, so quantities are
    ''' stored as the text in txtCantidad.
    ''' </summary>
    Private Sub MakeTableDetalle()
        dtDetalle = New DataTable("dtDetalle")
        dtDetalle.Clear()
        Dim dc0, dc1, dc2, dc3, dc4, dc5 As DataColumn
        dc0 = New DataColumn("LINEA", GetType(Long))
        dc1 = New DataColumn("CODPRODUCTO", GetType(Long))
        dc2 = New DataColumn("CODIGOBARRA", GetType(String))
        dc3 = New DataColumn("DESPRODUCTO", GetType(String))
        dc4 = New DataColumn("CANTIDAD", GetType(String))
        dc5 = New DataColumn("OBSERVACION", GetType(String))

        'add the columns to the table
        dtDetalle.Columns.Add(dc0)
        dtDetalle.Columns.Add(dc1)
        dtDetalle.Columns.Add(dc2)
        dtDetalle.Columns.Add(dc3)
        dtDetalle.Columns.Add(dc4)
        dtDetalle.Columns.Add(dc5)

    End Sub
    ''' <summary>
    ''' Copies the entry controls into dtDetalle. When estadoDetalle is 2 it overwrites row linea
    ''' and then resets linea and estadoDetalle to 0; otherwise it appends a row. LINEA is one more
    ''' than the current count, so with 2 rows the new row gets LINEA 3 and sits at index 2, which i
    ''' - 1 addresses after Rows.Add.
    ''' </summary>
    Private Sub MakeDatasetDetalle()
        If estadoDetalle = 2 Then
            'Modificar
            dtDetalle.Rows(linea).Item("CODPRODUCTO") = txtProducto.Tag
            dtDetalle.Rows(linea).Item("CODIGOBARRA") = txtProducto.Text
            dtDetalle.Rows(linea).Item("DESPRODUCTO") = lblProducto.Text
            dtDetalle.Rows(linea).Item("CANTIDAD") = txtCantidad.Text
            dtDetalle.Rows(linea).Item("OBSERVACION") = txtObservacion.Text.Trim
            linea = 0
            estadoDetalle = 0
        Else
            'Nuevo
            i = dtDetalle.Rows.Count + 1
            ' NewRow only creates a detached row. It joins the table at Rows.Add, which must come
            ' before indexing it with i - 1.
            newRow1 = dtDetalle.NewRow
            newRow1("LINEA") = i
            dtDetalle.Rows.Add(newRow1)

            dtDetalle.Rows(i - 1).Item("CODPRODUCTO") = txtProducto.Tag
            dtDetalle.Rows(i - 1).Item("CODIGOBARRA") = txtProducto.Text
            dtDetalle.Rows(i - 1).Item("DESPRODUCTO") = lblProducto.Text
            dtDetalle.Rows(i - 1).Item("CANTIDAD") = txtCantidad.Text
            dtDetalle.Rows(i - 1).Item("OBSERVACION") = txtObservacion.Text.Trim
        End If

    End Sub
    ''' <summary>
    ''' Builds a fresh read-only table style each time and replaces any existing one, so repeated
    ''' calls do not stack styles. Sorting is off so grid row numbers match dtDetalle indexes, which
    ''' dgDetalle_MouseUp relies on when it turns a click into linea.
    ''' </summary>
    Private Sub MakeStyleDetalle()
        Dim TableStyle1 As DataGridTableStyle = New DataGridTableStyle
        TableStyle1.MappingName = "dtDetalle"
        TableStyle1.AlternatingBackColor = Color.LightGray
        TableStyle1.AllowSorting = False
        TableStyle1.ReadOnly = True

        Dim TextCol0 As New DataGridTextBoxColumn
        TextCol0.MappingName = "LINEA"
        TextCol0.HeaderText = "Nº"
        TextCol0.Width = 20
        TableStyle1.GridColumnStyles.Add(TextCol0)

        Dim TextCol2 As New DataGridTextBoxColumn
        TextCol2.MappingName = "CODIGOBARRA"
        TextCol2.HeaderText = "CODIGO"
        TextCol2.Width = 80
        TableStyle1.GridColumnStyles.Add(TextCol2)

        Dim TextCol3 As New DataGridTextBoxColumn
        TextCol3.MappingName = "DESPRODUCTO"
        TextCol3.HeaderText = "Descripción"
        TextCol3.Width = 255
        TableStyle1.GridColumnStyles.Add(TextCol3)

        Dim TextCol4 As New DataGridTextBoxColumn
        TextCol4.MappingName = "CANTIDAD"
        TextCol4.HeaderText = "Cantidad"
        TextCol4.Width = 60
        TableStyle1.GridColumnStyles.Add(TextCol4)

        Dim TextCol5 As New DataGridTextMultiColumn
        TextCol5.MappingName = "FALLA"
        TextCol5.HeaderText = "Falla Aparente"
        TextCol5.Width = 175
        TableStyle1.GridColumnStyles.Add(TextCol5)

        Dim TextCol6 As New DataGridTextMultiColumn
        TextCol6.MappingName = "OBSERVACION"
        TextCol6.HeaderText = "Observación"
        ' The last column takes what the form width leaves: a 1000-pixel-wide form gives 1000 -
        ' 755 = 245 pixels, so resizing the form changes only this column.
        TextCol6.Width = Me.Width - 755
        TableStyle1.GridColumnStyles.Add(TextCol6)

        TableStyle1.SelectionBackColor = Color.PaleGreen

        TableStyle1.PreferredRowHeight = 40

        ' With a read-only grid, lines change only through the entry controls, AgregarDetalle and
        ' EliminarDetalle.
        dgDetalle.ReadOnly = True

        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(TableStyle1)


    End Sub
#End Region
#Region "Botones"
    ''' <summary>
    ''' The toolbar buttons forward to the matching methods in the later Botones region; Nuevo is
    ''' also run at Load.
    ''' </summary>
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Nuevo()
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
    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        infOrdenTesteo()
    End Sub
#End Region
#Region "Botones Grilla Detalle"
    ''' <summary>
    ''' Hover swap: moving over Borrar1 or Volcar1 shows Borrar2 or Volcar2, only those react to a
    ''' click, and leaving them swaps back.
    ''' </summary>
    Private Sub Borrar1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Borrar1.MouseMove
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub
    Private Sub Borrar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarDetalle()
    End Sub
    Private Sub Borrar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.MouseLeave
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub
    Private Sub Volcar1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub
    Private Sub Volcar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        AgregarDetalle()
    End Sub
    Private Sub Volcar2_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.MouseLeave
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub
    ''' <summary>
    ''' While browsing, a click on the grid only moves focus to cmdNuevo. In edit mode the clicked
    ''' row becomes linea, estadoDetalle becomes 2, and the row is loaded into the entry fields, so
    ''' the next AgregarDetalle overwrites that row.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        Dim guardalinea As Integer
        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()
        Else
            Try
                Dim grilla As DataGrid = DirectCast(sender, DataGrid)
                ' A click outside any data row gives Row -1, so indexing dtDetalle throws and the
                ' Catch restores the previous linea.
                Dim HitTestInfo As DataGrid.HitTestInfo = grilla.HitTest(e.X, e.Y)
                guardalinea = linea
                linea = HitTestInfo.Row
                dgDetalle.Select(HitTestInfo.Row)
                estadoDetalle = 2
                CargarLineaDetalle()
            Catch ex As Exception
                linea = guardalinea
            Finally
                ' Focus always ends in txtProducto so the picked line can be edited straight away.
                txtProducto.Focus()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Scrolling sends focus to cmdNuevo or txtProducto depending on the mode, keeping it off the
    ''' read-only grid.
    ''' </summary>
    Private Sub dgDetalle_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgDetalle.Scroll
        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()
        Else
            txtProducto.Focus()
        End If

    End Sub
#End Region
#Region "KeyDown"
    ''' <summary>
    ''' Up and Down arrows walk a fixed focus ring: txtSucursal, txtTipoComprobante, txtTecnico,
    ''' txtFechaAsignacion, txt_fechaFin, txtProducto, txtCantidad, txtObservacion and back to
    ''' txtSucursal. Each handler links a field to its two neighbours and marks the key handled.
    ''' </summary>
    Private Sub txtSucursal_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSucursal.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtObservacion.Focus()
                e.Handled = True
            Case Keys.Down
                txtTipoComprobante.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub txtTipoComprobante_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTipoComprobante.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtSucursal.Focus()
                e.Handled = True
            Case Keys.Down
                txtTecnico.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub txtTecnico_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTecnico.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtTipoComprobante.Focus()
                e.Handled = True
            Case Keys.Down
                txtFechaAsignacion.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub txtFechaAsignacion_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaAsignacion.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtTecnico.Focus()
                e.Handled = True
            Case Keys.Down
                txt_fechaFin.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub txtProducto_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProducto.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txt_fechaFin.Focus()
                e.Handled = True
            Case Keys.Down
                txtCantidad.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub txtCantidad_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCantidad.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtProducto.Focus()
                e.Handled = True
            Case Keys.Down
                txtObservacion.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Down from txtObservacion wraps to txtSucursal, closing the ring.
    ''' </summary>
    Private Sub txtObservacion_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtObservacion.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtCantidad.Focus()
                e.Handled = True
            Case Keys.Down
                txtSucursal.Focus()
                e.Handled = True
        End Select
    End Sub


#End Region
#Region "KeyPress"
    ''' <summary>
    ''' Characters not found in StringCadena are dropped by marking the key handled, so Enter and *
    ''' act only if StringCadena contains them. Enter moves to the next field. * opens the
    ''' Buscar_Tabla lookup unless the field is read-only, and a non-zero Campo_clave_tablas
    ''' afterwards fills Tag, Text and the label.
    ''' </summary>
    Private Sub txtSucursal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSucursal.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                txtTipoComprobante.Focus()
            End If
            If KeyAscii = 42 And Not txtSucursal.ReadOnly Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    txtSucursal.Tag = Campo_clave_tablas
                    txtSucursal.Text = Campo_numero_tablas
                    lblSucursal.Text = Campo_descripcion_tablas
                End If
                ' The * is swallowed whether or not a row was picked.
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Same pattern as txtSucursal_KeyPress, searching TIPOCOMPROBANTE.
    ''' </summary>
    Private Sub txtTipoComprobante_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTipoComprobante.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                txtTecnico.Focus()
            End If
            If KeyAscii = 42 And Not txtTipoComprobante.ReadOnly Then
                Buscar_Tabla("TIPOCOMPROBANTE", "DESCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "Buscar Tipo de Comprobante", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    txtTipoComprobante.Tag = Campo_clave_tablas
                    txtTipoComprobante.Text = Campo_numero_tablas
                    lblTipoComprobante.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Same lookup pattern, but Enter is also consumed here and the search passes the extra
    ''' condition string "RECEPCION = 1 AND CODEMPRESA = ".
    ''' </summary>
    Private Sub txtTecnico_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTecnico.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                txtFechaAsignacion.Focus()
                KeyAscii = 0
            End If
            If KeyAscii = 42 And Not txtTecnico.ReadOnly Then
                Buscar_Tabla("OTTECNICO", "DESTECNICO", "CODTECNICO", "NUMTECNICO", "Buscar Recepción", "RECEPCION = 1 AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    txtTecnico.Tag = Campo_clave_tablas
                    txtTecnico.Text = Campo_numero_tablas
                    lblTecnico.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' The date field does no character filtering; * passes the control's own Mensaje text to
    ''' Mensaje.
    ''' </summary>
    Private Sub txtFechaAsignacion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaAsignacion.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            txt_fechaFin.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(txtFechaAsignacion.Mensaje)
        End If
    End Sub
    ''' <summary>
    ''' Unlike the header lookups, the product search ignores ReadOnly and passes extra
    ''' CODIGOORIGINAL and FECHAINGRESO expressions with their captions. Picking a product does not
    ''' store the line; that happens in AgregarDetalle.
    ''' </summary>
    Private Sub txtProducto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProducto.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                txtCantidad.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("PRODUCTOS", "DESPRODUCTO", "CODPRODUCTO", "CODIGOBARRA", "Buscar Productos", "", "", "", "CODIGOORIGINAL", "Código Original", "CONVERT(VARCHAR, FECHAINGRESO, 103)", "Ingreso", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    txtProducto.Tag = Campo_clave_tablas
                    txtProducto.Text = Campo_numero_tablas
                    lblProducto.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Only filtering and Enter navigation happen here; the quantity is checked later through
    ''' TxtMonedaBase in AgregarDetalle.
    ''' </summary>
    Private Sub txtCantidad_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCantidad.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                txtObservacion.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter here ends a detail line. With txtProducto empty, focus jumps to cmdGrabar in edit mode
    ''' or to cmdNuevo otherwise; with a product, AgregarDetalle validates and stores the line.
    ''' </summary>
    Private Sub txtObservacion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtObservacion.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                If txtProducto.Text = "" Then
                    If cmdGrabar.Enabled = True Then
                        cmdGrabar.Focus()
                    Else
                        cmdNuevo.Focus()
                    End If
                Else
                    AgregarDetalle()
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub txtContacto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                txtProducto.Focus()
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
#End Region
#Region "Validate"
    ''' <summary>
    ''' validacion_codigo_tabla_dependiente receives cmdGrabar, the field, its label, the key, table
    ''' and column names and the company, and its returned text is passed to Mensaje.
    ''' </summary>
    Private Sub txtSucursal_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSucursal.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txtSucursal, lblSucursal, "CODSUCURSAL", "SUCURSAL", "DESSUCURSAL", "NUMSUCURSAL", EmpCodigo))

    End Sub
    ''' <summary>
    ''' In edit mode, once a voucher type is chosen on an editable field, it proposes the next
    ''' number from DETPC for this txtSucursal, voucher type and IpMaquina. nomImpresora comes from
    ''' IMPRESORA, and lblNumero is ULTIMO plus one, blanked if it exceeds RANGO2. A blank number
    ''' ends with the no-range message and clears the voucher type; this also follows a lookup
    ''' error, because the Catch blanks lblNumero before Finally runs.
    ''' </summary>
    Private Sub txtTipoComprobante_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTipoComprobante.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txtTipoComprobante, lblTipoComprobante, "CODCOMPROBANTE", "TIPOCOMPROBANTE", "DESCOMPROBANTE", "NUMTIPOCOMPRO", EmpCodigo))
        If cmdGrabar.Enabled = True And txtTipoComprobante.ReadOnly = False Then
            If Not txtTipoComprobante.Tag = 0 Then
                nomImpresora = ""
                Try
                    nomImpresora = funcion.Descripcion_Tabla("IMPRESORA", "DETPC", "CODSUCURSAL = " & txtSucursal.Tag & " AND CODCOMPROBANTE = " & txtTipoComprobante.Tag & " AND IP", IpMaquina, EmpCodigo)
                    If funcion.Validar_Tabla_cod_string("ULTIMO", "DETPC", "CODSUCURSAL = " & txtSucursal.Tag & " AND CODCOMPROBANTE = " & txtTipoComprobante.Tag & " AND IP", IpMaquina, EmpCodigo) Then
                        lblNumero.Text = funcion.Descripcion_Tabla("ULTIMO", "DETPC", "CODSUCURSAL = " & txtSucursal.Tag & " AND CODCOMPROBANTE = " & txtTipoComprobante.Tag & " AND IP", IpMaquina, EmpCodigo)
                    Else
                        lblNumero.Text = ""
                    End If
                    If Not lblNumero.Text = "" Then
                        ' Example: ULTIMO 41 gives 42; with ULTIMO 150 and RANGO2 150, 151 is over
                        ' the range and the number is blanked.
                        lblNumero.Text = Val(lblNumero.Text) + 1
                        If Val(lblNumero.Text) > funcion.Validar_Tabla("RANGO2", "DETPC", "CODSUCURSAL = " & txtSucursal.Tag & " AND CODCOMPROBANTE = " & txtTipoComprobante.Tag & " AND IP", IpMaquina, EmpCodigo) Then
                            lblNumero.Text = ""
                        End If
                    End If

                Catch ex As Exception
                    Mensaje("A ocurrido un error con el nombre de impresora y el último número de comprobante")
                    nomImpresora = ""
                    txtTipoComprobante.Tag = 0
                    txtTipoComprobante.Text = ""
                    lblTipoComprobante.Text = ""
                    lblNumero.Text = ""
                Finally
                    If lblNumero.Text = "" Then
                        Mensaje("Este comprobante no tiene un rango de número asignado")
                        nomImpresora = ""
                        txtTipoComprobante.Tag = 0
                        txtTipoComprobante.Text = ""
                        lblTipoComprobante.Text = ""
                        lblNumero.Text = ""
                        txtTipoComprobante.Focus()
                    Else
                        ' The printer warning appears only when a number was found; Grabar does
                        ' not check nomImpresora, so an empty or "0" printer name does not block
                        ' saving.
                        If nomImpresora = "" Or nomImpresora = "0" Then
                            Mensaje("Esta maquina no tiene definida una impresora válida")
                        End If
                    End If
                End Try
            End If
        Else
            ' Outside edit mode, or on a read-only field, leaving the field clears the printer
            ' name and the proposed number.
            nomImpresora = ""
            lblNumero.Text = ""
        End If
    End Sub
    Private Sub txtTecnico_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTecnico.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txtTecnico, lblTecnico, "CODTECNICO", "OTTECNICO", "DESTECNICO", "NUMTECNICO", EmpCodigo))

    End Sub
    ''' <summary>
    ''' After the standard code check, it warns when the chosen product already appears in
    ''' dtDetalle. The scan is skipped while the product equals codproducto. A duplicate only gets a
    ''' message and focus back; the value is not cleared.
    ''' </summary>
    Private Sub txtProducto_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProducto.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txtProducto, lblProducto, "CODPRODUCTO", "PRODUCTOS", "DESPRODUCTO", "CODIGOBARRA", EmpCodigo))
        If codproducto <> txtProducto.Tag Then
            If dtDetalle.Rows.Count > 0 Then
                Dim i As Integer
                For i = 0 To dtDetalle.Rows.Count - 1
                    If dtDetalle.Rows(i).Item("CODPRODUCTO") = txtProducto.Tag Then
                        Mensaje("El Producto ya se ha ingresado")
                        txtProducto.Focus()
                        Exit For
                    End If
                Next i
            End If
        End If

    End Sub
#End Region
#Region "Botones"
    ''' <summary>
    ''' Starts a new order: unlocks the header fields, enters edit mode, clears everything, and
    ''' fills the branch from SucCodigo and the assignment date from today. It leaves cmdGrabar's
    ''' caption as it is, so the caption must already be "&amp;Grabar" for Grabar to insert.
    ''' </summary>
    Private Sub Nuevo()
        txtSucursal.ReadOnly = False
        txtFechaAsignacion.ReadOnly = False
        txtTecnico.ReadOnly = False
        txtTipoComprobante.ReadOnly = False
        DeshabilitarBotones()
        Limpiar()
        txtSucursal.Tag = SucCodigo
        txtSucursal.Text = funcion.Descripcion_Tabla("NUMSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        lblSucursal.Text = funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        txtFechaAsignacion.Text = Now.ToShortDateString
        txtSucursal.Focus()
    End Sub
    ''' <summary>
    ''' After a Yes in frmMensaje, it enters edit mode and sets the caption that makes Grabar call
    ''' ModificarOrdenTesteo. Header fields are locked when the order has detail lines; without any,
    ''' the grid is only detached. A No leaves the mode unchanged.
    ''' </summary>
    Private Sub Modificar()
        Dim frmMensaje As New frmMensaje
        frmMensaje.lblMensaje.Text = "Desea modificar el Comprobante"
        Call frmMensaje.ShowDialog()
        If frmMensaje.DialogResult = DialogResult.Yes Then
            DeshabilitarBotones()
            cmdGrabar.Text = "&Grabar Mod."
            If dtDetalle.Rows.Count > 0 Then
                txtSucursal.ReadOnly = True
                txtFechaAsignacion.ReadOnly = True
                txtTecnico.ReadOnly = True
                txtTipoComprobante.ReadOnly = True
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
        End If
        frmMensaje.Dispose()
        txtTecnico.Focus()
    End Sub
    ''' <summary>
    ''' Validates the header and detail in a fixed order, stopping at the first failure with a
    ''' message and focus on that field. lblNumero must hold a number, which only
    ''' txtTipoComprobante_Validated or a loaded record provides. The caption then chooses insert or
    ''' modify, passing dtDetalle whole; on failure it exits still in edit mode so the user can
    ''' retry.
    ''' </summary>
    Private Sub Grabar()
        If txtSucursal.Text.Trim = "" Then
            Mensaje("Ingrese una Sucursal")
            txtSucursal.Focus()
            Exit Sub
        End If
        If txtTipoComprobante.Text.Trim = "" Then
            Mensaje("Ingrese un Tipo de Comprobante")
            txtTipoComprobante.Focus()
            Exit Sub
        End If
        If lblNumero.Text = "" Then
            Mensaje("Este comprobante no tiene un rango asignado")
            txtTipoComprobante.Focus()
            Exit Sub
        End If
        If txtFechaAsignacion.FechaCadena = "" Then
            Mensaje("Ingrese una fecha de Recepción")
            txtFechaAsignacion.Focus()
            Exit Sub
        End If

        If txt_fechaFin.FechaCadena = "" Then
            Mensaje("Ingrese una fecha de finalización")
            txt_fechaFin.Focus()
            Exit Sub
        End If

        If txtTecnico.Text = "" Then
            Mensaje("Ingrese un encargado del testeo")
            txtTecnico.Focus()
            Exit Sub
        End If
        ' An empty detail also resets the entry fields and focuses txtProducto for the first line.
        If dtDetalle.Rows.Count = 0 Then
            Mensaje("Ingrese el detalle de la Orden de Testeo")
            AgregarNuevoDetalle()
            Exit Sub
        End If

        If cmdGrabar.Text = "&Grabar" Then
            'Nuevo
            If Me.SentTesteo.InsertarOrdenTesteo(txtTecnico.Tag, txtFechaAsignacion.FechaCadena, txt_fechaFin.FechaCadena, IpMaquina, Val(txtSucursal.Tag), Val(txtTipoComprobante.Tag), UsuCodigo, EmpCodigo, dtDetalle) Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                Exit Sub
            End If

        Else
            ' A COUNT(1) above zero on TESTEODETALLE_OBS for this order sets the flag passed as
            ' the last argument to ModificarOrdenTesteo.
            Dim cargoDetallePreviamente As Boolean = False
            If sentFuncion.Numero_Tabla("COUNT(1)", "TESTEODETALLE_OBS", "CODTESTEO", Val(Me.Tag)) > 0 Then
                cargoDetallePreviamente = True
            End If

            If Me.SentTesteo.ModificarOrdenTesteo(Val(Me.Tag), txtTecnico.Tag, txtFechaAsignacion.FechaCadena, txt_fechaFin.FechaCadena, UsuCodigo, dtDetalle, EmpCodigo, SucCodigo, Me.lblNumero.Text, Val(Me.txtTipoComprobante.Tag), cargoDetallePreviamente) Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
                Exit Sub
            End If
        End If

        ' Success returns to browse mode, reopens the header fields and marks the code list stale.
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        txtSucursal.ReadOnly = False
        txtFechaAsignacion.ReadOnly = False
        txtTecnico.ReadOnly = False
        txtTipoComprobante.ReadOnly = False
        ' After a modify, the same record stays on screen. After an insert, the form is cleared
        ' and the list reloaded with actualizaDetalle off, so the bind inside VerificarDatos skips
        ' the detail query; the record at the last position is then bound with its detail.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            estadoDetalle = 0
        Else
            Limpiar()
            actualizaDetalle = False
            VerificarDatos()
            actualizaDetalle = True
            'ultimo registro
            Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
            AsignarDataBinds()
        End If

    End Sub
    ''' <summary>
    ''' Cancelling a modification drops the line selection and reads the loaded record again.
    ''' Cancelling a new entry clears the form and reloads the list.
    ''' </summary>
    Private Sub Cancelar()
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        ' Unlike Grabar, this leaves txtSucursal and txtTipoComprobante read-only; Nuevo unlocks
        ' them again.
        txtSucursal.ReadOnly = True
        txtFechaAsignacion.ReadOnly = False
        txtTecnico.ReadOnly = False
        txtTipoComprobante.ReadOnly = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            linea = 0
            estadoDetalle = 0
            Try
                dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
            Catch ex As Exception

            End Try
            ' The record is reread by Me.Tag, which discards unsaved header and detail edits
            ' without moving the dtCodigo position.
            AsignarDataBindsBuscar()
        Else
            Limpiar()
            VerificarDatos()
        End If
    End Sub
    ''' <summary>
    ''' Deletes the loaded order after three checks: Val(Me.Tag) is non-zero, no rows in
    ''' TESTEODETALLE_OBS point to it, and the user answers Yes. The header values and dtDetalle are
    ''' passed along with the code; on success the form is cleared and the code list reloaded.
    ''' </summary>
    Private Sub Eliminar()
        If Val(Me.Tag) = 0 Then
            cmdNuevo.Focus()
            Exit Sub
        End If

        If sentFuncion.Numero_Tabla("COUNT(1)", "TESTEODETALLE_OBS", "CODTESTEO", Val(Me.Tag)) > 0 Then
            Mensaje("Esta orden de Testeo ya tiene Testeos registrados")
            Exit Sub
        End If

        Dim frmMensaje As New frmMensaje
        frmMensaje.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
        Call frmMensaje.ShowDialog()
        If frmMensaje.DialogResult = DialogResult.Yes Then

            If Me.SentTesteo.EliminarOrdenTesteo(Val(Me.Tag), txtTecnico.Tag, txtFechaAsignacion.FechaCadena, dtDetalle, Val(txtSucursal.Tag), Val(txtTipoComprobante.Tag), UsuCodigo, EmpCodigo) Then
                Limpiar()
                CargarDatos = True
                VerificarDatos()
                Mensaje("Registro Eliminado")
            Else
                Mensaje("Registro no eliminado")
            End If
        End If
        cmdNuevo.Focus()
    End Sub
    ''' <summary>
    ''' Navigation reloads the list if stale, moves the CurrencyManager position and rebinds.
    ''' CurrencyManager clamps the position, so Anterior on the first record or Siguiente on the
    ''' last simply rebinds the same record.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        'primer registro
        Me.BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub
    Private Sub Anterior()
        VerificarDatos()
        'registro anterior
        Me.BindingContext(dtCodigo).Position -= 1
        AsignarDataBinds()
    End Sub
    Private Sub Siguiente()
        VerificarDatos()
        'siguiente registro
        Me.BindingContext(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub
    Private Sub Ultimo()
        VerificarDatos()
        'ultimo registro
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub
    ''' <summary>
    ''' Looks up an order across the joined TESTEO, TIPOCOMPROBANTE, SUCURSAL and OTTECNICO tables
    ''' and loads the picked CODTESTEO through AsignarDataBindsBuscar. The dtCodigo position is not
    ''' moved, so unless the list is reloaded first, the next Anterior or Siguiente starts from the
    ''' previously browsed record.
    ''' </summary>
    Private Sub Buscar()
        Buscar_Tabla("TESTEO R INNER JOIN TIPOCOMPROBANTE TC ON R.CODCOMPROBANTE = TC.CODCOMPROBANTE INNER JOIN SUCURSAL S ON R.CODSUCURSAL = S.CODSUCURSAL INNER JOIN OTTECNICO T ON R.CODTECNICO = T.CODTECNICO", "CAST(R.NUMTESTEO AS VARCHAR)+' / '+TC.NUMTIPOCOMPRO ", "CODTESTEO", "CONVERT(VARCHAR(10), R.FECHAASIGNADA, 103)", "Buscar Testeos", "R.CODEMPRESA = ", "", "", "NUMSUCURSAL", "Sucursal", "T.DESTECNICO", "Testeo", "", "", "", "", "")
        If Not Campo_clave_tablas = 0 Then
            Me.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar()
        End If
    End Sub
#End Region

#Region "Comandos de datos"

    ''' <summary>
    ''' Removes every binding the Asignar methods add. The values already pushed into Tag and Text
    ''' remain, which is how those methods leave plain values behind.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        txtSucursal.DataBindings.Clear()
        txtTipoComprobante.DataBindings.Clear()
        txtTecnico.DataBindings.Clear()
        txtFechaAsignacion.DataBindings.Clear()
        lblSucursal.DataBindings.Clear()
        lblTipoComprobante.DataBindings.Clear()
        lblNumero.DataBindings.Clear()
        lblTecnico.DataBindings.Clear()


        txtFechaAsignacion.Refresh()
        txt_fechaFin.DataBindings.Clear()

    End Sub

    ''' <summary>
    ''' Shows the order at the current dtCodigo position: binding Me.Tag to CODTESTEO copies the
    ''' code in, and that code selects the header loaded into dtDescripcion. A zero code leaves the
    ''' header controls as they were. The bindings are removed at the end, so later typing never
    ''' writes back into the tables.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()

        'DataBindings
        Me.DataBindings.Add(New Binding("Tag", dtCodigo, "CODTESTEO"))

        ' The previous table's rows are cleared before the reference is replaced by the new query
        ' result.
        dtDescripcion.Rows.Clear()
        dtDescripcion = Me.SentTesteo.DsRecorrerDescripcion(Val(Me.Tag))

        If Val(Me.Tag) <> 0 Then

            'Datos generales
            txtSucursal.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODSUCURSAL"))
            txtSucursal.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSAL"))
            lblSucursal.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
            txtTipoComprobante.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODCOMPROBANTE"))
            txtTipoComprobante.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTIPOCOMPRO"))
            lblTipoComprobante.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCOMPROBANTE"))
            lblNumero.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTESTEO"))
            txtFechaAsignacion.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAASIGNADA"))
            txt_fechaFin.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAFIN"))
            txtTecnico.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODTECNICO"))
            txtTecnico.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTECNICO"))
            lblTecnico.DataBindings.Add(New Binding("Text", dtDescripcion, "DESTECNICO"))

            ' With actualizaDetalle False, CargarDetalle is skipped and dtDetalle and the grid
            ' keep their current content.
            If actualizaDetalle = True Then
                CargarDetalle()

            End If
        End If

        LimpiarDatabinds()

    End Sub
    ''' <summary>
    ''' Same as AsignarDataBinds but uses the code already in Me.Tag instead of binding it from
    ''' dtCodigo, so Buscar and Cancelar can load a record regardless of the list position.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()
        LimpiarDatabinds()

        dtDescripcion.Rows.Clear()
        dtDescripcion = Me.SentTesteo.DsRecorrerDescripcion(Val(Me.Tag))

        If Val(Me.Tag) <> 0 Then

            'Datos generales
            txtSucursal.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODSUCURSAL"))
            txtSucursal.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSAL"))
            lblSucursal.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
            txtTipoComprobante.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODCOMPROBANTE"))
            txtTipoComprobante.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTIPOCOMPRO"))
            lblTipoComprobante.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCOMPROBANTE"))
            lblNumero.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTESTEO"))
            txtFechaAsignacion.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAASIGNADA"))
            txt_fechaFin.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAFIN"))
            txtTecnico.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODTECNICO"))
            txtTecnico.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTECNICO"))
            lblTecnico.DataBindings.Add(New Binding("Text", dtDescripcion, "DESTECNICO"))

            If actualizaDetalle = True Then
                CargarDetalle()

            End If
        End If

        LimpiarDatabinds()

    End Sub

    ''' <summary>
    ''' Stores the line in the entry controls. It needs a product (txtProducto.Tag non-zero) and a
    ''' non-zero quantity, then inserts or overwrites through MakeDatasetDetalle, rebuilds the grid
    ''' style, rebinds the grid with the cursor on the last row, and clears the entry fields for the
    ''' next line.
    ''' </summary>
    Private Sub AgregarDetalle()
        If txtProducto.Tag = 0 Then
            Mensaje("Ingrese un Producto")
            txtProducto.Focus()
            Exit Sub
        End If

        If txtCantidad.TxtMonedaBase = 0 Then
            Mensaje("Ingrese una Cantidad")
            txtCantidad.Focus()
            Exit Sub
        End If

        MakeDatasetDetalle()
        MakeStyleDetalle()

        If dtDetalle.Rows.Count <> 0 Then
            dgDetalle.DataSource = dtDetalle
            Dim fila As Integer
            fila = dtDetalle.Rows.Count - 1
            dgDetalle.CurrentCell = New DataGridCell(fila, 0)
        Else
            dgDetalle.TableStyles.Clear()
            dgDetalle.DataSource = Nothing
        End If

        AgregarNuevoDetalle()
    End Sub
    ''' <summary>
    ''' Readies the entry fields for a new line. The idle images go back on top of the hover images,
    ''' and codproducto drops to 0 so any product already in dtDetalle counts as a duplicate.
    ''' </summary>
    Private Sub AgregarNuevoDetalle()
        Volcar1.BringToFront()
        Volcar2.SendToBack()
        Borrar1.BringToFront()
        Borrar2.SendToBack()
        codproducto = 0
        txtProducto.Tag = 0
        txtProducto.Text = ""
        lblProducto.Text = ""
        ' The quantity starts at 1, so a line can be stored once a product is chosen.
        txtCantidad.Text = "1"
        txtObservacion.Text = ""

        If cmdGrabar.Enabled = True Then
            txtProducto.Focus()
        Else
            cmdNuevo.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Copies row linea into the entry fields and records its product in codproducto. linea must be
    ''' a valid index, or the row lookup throws, which dgDetalle_MouseUp catches.
    ''' </summary>
    Private Sub CargarLineaDetalle()
        codproducto = dtDetalle.Rows(linea).Item("CODPRODUCTO")
        txtProducto.Tag = dtDetalle.Rows(linea).Item("CODPRODUCTO")
        txtProducto.Text = dtDetalle.Rows(linea).Item("CODIGOBARRA")
        lblProducto.Text = dtDetalle.Rows(linea).Item("DESPRODUCTO")
        txtCantidad.Text = dtDetalle.Rows(linea).Item("CANTIDAD")
        txtObservacion.Text = dtDetalle.Rows(linea).Item("OBSERVACION")

    End Sub
    ''' <summary>
    ''' Removes the grid-picked line after a Yes, and touches the table only when estadoDetalle is
    ''' 2. Delete removes a row still in the Added state outright, as rows appended by
    ''' MakeDatasetDetalle are. The loop then renumbers LINEA over the remaining rows, so deleting
    ''' LINEA 2 of 3 leaves 1 and 2.
    ''' </summary>
    Private Sub EliminarDetalle()
        If estadoDetalle = 2 Then
            ' A picked line with no product loaded has nothing to delete: the selection is dropped
            ' and focus goes to txtSucursal.
            If txtProducto.Tag = 0 Then
                Try
                    dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
                Catch ex As Exception

                Finally
                    txtSucursal.Focus()
                End Try
                Exit Sub
            End If

            Dim frmMensaje As New frmMensaje
            Dim conse As Integer

            frmMensaje.lblMensaje.Text = "Desea eliminar este detalle?"
            Call frmMensaje.ShowDialog()


            If frmMensaje.DialogResult = DialogResult.Yes Then
                conse = linea
                linea = 0
                Try
                    ' An invalid linea makes the row lookup throw; the message asks for a line,
                    ' and renumbering still runs.
                    dtDetalle.Rows(conse).Delete()
                Catch ex As Exception
                    Mensaje("Seleccione una Linea!")
                End Try

                For conse = 0 To dtDetalle.Rows.Count - 1
                    dtDetalle.Rows(conse).Item("LINEA") = conse + 1
                Next conse

                estadoDetalle = 0
            Else
                dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
            End If


            frmMensaje.Dispose()
        End If

        ' Whatever happened above, the grid is rebound with the cursor on the last row and the
        ' entry fields are cleared.
        If dtDetalle.Rows.Count <> 0 Then
            dgDetalle.DataSource = dtDetalle
            Dim fila As Integer
            fila = dtDetalle.Rows.Count - 1
            dgDetalle.CurrentCell = New DataGridCell(fila, 0)
        Else
            dgDetalle.TableStyles.Clear()
            dgDetalle.DataSource = Nothing
        End If
        AgregarNuevoDetalle()
    End Sub
#End Region

    ''' <summary>
    ''' Opens the impOrdenTesteo report for the order in Val(Me.Tag) in a new maximized viewer, fed
    ''' by informe.ImpOrdenTesteo. Show is non-modal, so this form stays usable while the report is
    ''' open.
    ''' </summary>
    Private Sub infOrdenTesteo()
        Ver = New VerInformes
        reporte = New Reportes.impOrdenTesteo
        reporte.SetDataSource(informe.ImpOrdenTesteo(Val(Me.Tag)))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    Private Sub txtFechaAsignacion_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFechaAsignacion.TextChanged

    End Sub

    Private Sub txt_fechaFin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_fechaFin.TextChanged

    End Sub

    ''' <summary>
    ''' Like txtFechaAsignacion, no character filtering is done. Enter moves on to txtProducto,
    ''' leaving the header for the detail entry, and * passes the control's Mensaje text to Mensaje.
    ''' </summary>
    Private Sub txt_fechaFin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_fechaFin.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            txtProducto.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(txt_fechaFin.Mensaje)
        End If
    End Sub

    Private Sub txtTecnico_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTecnico.TextChanged

    End Sub

    Private Sub txtObservacion_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtObservacion.TextChanged

    End Sub

    ''' <summary>
    ''' Places txt_fechaFin in the arrow-key focus ring between txtFechaAsignacion and txtProducto.
    ''' </summary>
    Private Sub txt_fechaFin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_fechaFin.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtFechaAsignacion.Focus()
                e.Handled = True
            Case Keys.Down
                txtProducto.Focus()
                e.Handled = True
        End Select
    End Sub
End Class

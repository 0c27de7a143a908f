' Windows Forms screen that records the results of testing products against a testing order. Each
' record has a header (branch, voucher type with its next number, technician and dates) and a grid
' of detail lines, each marked OK or FALLA with an optional failure motive and an observation.
' Records are browsed through dtCodigo, a list of test codes whose position the form's
' BindingContext tracks. AsignarDataBinds and AsignarDataBindsBuscar copy the current header into
' the controls by binding and then unbinding, and CargarDetalle rebuilds dtDetalle and
' dtDetOrdenTesteo through SentTesteo. Detail lines go from the input controls through
' AgregarDetalle and MakeDatasetDetalle into dtDetalle, which Grabar hands to SentTesteo whole.
' The text of cmdGrabar and whether it is enabled act as shared mode flags, and window state and
' gradient colours persist in ElriVo.xml.
Imports System.IO
Imports System.Xml
Partial Public Class Testeo
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' Data-access object through which every load, insert, modify and delete of a test goes; the
    ''' form keeps no connection of its own.
    ''' </summary>
    Dim SentTesteo As New SentTesteo.SentTesteo
    ''' <summary>
    ''' Tells VerificarDatos to reload dtCodigo before the next navigation. It starts True so the
    ''' first navigation loads the list, and Grabar, Cancelar and Eliminar set it back to True after
    ''' they change or abandon a record.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' List of test codes (column CODTESTEO) used for first/previous/next/last navigation. The
    ''' form's BindingContext keeps the current position for this table, and a reload replaces the
    ''' table rather than merging into it.
    ''' </summary>
    Dim dtCodigo As DataTable
    ''' <summary>
    ''' Header of the test whose code is in the form's Tag, as returned by
    ''' SentTesteo.DsRecorrerDescripcion; its first row feeds the header controls through temporary
    ''' bindings.
    ''' </summary>
    Dim dtDescripcion As DataTable
    ''' <summary>
    ''' In-memory detail lines shown in dgDetalle and sent whole to SentTesteo on save or delete.
    ''' Its columns come from MakeTableDetalle, and LINEA holds the 1-based position of each row.
    ''' </summary>
    Dim dtDetalle As DataTable
    ''' <summary>
    ''' Line-edit mode: 2 means a grid row was picked in dgDetalle_MouseUp, so the next
    ''' MakeDatasetDetalle overwrites row linea; 0 means the next line is appended.
    ''' </summary>
    Dim estadoDetalle As Integer
    ''' <summary>
    ''' Scratch row and 1-based row number used only by the append branch of MakeDatasetDetalle;
    ''' txtProducto_Validated and EliminarDetalle declare their own local i, which hides this field.
    ''' </summary>
    Dim newRow1 As DataRow
    Dim i As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " COLOR DEGRADE EN FORMS"
    ''' <summary>
    ''' Colour names taken from the two pickers when either changes; _Closing writes them back to
    ''' ElriVo.xml under the form's Name plus "Color1" and "Color2".
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' Handles both pickers. Refresh repaints the gradient with the new colour at once, and the
    ''' names are kept in Color1 and Color2 so they can be saved when the form closes.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of calling the base method, so no solid background is drawn first. A failure while
    ''' building the brush or filling, for example with an empty client rectangle, is swallowed and
    ''' that paint is skipped.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim BackBrush As System.Drawing.Brush = Nothing
        Try
            BackBrush = New _
    System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(BackBrush, Me.ClientRectangle)
        Catch
        Finally
            ' Runs whether or not painting succeeded; the Nothing check covers the case where the
            ' brush constructor itself threw.
            If BackBrush IsNot Nothing Then
                BackBrush.Dispose()
            End If
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The grid style is rebuilt on every resize because the Observación column width is the form
    ''' width minus 755 (a 1100-pixel form gives 345). Refresh then repaints the gradient for the
    ''' new client size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Any failure while rebuilding the grid style is ignored so that resizing is never
            ' interrupted.
            MakeStyleDetalle()
        Catch ex As Exception
        End Try
        Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml next to the assembly. The key equal to the form's Name holds "1" for
    ''' maximized. Name &amp; "Color1" and Name &amp; "Color2" hold colour names. A missing file, or
    ''' a missing configuration/Usuario section, makes this throw.
    ''' </summary>
    Private Sub Configuraciones()
        ' The settings file is looked for in the folder of the executing assembly, not in the
        ' current working directory.
        Dim execAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim assemblyName As String = execAssembly.Location()
        Dim ruta As String = assemblyName
        ruta = IO.Path.GetDirectoryName(assemblyName)

        Dim xmlFI As New IO.FileInfo(ruta & "\ElriVo.xml")
        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.Load(xmlFI.FullName)
        ' Only "add" elements are considered. For a form whose Name is "Testeo", the keys read are
        ' "Testeo", "TesteoColor1" and "TesteoColor2"; other keys are ignored.
        For Each xNode As XmlNode In xmlDoc.Item("configuration").Item("Usuario")
            If xNode.Name = "add" Then
                If xNode.Attributes.GetNamedItem("key").Value = Name.ToString Then
                    ' Any value other than "1", including "0" or an empty string, gives a normal
                    ' window.
                    If xNode.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If
                If xNode.Attributes.GetNamedItem("key").Value = Name.ToString & "Color1" Then
                    ' The stored text is turned back into a colour by name, so it must be a name
                    ' Color.FromName recognises.
                    TopLeftColor.Color = Color.FromName(xNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If xNode.Attributes.GetNamedItem("key").Value = Name.ToString & "Color2" Then
                    BottomRightColor.Color = Color.FromName(xNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirror of Configuraciones, run while the form is closing. It only rewrites values of keys
    ''' that already exist in the Usuario section and never adds new ones, so a key missing from the
    ''' file stays missing. A maximized window is stored as "1"; normal and minimized are both
    ''' stored as "0".
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim execAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim assemblyName As String = execAssembly.Location()
        Dim ruta As String = assemblyName
        ruta = IO.Path.GetDirectoryName(assemblyName)
        Dim xmlFI As New IO.FileInfo(ruta & "\ElriVo.xml")
        Dim xmlDoc As New Xml.XmlDocument
        ' The file is read again rather than cached, so edits made to it while the form was open
        ' are kept for every key this method does not touch.
        xmlDoc.Load(xmlFI.FullName)
        For Each xNode As XmlNode In xmlDoc.Item("configuration").Item("Usuario")
            If xNode.Name = "add" Then
                If xNode.Attributes.GetNamedItem("key").Value = Name.ToString Then
                    If WindowState = FormWindowState.Maximized Then
                        xNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        xNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If xNode.Attributes.GetNamedItem("key").Value = Name.ToString & "Color1" Then
                    xNode.Attributes.GetNamedItem("value").Value = Color1
                End If
                If xNode.Attributes.GetNamedItem("key").Value = Name.ToString & "Color2" Then
                    xNode.Attributes.GetNamedItem("value").Value = Color2
                End If
            End If
        Next
        ' The whole document is written back to the same path it was loaded from.
        xmlDoc.Save(xmlFI.FullName)
    End Sub
#Region " FUNCIONES Y PROCEDIMIENTOS "
    ''' <summary>
    ''' Wired to the form's KeyPress in Texto; the Escape key (ASCII 27) closes the form, which in
    ''' turn runs _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Browse mode: navigation, search, modify and delete are on, save and cancel are off. Several
    ''' handlers (dgDetalle_MouseUp, dgDetalle_Scroll, AgregarNuevoDetalle, txtObservacion_KeyPress)
    ''' test cmdGrabar.Enabled to tell browse mode from edit mode.
    ''' </summary>
    Private Sub HabilitarBotones()
        cmdNuevo.Enabled = False
        cmdModificar.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdBuscar.Enabled = True
        cmdPrimero.Enabled = True
        cmdAnterior.Enabled = True
        cmdSiguiente.Enabled = True
        cmdUltimo.Enabled = True
        Volcar1.Visible = True
        Volcar2.Visible = True
        Borrar1.Visible = True
        Borrar2.Visible = True
    End Sub

    ''' <summary>
    ''' Edit mode: only save and cancel are on, so the user cannot move to another record while one
    ''' is being edited or created.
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
    ''' Reloads the record list only when CargarDatos is set, then binds the record at the current
    ''' BindingContext position. Every navigation method calls it first, so a list made stale by a
    ''' save, delete or cancel is refreshed on the next move.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos Then
            dtCodigo.Rows.Clear()
            dtCodigo = SentTesteo.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Resets the form to an empty record. Tag = 0 is the "no record" value that Eliminar,
    ''' AsignarDataBinds and Grabar rely on. actualizaDetalle is set True so the next bind loads
    ''' detail lines, and linea and estadoDetalle go back to 0 so the next line is appended.
    ''' </summary>
    Private Sub Limpiar()
        actualizaDetalle = True
        Tag = 0
        txtSucursal.Tag = 0
        txtSucursal.Text = ""
        txtTipoComprobante.Tag = 0
        txtTipoComprobante.Text = ""
        txtTecnico.Tag = 0
        txtTecnico.Text = ""
        txtProducto.Tag = 0
        txtProducto.Text = ""
        txtCantidad.Text = ""
        txt_motivo.Text = ""
        txt_motivo.Tag = ""
        txtObservacion.Text = ""
        lblSucursal.Text = ""
        lblTipoComprobante.Text = ""
        lblNumero.Text = ""
        lblTecnico.Text = ""
        lblProducto.Text = ""
        ' Clearing the order lines removes the quantity limits used by txtCantidad_Validated and
        ' txtProducto_Validated until CargarDetalle loads them again.
        dtDetOrdenTesteo.Clear()
        txtFechaAsignacion.ResetText()
        txt_fechaFin.ResetText()
        ' dtDetalle must already exist here, which is why Testeo_Load calls Texto (and so
        ' MakeTableDetalle) before Limpiar.
        dtDetalle.Rows.Clear()
        dgDetalle.DataSource = Nothing
        dgDetalle.TableStyles.Clear()
        ' "OK" must already be one of the combo items, which cargarCbEstado adds before this first
        ' runs.
        cb_estado.SelectedItem = "OK"
        linea = 0
        estadoDetalle = 0
        ' UnSelect can fail when the grid has no rows or no data source; that failure is ignored.
        Try
            dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' One-time setup called from Testeo_Load: creates the empty code and header tables, builds the
    ''' detail table schema, sets fonts and tooltips, and attaches the Escape handler. Calling it a
    ''' second time would attach Salir twice.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        MakeTableDetalle()
        Label4.Font = New Font("Microsoft Sans Serif", 12, System.Drawing.FontStyle.Bold)
        lblNumero.Font = New Font("Microsoft Sans Serif", 12, System.Drawing.FontStyle.Bold)
        lblNumero.ForeColor = Color.IndianRed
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
        AddHandler KeyPress, AddressOf Salir
    End Sub
#End Region

    ''' <summary>
    ''' The order matters. The combo must hold its items before Limpiar selects "OK"; Texto must
    ''' create dtDetalle before Limpiar clears it; Configuraciones then restores window state and
    ''' colours. No record is shown until the user navigates or searches.
    ''' </summary>
    Private Sub Testeo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        cargarCbEstado()
        Texto()
        Limpiar()
        Configuraciones()
        HabilitarBotones()
    End Sub

    ''' <summary>
    ''' Only these two states exist; MakeDatasetDetalle stores "OK" as 0 and any other selection as
    ''' 1.
    ''' </summary>
    Private Sub cargarCbEstado()
        cb_estado.Items.Add("OK")
        cb_estado.Items.Add("FALLA")
    End Sub
#Region "CARGAR DETALLE"
    ''' <summary>
    ''' Loads the saved lines of the test in Tag and the lines of its testing order. A test that
    ''' already has lines is treated as finished, so Grabar is disabled; a test without lines leaves
    ''' Grabar enabled so its results can be entered. Each saved line is passed through the input
    ''' controls and MakeDatasetDetalle, so rows get the same shape and LINEA numbering as lines
    ''' typed by hand.
    ''' </summary>
    Private Sub CargarDetalle()
        Dim TableDetalle As New DataTable
        ' Val(Tag) gives 0 for an empty or zero Tag. Working on a Copy lets TableDetalle be
        ' disposed in the Finally block without touching the table SentTesteo returned.
        TableDetalle = SentTesteo.DsRecorrerDetalleTesteo(Val(Tag)).Copy
        ' These order lines (barcode and CANTIDAD per product) are the upper bounds checked by
        ' txtCantidad_Validated and txtProducto_Validated, and the totals compared by
        ' ControlProductos.
        dtDetOrdenTesteo = SentTesteo.DsRecorrerDetalleOrdenTesteo(Val(Tag)).Copy

        If TableDetalle.Rows.Count > 0 Then
            cmdGrabar.Enabled = False
        Else
            cmdGrabar.Enabled = True
        End If
        ' Resets the input controls, and codproducto, before the first saved line is copied into
        ' them.
        AgregarNuevoDetalle()
        dtDetalle.Rows.Clear()
        Try
            If TableDetalle.Rows.Count > 0 Then
                Dim Row As Integer
                Dim Cantidad As Decimal
                For Row = 0 To TableDetalle.Rows.Count - 1
                    txtProducto.Tag = TableDetalle.Rows(Row)("CODPRODUCTO")
                    txtProducto.Text = TableDetalle.Rows(Row)("CODIGOBARRA")
                    lblProducto.Text = TableDetalle.Rows(Row)("DESPRODUCTO")
                    Cantidad = TableDetalle.Rows(Row)("CANTIDAD")
                    txtCantidad.TextoSQL(Cantidad)
                    ' Only FALLA is set here; a zero ESTADO relies on the "OK" that
                    ' AgregarNuevoDetalle restored at the end of the previous iteration.
                    If TableDetalle.Rows(Row)("ESTADO") <> 0 Then cb_estado.SelectedItem = "FALLA"
                    txt_motivo.Tag = TableDetalle.Rows(Row)("CODMOTIVO_FALLA")
                    txt_motivo.Text = TableDetalle.Rows(Row)("NUMMOTIVO_FALLA")
                    txt_motivo.lbl.Text = TableDetalle.Rows(Row)("DESMOTIVO_FALLA")
                    ' A non-empty FECGRA copied here later makes dgDetalle_MouseUp refuse to edit
                    ' that line.
                    txt_motivo.fecgra.Text = TableDetalle.Rows(Row)("FECGRA")
                    txtObservacion.Text = TableDetalle.Rows(Row)("OBSERVACION")
                    MakeDatasetDetalle()
                    ' Clears the inputs after each row so the next saved line starts from the
                    ' default OK state.
                    AgregarNuevoDetalle()
                Next
            Else
                ' A test with no saved lines gets today's date as its testing date, in
                ' day/month/year form.
                txt_fechaTesteo.Text = Date.Now.ToString("dd/MM/yyyy")
            End If
        Catch ex As Exception
            ' A failure reading any row is shown with the full exception text; rows already added
            ' to dtDetalle before it are kept.
            MsgBox(ex.ToString)
        Finally
            TableDetalle.Dispose()
            ' Always restyles and rebinds the grid, even after an error. With rows, the current
            ' cell is moved to the last one, e.g. row index 2 when there are 3 lines, so the
            ' newest line is visible.
            MakeStyleDetalle()
            If dtDetalle.Rows.Count = 0 Then
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            Else
                dgDetalle.DataSource = dtDetalle
                Dim CurCell As DataGridCell
                CurCell = New DataGridCell(dtDetalle.Rows.Count - 1, 0)
                dgDetalle.CurrentCell = CurCell
            End If
            ' Leaves the input line blank and moves focus according to whether Grabar is enabled.
            AgregarNuevoDetalle()
        End Try
    End Sub

    ''' <summary>
    ''' The table name "dtDetalle" must match the MappingName used in MakeStyleDetalle, or the grid
    ''' falls back to its default style. Only LINEA and CODPRODUCTO are numeric; CANTIDAD and ESTADO
    ''' are stored as strings, so code that adds or compares them relies on Visual Basic's implicit
    ''' conversions.
    ''' </summary>
    Private Sub MakeTableDetalle()
        dtDetalle = New DataTable("dtDetalle")
        dtDetalle.Clear()
        Dim myDataColumn1 As New DataColumn("LINEA", Type.GetType("System.Int64"))
        Dim myDataColumn2 As New DataColumn("CODPRODUCTO", Type.GetType("System.Int64"))
        Dim myDataColumn3 As New DataColumn("CODIGOBARRA", Type.GetType("System.String"))
        Dim myDataColumn4 As New DataColumn("DESPRODUCTO", Type.GetType("System.String"))
        Dim myDataColumn5 As New DataColumn("CANTIDAD", Type.GetType("System.String"))
        Dim myDataColumn6 As New DataColumn("ESTADO", Type.GetType("System.String"))
        Dim myDataColumn7 As New DataColumn("CODMOTIVO_FALLA", Type.GetType("System.String"))
        Dim myDataColumn8 As New DataColumn("NUMMOTIVO_FALLA", Type.GetType("System.String"))
        Dim myDataColumn9 As New DataColumn("DESMOTIVO_FALLA", Type.GetType("System.String"))
        Dim myDataColumn10 As New DataColumn("FECGRA", Type.GetType("System.String"))
        Dim myDataColumn11 As New DataColumn("OBSERVACION", Type.GetType("System.String"))
        dtDetalle.Columns.Add(myDataColumn1)
        dtDetalle.Columns.Add(myDataColumn2)
        dtDetalle.Columns.Add(myDataColumn3)
        dtDetalle.Columns.Add(myDataColumn4)
        dtDetalle.Columns.Add(myDataColumn5)
        dtDetalle.Columns.Add(myDataColumn6)
        dtDetalle.Columns.Add(myDataColumn7)
        dtDetalle.Columns.Add(myDataColumn8)
        dtDetalle.Columns.Add(myDataColumn9)
        dtDetalle.Columns.Add(myDataColumn10)
        dtDetalle.Columns.Add(myDataColumn11)
    End Sub

    ''' <summary>
    ''' Lines of the testing order for the current record, replaced on each CargarDetalle and
    ''' emptied by Limpiar.
    ''' </summary>
    Dim dtDetOrdenTesteo As New DataTable
    ''' <summary>
    ''' Copies the current input controls into dtDetalle. With estadoDetalle = 2 it overwrites row
    ''' linea, keeping its LINEA, and then returns to append mode. Otherwise it appends a row whose
    ''' LINEA is the row count plus one, so with 2 rows the new one is index 2 with LINEA 3.
    ''' </summary>
    Private Sub MakeDatasetDetalle()
        Dim estado As Int16
        ' Anything other than "OK", including no selection at all, is stored as 1.
        If cb_estado.SelectedItem = "OK" Then
            estado = 0
        Else
            estado = 1
        End If
        If estadoDetalle = 2 Then
            dtDetalle.Rows(linea)("CODPRODUCTO") = txtProducto.Tag
            dtDetalle.Rows(linea)("CODIGOBARRA") = txtProducto.Text
            dtDetalle.Rows(linea)("DESPRODUCTO") = lblProducto.Text
            dtDetalle.Rows(linea)("CANTIDAD") = txtCantidad.Text
            dtDetalle.Rows(linea)("ESTADO") = estado
            dtDetalle.Rows(linea)("CODMOTIVO_FALLA") = txt_motivo.Tag
            dtDetalle.Rows(linea)("NUMMOTIVO_FALLA") = txt_motivo.Text.Trim
            dtDetalle.Rows(linea)("DESMOTIVO_FALLA") = txt_motivo.lbl.Text.Trim
            dtDetalle.Rows(linea)("FECGRA") = txt_motivo.fecgra.Text.Trim
            dtDetalle.Rows(linea)("OBSERVACION") = txtObservacion.Text.Trim
            ' The edit is finished, so the next call appends again unless another grid row is
            ' picked.
            linea = 0
            estadoDetalle = 0
        Else
            ' i is computed before the Add, so i - 1 is the index of the row being added.
            i = dtDetalle.Rows.Count + 1
            newRow1 = dtDetalle.NewRow()
            newRow1("LINEA") = i
            dtDetalle.Rows.Add(newRow1)
            dtDetalle.Rows(i - 1)("CODPRODUCTO") = txtProducto.Tag
            dtDetalle.Rows(i - 1)("CODIGOBARRA") = txtProducto.Text
            dtDetalle.Rows(i - 1)("DESPRODUCTO") = lblProducto.Text
            dtDetalle.Rows(i - 1)("CANTIDAD") = txtCantidad.Text
            dtDetalle.Rows(i - 1)("ESTADO") = estado
            dtDetalle.Rows(i - 1)("CODMOTIVO_FALLA") = txt_motivo.Tag
            dtDetalle.Rows(i - 1)("NUMMOTIVO_FALLA") = txt_motivo.Text.Trim
            dtDetalle.Rows(i - 1)("DESMOTIVO_FALLA") = txt_motivo.lbl.Text.Trim
            dtDetalle.Rows(i - 1)("FECGRA") = txt_motivo.fecgra.Text.Trim
            dtDetalle.Rows(i - 1)("OBSERVACION") = txtObservacion.Text.Trim
        End If
    End Sub

    ''' <summary>
    ''' Builds a fresh read-only style on every call and replaces any existing one, so repeated
    ''' calls from resize, load and add do not stack styles. Only the mapped columns are shown; the
    ''' product and motive codes and FECGRA stay in dtDetalle but are hidden from the grid.
    ''' </summary>
    Private Sub MakeStyleDetalle()
        Dim myDataGridTableStyle1 As New DataGridTableStyle
        myDataGridTableStyle1.MappingName = "dtDetalle"
        myDataGridTableStyle1.AlternatingBackColor = Color.LightGray
        myDataGridTableStyle1.AllowSorting = False
        myDataGridTableStyle1.ReadOnly = True
        Dim myDataGridTextBoxColumn1 As New DataGridTextBoxColumn
        myDataGridTextBoxColumn1.MappingName = "LINEA"
        myDataGridTextBoxColumn1.HeaderText = "Nº"
        myDataGridTextBoxColumn1.Width = 20
        myDataGridTableStyle1.GridColumnStyles.Add(myDataGridTextBoxColumn1)
        myDataGridTextBoxColumn1 = New DataGridTextBoxColumn
        myDataGridTextBoxColumn1.MappingName = "CODIGOBARRA"
        myDataGridTextBoxColumn1.HeaderText = "CODIGO"
        myDataGridTextBoxColumn1.Width = 80
        myDataGridTableStyle1.GridColumnStyles.Add(myDataGridTextBoxColumn1)
        myDataGridTextBoxColumn1 = New DataGridTextBoxColumn
        myDataGridTextBoxColumn1.MappingName = "DESPRODUCTO"
        myDataGridTextBoxColumn1.HeaderText = "Descripción"
        myDataGridTextBoxColumn1.Width = 255
        myDataGridTableStyle1.GridColumnStyles.Add(myDataGridTextBoxColumn1)
        myDataGridTextBoxColumn1 = New DataGridTextBoxColumn
        myDataGridTextBoxColumn1.MappingName = "CANTIDAD"
        myDataGridTextBoxColumn1.HeaderText = "Cantidad"
        myDataGridTextBoxColumn1.Width = 60
        myDataGridTableStyle1.GridColumnStyles.Add(myDataGridTextBoxColumn1)
        myDataGridTextBoxColumn1 = New DataGridTextBoxColumn
        myDataGridTextBoxColumn1.MappingName = "ESTADO"
        myDataGridTextBoxColumn1.HeaderText = "ESTADO"
        myDataGridTextBoxColumn1.Width = 60
        myDataGridTableStyle1.GridColumnStyles.Add(myDataGridTextBoxColumn1)
        ' Motive and observation use DataGridTextMultiColumn, and the 40-pixel rows set below give
        ' each line more height than the default.
        Dim MyDataTextMultiColumn7 As New DataGridTextMultiColumn
        MyDataTextMultiColumn7.MappingName = "DESMOTIVO_FALLA"
        MyDataTextMultiColumn7.HeaderText = "MOTIVO"
        MyDataTextMultiColumn7.Width = 150
        myDataGridTableStyle1.GridColumnStyles.Add(MyDataTextMultiColumn7)
        Dim MyDataTextMultiColumn8 As New DataGridTextMultiColumn
        MyDataTextMultiColumn8.MappingName = "OBSERVACION"
        MyDataTextMultiColumn8.HeaderText = "Observación"
        ' The only width that depends on the form: with a 1000-pixel form this column is 245
        ' pixels wide, which is why _Resize calls this method.
        MyDataTextMultiColumn8.Width = Me.Width - 755
        myDataGridTableStyle1.GridColumnStyles.Add(MyDataTextMultiColumn8)
        myDataGridTableStyle1.SelectionBackColor = Color.PaleGreen
        myDataGridTableStyle1.PreferredRowHeight = 40
        dgDetalle.ReadOnly = True
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(myDataGridTableStyle1)
    End Sub
#End Region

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

    ''' <summary>
    ''' Prints the record whose code is in Tag through infTesteo.
    ''' </summary>
    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        infTesteo()
    End Sub

    ''' <summary>
    ''' Borrar1 and Borrar2 are a hover pair: moving over Borrar1 hides it and shows Borrar2, which
    ''' is the one that reacts to clicks; leaving Borrar2 swaps them back.
    ''' </summary>
    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Borrar1.MouseMove
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub

    ''' <summary>
    ''' Deletes the grid line picked by dgDetalle_MouseUp, if any.
    ''' </summary>
    Private Sub Borrar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarDetalle()
    End Sub

    Private Sub Borrar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.MouseLeave
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub

    ''' <summary>
    ''' Same hover swap as the Borrar pair; a click on Volcar2 adds or updates the current input
    ''' line.
    ''' </summary>
    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub

    Private Sub Volcar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        AgregarDetalle()
    End Sub

    Private Sub Volcar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.MouseLeave
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub

    ''' <summary>
    ''' Zero-based index in dtDetalle of the line picked for editing; it only has meaning while
    ''' estadoDetalle is 2.
    ''' </summary>
    Dim linea As Int32
    ''' <summary>
    ''' Lets the user pick a detail line to edit, only in edit mode. The click point is hit-tested
    ''' into a row index; a row with a FECGRA value is locked. Otherwise the row is loaded into the
    ''' inputs and estadoDetalle becomes 2, so the next AgregarDetalle overwrites it.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        Dim ultlin As Int32
        ' In browse mode focus is moved away, so the grid cannot be used to start an edit.
        If Not cmdGrabar.Enabled Then
            cmdNuevo.Focus()
        Else
            Try
                Dim grilla As DataGrid = CType(sender, DataGrid)
                Dim myHitTestInfo As DataGrid.HitTestInfo = grilla.HitTest(e.X, e.Y)
                ultlin = linea
                ' A click outside the data rows gives a row of -1, the dtDetalle lookup below then
                ' throws, and the Catch puts back the previously picked index.
                linea = myHitTestInfo.Row
                dgDetalle.Select(myHitTestInfo.Row)
                If Not dtDetalle.Rows(linea)("FECGRA") = "" Then
                    Mensaje("No puede modificar esta linea del detalle")
                Else
                    ' Loads the row and remembers which product is being edited, so
                    ' txtProducto_Validated does not count that product as a second entry.
                    CargarLineaDetalle()
                    estadoDetalle = 2
                End If
            Catch ex As Exception
                linea = ultlin
            Finally
                txtProducto.Focus()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Scrolling the grid moves focus away from it, to Nuevo in browse mode or the product box in
    ''' edit mode.
    ''' </summary>
    Private Sub dgDetalle_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgDetalle.Scroll
        If Not cmdGrabar.Enabled Then
            cmdNuevo.Focus()
        Else
            txtProducto.Focus()
        End If
    End Sub
    ''' <summary>
    ''' The arrow-key handlers form a loop of fields: Sucursal, TipoComprobante, Tecnico,
    ''' FechaAsignacion, fechaFin, Producto, Cantidad, estado, motivo, Observacion and back to
    ''' Sucursal. Setting Handled stops the control itself from acting on the arrow key.
    ''' </summary>
    Private Sub txtSucursal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSucursal.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtObservacion.Focus()
                e.Handled = True
            Case Keys.Down
                txtTipoComprobante.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub txtTipoComprobante_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTipoComprobante.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtSucursal.Focus()
                e.Handled = True
            Case Keys.Down
                txtTecnico.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub txtTecnico_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTecnico.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtTipoComprobante.Focus()
                e.Handled = True
            Case Keys.Down
                txtFechaAsignacion.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub txtFechaAsignacion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaAsignacion.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtTecnico.Focus()
                e.Handled = True
            Case Keys.Down
                txt_fechaFin.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub txtProducto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProducto.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txt_fechaFin.Focus()
                e.Handled = True
            Case Keys.Down
                txtCantidad.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Down from the quantity goes to the OK/FALLA combo rather than straight to the motive.
    ''' </summary>
    Private Sub txtCantidad_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCantidad.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtProducto.Focus()
                e.Handled = True
            Case Keys.Down
                'ME LLEVA DE LA CANTIDAD AL ESTADO
                cb_estado.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Up from the observation returns to the quantity, skipping the state combo and the motive
    ''' box.
    ''' </summary>
    Private Sub txtObservacion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtObservacion.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtCantidad.Focus()
                e.Handled = True
            Case Keys.Down
                txtSucursal.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Shared keypress pattern: a character not found in StringCadena is swallowed, so Enter (13)
    ''' and '*' (42) only reach their branches if StringCadena contains them. Enter moves to the
    ''' next field. '*' on an editable box opens the Buscar_Tabla lookup; a non-zero
    ''' Campo_clave_tablas afterwards means a row was picked, and its key, number and description
    ''' fill Tag, Text and the label. The '*' itself is never typed.
    ''' </summary>
    Private Sub txtSucursal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSucursal.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                txtTipoComprobante.Focus()
            End If
            If KeyAscii = 42 And txtSucursal.ReadOnly = False Then
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    txtSucursal.Tag = Campo_clave_tablas
                    txtSucursal.Text = Campo_numero_tablas
                    lblSucursal.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as txtSucursal_KeyPress, with Enter moving to the technician and the lookup
    ''' over voucher types.
    ''' </summary>
    Private Sub txtTipoComprobante_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTipoComprobante.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                txtTecnico.Focus()
            End If
            If KeyAscii = 42 And txtTipoComprobante.ReadOnly = False Then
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
    ''' Unlike the branch box, Enter is also swallowed here, and the lookup is not limited to
    ''' editable boxes.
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
            If KeyAscii = 42 Then
                Buscar_Tabla("OTTECNICO", "DESTECNICO", "CODTECNICO", "NUMTECNICO", "Buscar Recepción", "RECEPCION = 0 AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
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
    ''' Date boxes take any character; Enter moves on and '*' shows the control's own Mensaje text.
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
    ''' Enter on an empty product box goes to save when lines exist, or stays with a message when
    ''' there are none; with a product it moves to the quantity. The '*' lookup only offers products
    ''' in TESTEODETALLE for the test in Tag, and shows their assigned quantity and observation.
    ''' </summary>
    Private Sub txtProducto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProducto.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                If txtProducto.Text = "" Then
                    If dtDetalle.Rows.Count > 0 Then
                        cmdGrabar.Focus()
                    Else
                        txtProducto.Focus()
                        Mensaje("Favor agregue detalle")
                    End If
                Else
                    txtCantidad.Focus()
                End If
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("PRODUCTOS P INNER JOIN TESTEODETALLE TD ON P.CODPRODUCTO = TD.CODPRODUCTO ", "DESPRODUCTO", _
                "P.CODPRODUCTO", "CODIGOBARRA", "Buscar Productos", " TD.CODTESTEO = " & Val(Tag) & " AND P.CODEMPRESA = ", "",
                "", "TD.CANTIDADASIGNADA", "Cantidad", "TD.OBSERVACION", "Observacion", "", "", "", "", "")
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
    ''' Characters outside StringCadena are swallowed; Enter moves to the state combo and is not
    ''' swallowed.
    ''' </summary>
    Private Sub txtCantidad_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCantidad.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cb_estado.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter with no product goes to save in edit mode and to Nuevo in browse mode. A FALLA line
    ''' with an empty observation is held back with a message; otherwise the line is committed
    ''' through AgregarDetalle. Enter is always swallowed here.
    ''' </summary>
    Private Sub txtObservacion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtObservacion.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                If txtProducto.Text = "" Then
                    If cmdGrabar.Enabled Then
                        cmdGrabar.Focus()
                    Else
                        cmdNuevo.Focus()
                    End If
                Else
                    If cb_estado.SelectedItem = "FALLA" And txtObservacion.Text = "" Then
                        Mensaje("Debe agregar una observacion")
                        txtObservacion.Focus()
                    Else
                        AgregarDetalle()
                    End If
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it only runs for a control that attaches it with AddHandler.
    ''' </summary>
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

    ''' <summary>
    ''' The typed branch number is checked again when focus leaves the box, and the returned text is
    ''' shown through Mensaje.
    ''' </summary>
    Private Sub txtSucursal_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSucursal.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txtSucursal, lblSucursal, "CODSUCURSAL", "SUCURSAL", "DESSUCURSAL", "NUMSUCURSAL", EmpCodigo))
    End Sub

    ''' <summary>
    ''' In edit mode, with an editable voucher type that has a code, this looks up, for this branch,
    ''' voucher type and machine IP, the printer name and the last number used, and proposes the
    ''' next number. For example, ULTIMO 41 with RANGO2 50 gives 42, while ULTIMO 50 gives 51, which
    ''' is over the range, so the number is blanked. A blank number clears the voucher type and
    ''' keeps focus on it; a printer name of "" or "0" only warns.
    ''' </summary>
    Private Sub txtTipoComprobante_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTipoComprobante.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txtTipoComprobante, lblTipoComprobante, "CODCOMPROBANTE", "TIPOCOMPROBANTE", "DESCOMPROBANTE", "NUMTIPOCOMPRO", EmpCodigo))
        If cmdGrabar.Enabled And txtTipoComprobante.ReadOnly = False Then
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
                        lblNumero.Text = CStr(Val(lblNumero.Text) + 1)
                        ' RANGO2 is the upper bound of the number range; a proposed number above
                        ' it counts as no number left.
                        If Val(lblNumero.Text) > funcion.Validar_Tabla("RANGO2", "DETPC", "CODSUCURSAL = " & txtSucursal.Tag & " AND CODCOMPROBANTE = " & txtTipoComprobante.Tag & " AND IP", IpMaquina, EmpCodigo) Then
                            lblNumero.Text = ""
                        End If
                    End If
                Catch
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
                        If nomImpresora = "" Or nomImpresora = "0" Then
                            Mensaje("Esta maquina no tiene definida una impresora válida")
                        End If
                    End If
                End Try
            Else
                ' A voucher type without a code clears both the printer and the proposed number.
                nomImpresora = ""
                lblNumero.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' An empty technician keeps focus with a message; otherwise the number is checked like the
    ''' other lookups.
    ''' </summary>
    Private Sub txtTecnico_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTecnico.Validated
        If txtTecnico.Text = "" Then
            txtTecnico.Focus()
            Mensaje("Favor seleccione un técnico")
        Else
            Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txtTecnico, lblTecnico, "CODTECNICO", "OTTECNICO", "DESTECNICO", "NUMTECNICO", EmpCodigo))
        End If
    End Sub

    ''' <summary>
    ''' After checking the code, this looks for other lines with the same product. It is skipped
    ''' when the product is the one loaded for editing (codproducto). For a match, the message is
    ''' shown when the quantities already entered for that barcode exceed the order quantity: lines
    ''' totalling 4 against an order of 3 warn, while 3 against 3 does not.
    ''' </summary>
    Private Sub txtProducto_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProducto.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txtProducto, lblProducto, "CODPRODUCTO", "PRODUCTOS", "DESPRODUCTO", "CODIGOBARRA", EmpCodigo))

        If codproducto <> txtProducto.Tag Then
            If dtDetalle.Rows.Count > 0 Then
                For i As Integer = 0 To dtDetalle.Rows.Count - 1
                    If dtDetalle.Rows(i)("CODPRODUCTO") = txtProducto.Tag Then
                        If Not CantidadPorProducto(txtProducto.Text) <= GetCantPorProductoEnOrdenDeTesteo(txtProducto.Text) Then
                            Mensaje("El Producto ya se ha ingresado por completo")
                            txtProducto.Focus()
                            Exit For
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sums CANTIDAD, stored as text, over every line in dtDetalle with the given barcode, the line
    ''' being edited included. An empty table gives 0. For example, lines of 2 and 1 for the same
    ''' barcode give 3.
    ''' </summary>
    Private Function CantidadPorProducto(ByVal codigoBarra As String) As Long
        Dim cant As Integer = 0
        For Each dato As DataRow In dtDetalle.Rows
            If dato("CODIGOBARRA") = codigoBarra Then
                cant += dato("CANTIDAD")
            End If
        Next
        Return cant
    End Function

    ''' <summary>
    ''' True as soon as any order line has the given barcode, False for an empty order table.
    ''' </summary>
    Private Function VerificarProductoEnOrdenDeTesteo(ByVal codigoBarra As String) As Boolean
        For Each dato As DataRow In dtDetOrdenTesteo.Rows
            If dato("CODIGOBARRA") = codigoBarra Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Quantity of the first order line with this barcode, or 0 when the barcode is not in the
    ''' order. So a product absent from the order has a limit of 0, and any positive quantity
    ''' exceeds it.
    ''' </summary>
    Private Function GetCantPorProductoEnOrdenDeTesteo(ByVal codigoBarra As String) As Long
        Dim cant As Long
        For Each dato As DataRow In dtDetOrdenTesteo.Rows
            If dato("CODIGOBARRA") = codigoBarra Then
                cant = dato("CANTIDAD")
                Exit For
            End If
        Next
        Return cant
    End Function

    ''' <summary>
    ''' Starts a new test: unlocks branch and voucher type, switches to edit mode and clears the
    ''' form. The branch is then prefilled with the session's SucCodigo and the assignment date with
    ''' today. cmdGrabar keeps the text "&amp;Grabar", so Grabar will insert.
    ''' </summary>
    Private Sub Nuevo()
        txtSucursal.ReadOnly = False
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
    ''' Asks for confirmation; on Yes it enters edit mode and renames cmdGrabar to "&amp;Grabar
    ''' Mod.", the text Grabar and Cancelar use to recognise a modification. When the test already
    ''' has lines, branch and voucher type are locked. Focus goes to the technician whatever the
    ''' answer.
    ''' </summary>
    Private Sub Modificar()
        Dim pregunta As New frmMensaje()
        pregunta.lblMensaje.Text = "Desea modificar el Comprobante"
        pregunta.ShowDialog()
        If pregunta.DialogResult = System.Windows.Forms.DialogResult.Yes Then
            DeshabilitarBotones()
            cmdGrabar.Text = "&Grabar Mod."
            If dtDetalle.Rows.Count > 0 Then
                txtSucursal.ReadOnly = True
                txtTipoComprobante.ReadOnly = True
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
        End If
        pregunta.Dispose()
        txtTecnico.Focus()
    End Sub
    ''' <summary>
    ''' Checks the fields in order and stops at the first problem with a message and focus on that
    ''' field. Only when all pass does it call InsertarTesteo or ModificarTesteo with dtDetalle. On
    ''' a failed save it returns at once, leaving the form in edit mode with everything entered.
    ''' </summary>
    Private Sub Grabar()
        If txtSucursal.Text.Trim = "" Then
            Mensaje("Ingrese una Sucursal")
            txtSucursal.Focus()
        ElseIf txtTipoComprobante.Text.Trim = "" Then
            Mensaje("Ingrese un Tipo de Comprobante")
            txtTipoComprobante.Focus()
        ElseIf lblNumero.Text = "" Then
            Mensaje("Este comprobante no tiene un rango asignado")
            txtTipoComprobante.Focus()
        ElseIf txtFechaAsignacion.FechaCadena = "" Then
            Mensaje("Ingrese una fecha de Recepción")
            txtFechaAsignacion.Focus()
        ElseIf txt_fechaFin.FechaCadena = "" Then
            Mensaje("Ingrese una fecha de finalización")
            txt_fechaFin.Focus()
        ElseIf txtTecnico.Text = "" Then
            Mensaje("Ingrese un encargado del testeo")
            txtTecnico.Focus()
        ElseIf dtDetalle.Rows.Count = 0 Then
            Mensaje("Ingrese el detalle deL Testeo")
            AgregarNuevoDetalle()
        ElseIf txt_fechaTesteo.FechaCadena = "" Then
            Mensaje("Ingrese una fecha de Testeo")
            txt_fechaTesteo.Focus()
        ElseIf txt_fechaTesteo.FechaDate > txt_fechaFin.FechaDate Then
            Mensaje("La fecha de testeo supera a la fecha fin, favor hablas con Administracion")
            txt_fechaTesteo.Focus()
        Else
            ' The button text chooses between insert and modify; Modificar is the only place that
            ' sets "&Grabar Mod.".
            If cmdGrabar.Text = "&Grabar" Then
                If SentTesteo.InsertarTesteo(Val(Tag), txt_fechaTesteo.FechaCadena, dtDetalle, SucCodigo, EmpCodigo, txtTipoComprobante.Tag, UsuCodigo, txtTecnico.Tag, lblNumero.Text) Then
                    Mensaje("Registro guardado correctamente")
                Else
                    Mensaje("El registro no se ha guardado")
                    Exit Sub
                End If
            Else
                If SentTesteo.ModificarTesteo(Val(Tag), txt_fechaTesteo.FechaCadena, dtDetalle, SucCodigo, EmpCodigo, txtTipoComprobante.Tag, UsuCodigo, txtTecnico.Tag, lblNumero.Text) Then
                    Mensaje("Registro Modificado")
                Else
                    Mensaje("Registro No se Modifico")
                    Exit Sub
                End If
            End If
            ' From here the save succeeded: browse mode returns, the list is marked for reload,
            ' and branch and voucher type become editable again.
            HabilitarBotones()
            cmdNuevo.Focus()
            CargarDatos = True
            txtSucursal.ReadOnly = False
            txtTipoComprobante.ReadOnly = False
            ' This check still sees "&Grabar Mod." for a modification because the text is reset
            ' only inside this branch. After a modification the record and its lines stay on
            ' screen as saved.
            If cmdGrabar.Text = "&Grabar Mod." Then
                cmdGrabar.Text = "&Grabar"
                estadoDetalle = 0
                'NO LIMPIAR EL DETALLE
            Else
                Limpiar()
                ' During VerificarDatos only the header is bound (no detail), because the position
                ' is about to change; the AsignarDataBinds two lines below then loads the detail
                ' of the last record in the reloaded list.
                actualizaDetalle = False
                VerificarDatos()
                actualizaDetalle = True
                BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
                AsignarDataBinds()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns to browse mode and marks the list for reload. Branch and voucher type are left
    ''' read-only, unlike after a successful save.
    ''' </summary>
    Private Sub Cancelar()
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        txtSucursal.ReadOnly = True
        txtTipoComprobante.ReadOnly = True
        ' When cancelling a modification, a pending line edit is dropped and the loaded record is
        ' read again. When cancelling a new test, the form is cleared and reloaded.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            linea = 0
            estadoDetalle = 0
            Try
                dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
            Catch ex As Exception
            End Try
            ' Reloads the header and detail of the code still in Tag without touching the
            ' navigation position, so a record reached by search stays on screen.
            AsignarDataBindsBuscar()
        Else
            Limpiar()
            ' After cancelling a new test, the list is reloaded and the record at the current
            ' position is shown.
            VerificarDatos()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing but move focus when no record is loaded (Tag 0). After confirmation it passes
    ''' the header values and dtDetalle to EliminarTesteo; on success the form is cleared and the
    ''' list reloaded, showing the record at the current position.
    ''' </summary>
    Private Sub Eliminar()
        If Not Val(Tag) = 0 Then
            Dim pregunta As New frmMensaje
            pregunta.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            pregunta.ShowDialog()
            If pregunta.DialogResult = System.Windows.Forms.DialogResult.Yes Then
                If SentTesteo.EliminarTesteo(Val(Tag), txtTecnico.Tag, txtFechaAsignacion.FechaCadena, dtDetalle, Val(txtSucursal.Tag), Val(txtTipoComprobante.Tag), UsuCodigo, EmpCodigo) Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no eliminado")
                End If
            End If
        End If
        cmdNuevo.Focus()
    End Sub
    ''' <summary>
    ''' The navigation methods move the CurrencyManager of dtCodigo, which keeps the position inside
    ''' the list, so Anterior on the first record stays there. AsignarDataBinds then reads CODTESTEO
    ''' at the new position.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        BindingContext(dtCodigo).Position() = 0
        AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        VerificarDatos()
        BindingContext(dtCodigo).Position() -= 1
        AsignarDataBinds()
    End Sub

    Private Sub Siguiente()
        VerificarDatos()
        BindingContext(dtCodigo).Position() += 1
        AsignarDataBinds()
    End Sub

    Private Sub Ultimo()
        VerificarDatos()
        BindingContext(dtCodigo).Position() = BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub

    ''' <summary>
    ''' Looks up tests of the company by number, voucher type, branch and technician. The picked
    ''' code goes straight into Tag and is shown through AsignarDataBindsBuscar, so the navigation
    ''' position is unchanged and Siguiente or Anterior continue from the list position, not from
    ''' the searched record.
    ''' </summary>
    Private Sub Buscar()
        Buscar_Tabla("TESTEO R INNER JOIN TIPOCOMPROBANTE TC ON R.CODCOMPROBANTE = TC.CODCOMPROBANTE  INNER JOIN SUCURSAL S ON R.CODSUCURSAL = S.CODSUCURSAL  INNER JOIN OTTECNICO T ON R.CODTECNICO = T.CODTECNICO", _
                                " CAST(R.NUMTESTEO AS VARCHAR)+' / '+TC.NUMTIPOCOMPRO ", "CODTESTEO", "CONVERT(VARCHAR(10), R.FECHAASIGNADA, 103)", _
                                " Buscar Testeos", "R.CODEMPRESA = ", "", "", "NUMSUCURSAL", "Sucursal", _
                                " T.DESTECNICO", "Testeo", "", "", "", "", "")
        If Not Campo_clave_tablas = 0 Then
            Tag = Campo_clave_tablas
            AsignarDataBindsBuscar()
        End If
    End Sub

    ''' <summary>
    ''' Removes every binding from the form and the header controls. Values already pushed by the
    ''' bindings remain, so binding followed by this call acts as a one-time copy from dtCodigo or
    ''' dtDescripcion into the controls.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        DataBindings.Clear()
        txtSucursal.DataBindings.Clear()
        txtTipoComprobante.DataBindings.Clear()
        txtTecnico.DataBindings.Clear()
        txtFechaAsignacion.DataBindings.Clear()
        txt_fechaTesteo.DataBindings.Clear()
        lblSucursal.DataBindings.Clear()
        lblTipoComprobante.DataBindings.Clear()
        lblNumero.DataBindings.Clear()
        lblTecnico.DataBindings.Clear()
        txtFechaAsignacion.Refresh()
        txt_fechaFin.DataBindings.Clear()

        ' Leaves focus on the testing date after every rebind.
        txt_fechaTesteo.Focus()
    End Sub
    ''' <summary>
    ''' When False, AsignarDataBinds and AsignarDataBindsBuscar fill only the header and skip
    ''' CargarDetalle. Limpiar sets it True; only Grabar sets it False, for one call.
    ''' </summary>
    Dim actualizaDetalle As Boolean
    ''' <summary>
    ''' Binding the form's Tag to dtCodigo pushes the CODTESTEO of the current position into Tag.
    ''' The header for that code is then fetched and pushed into the controls, and the final
    ''' LimpiarDatabinds drops every binding. Later edits therefore never write back into the
    ''' tables, and a later position change does not alter what is shown.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        DataBindings.Add(New Binding("Tag", dtCodigo, "CODTESTEO"))
        dtDescripcion.Rows.Clear()
        dtDescripcion = SentTesteo.DsRecorrerDescripcion(Val(Tag))
        ' With no record code, the header controls keep what they already hold.
        If Not Val(Tag) = 0 Then
            txtSucursal.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODSUCURSAL"))
            txtSucursal.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSAL"))
            lblSucursal.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
            txtTipoComprobante.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODCOMPROBANTE"))
            txtTipoComprobante.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTIPOCOMPRO"))
            lblTipoComprobante.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCOMPROBANTE"))
            lblNumero.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTESTEO"))
            txtFechaAsignacion.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAASIGNADA"))
            txt_fechaFin.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAFIN"))
            txt_fechaTesteo.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHATESTEO"))
            txtTecnico.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODTECNICO"))
            txtTecnico.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTECNICO"))
            lblTecnico.DataBindings.Add(New Binding("Text", dtDescripcion, "DESTECNICO"))
            If actualizaDetalle Then
                CargarDetalle()
            End If
        End If
        LimpiarDatabinds()
    End Sub


    ''' <summary>
    ''' Same as AsignarDataBinds without binding Tag to dtCodigo, for when Tag has been set directly
    ''' by Buscar or must be kept, as in Cancelar.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()
        LimpiarDatabinds()
        dtDescripcion.Rows.Clear()
        dtDescripcion = SentTesteo.DsRecorrerDescripcion(Val(Tag))
        If Not Val(Tag) = 0 Then
            txtSucursal.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODSUCURSAL"))
            txtSucursal.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSAL"))
            lblSucursal.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
            txtTipoComprobante.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODCOMPROBANTE"))
            txtTipoComprobante.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTIPOCOMPRO"))
            lblTipoComprobante.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCOMPROBANTE"))
            lblNumero.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTESTEO"))
            txtFechaAsignacion.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAASIGNADA"))
            txt_fechaFin.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAFIN"))
            txt_fechaTesteo.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHATESTEO"))
            txtTecnico.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODTECNICO"))
            txtTecnico.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTECNICO"))
            lblTecnico.DataBindings.Add(New Binding("Text", dtDescripcion, "DESTECNICO"))
            If actualizaDetalle Then
                CargarDetalle()
            End If
        End If
        LimpiarDatabinds()
    End Sub

    ''' <summary>
    ''' Commits the input line. It needs a product (Tag not 0), a non-zero quantity, and for FALLA a
    ''' motive. An OK line that still holds a motive has it cleared, so OK lines are stored without
    ''' one. The line is then appended or written over the picked row, the grid is restyled and
    ''' rebound with the last row current, and the inputs are reset.
    ''' </summary>
    Private Sub AgregarDetalle()
        If txtProducto.Tag = 0 Then
            Mensaje("Ingrese un Producto")
            txtProducto.Focus()
        ElseIf txtCantidad.TxtMonedaBase = 0 Then
            Mensaje("Ingrese una Cantidad")
            txtCantidad.Focus()
        ElseIf txt_motivo.Text = "" And Not cb_estado.SelectedItem = "OK" Then
            Mensaje("Favor agregue un motivo")
            txt_motivo.Focus()
        Else
            If cb_estado.SelectedItem = "OK" And txt_motivo.Text <> "" Then
                txt_motivo.Text = ""
                txt_motivo.Tag = 0
                txt_motivo.lbl.Text = ""
            End If
            MakeDatasetDetalle()
            MakeStyleDetalle()
            If dtDetalle.Rows.Count = 0 Then
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            Else
                dgDetalle.DataSource = dtDetalle
                Dim CurCell As DataGridCell
                CurCell = New DataGridCell(dtDetalle.Rows.Count - 1, 0)
                dgDetalle.CurrentCell = CurCell
            End If
            AgregarNuevoDetalle()
        End If
    End Sub
    ''' <summary>
    ''' Totals the quantities of dtDetalle per barcode in a list of Producto, then compares them
    ''' with the order. For example, lines A 2, A 1 and B 4 give A 3 and B 4.
    ''' </summary>
    Public Function ControlProductos() As Boolean
        Dim listaProductos As New List(Of Producto)

        For Each rowr As DataRow In dtDetalle.Rows
            Dim codigobarra As String
            codigobarra = rowr("CODIGOBARRA").ToString()
            ' CANTIDAD is stored as text; a value that is not a whole number makes Convert.ToInt32
            ' throw.
            Dim cantidadLeida As Integer = Convert.ToInt32(rowr("CANTIDAD"))
            ' Producto is a class, so Find returns the instance held in the list, and adding to
            ' its cantidad updates the total in place.
            Dim ProductoExistente As Producto = listaProductos.Find(Function(p) p.codigo = codigobarra)

            If ProductoExistente IsNot Nothing Then
                ' Si el código de barras ya existe, suma la cantidad
                ProductoExistente.cantidad += cantidadLeida
            Else
                ' Si no existe, agrega una nueva instancia de Producto a la lista
                Dim nuevoProducto As New Producto(codigobarra, cantidadLeida)
                listaProductos.Add(nuevoProducto)
            End If
        Next

        Return CompararProductos(listaProductos, dtDetOrdenTesteo)
    End Function

    ''' <summary>
    ''' True only when every order line finds a total with the same barcode and exactly the same
    ''' quantity. Barcodes counted in the detail but absent from the order do not affect the result,
    ''' and an empty order table gives True. For example, an order of A 3 and B 4 matches totals A 3
    ''' and B 4, but not A 2 and B 4.
    ''' </summary>
    Public Function CompararProductos(ByVal aux As List(Of Producto), ByVal dtDetOrdenTesteoAux As DataTable) As Boolean
        For Each rowr As DataRow In dtDetOrdenTesteoAux.Rows
            Dim codigoBarraProd As String
            codigoBarraProd = rowr("CODIGOBARRA").ToString()
            Dim cantidadProd As Integer = Convert.ToInt32(rowr("CANTIDAD"))

            Dim prodExistente As Producto = aux.Find(Function(p) p.codigo = codigoBarraProd)

            ' The empty Then branch means a match; a missing barcode or a different quantity ends
            ' the check with False at the first such order line.
            If prodExistente IsNot Nothing AndAlso prodExistente.cantidad = cantidadProd Then
            Else
                Return False
            End If
        Next
        Return True
    End Function

    Public Function AgruparDatosPorColumna(ByVal tabla As DataTable, ByVal nombreColumna As String) As DataTable
        Return Nothing
    End Function


    ''' <summary>
    ''' Resets the input line to its defaults: no product, quantity 1, state OK, empty motive and
    ''' observation. codproducto goes back to 0, so the repeat check in txtProducto_Validated
    ''' applies to every product again. The Volcar and Borrar images go back to their normal
    ''' stacking. estadoDetalle and linea are left unchanged.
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
        txtCantidad.Text = "1"
        txt_motivo.Text = ""
        txt_motivo.Tag = ""
        txt_motivo.lbl.Text = ""
        txt_motivo.fecgra.Text = ""
        cb_estado.SelectedItem = "OK"
        txtObservacion.Text = ""
        If cmdGrabar.Enabled Then
            txtProducto.Focus()
        Else
            cmdNuevo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Product code of the line loaded by CargarLineaDetalle; 0 when no line is loaded for editing,
    ''' as AgregarNuevoDetalle resets it.
    ''' </summary>
    Dim codproducto As Integer
    ''' <summary>
    ''' Copies row linea into the input controls. The motive fields are only overwritten when the
    ''' row has a motive number; otherwise they keep what they held. FECGRA is not copied, since
    ''' rows that have one cannot be picked.
    ''' </summary>
    Private Sub CargarLineaDetalle()
        codproducto = dtDetalle.Rows(linea)("CODPRODUCTO")
        txtProducto.Tag = dtDetalle.Rows(linea)("CODPRODUCTO")
        txtProducto.Text = dtDetalle.Rows(linea)("CODIGOBARRA")
        lblProducto.Text = dtDetalle.Rows(linea)("DESPRODUCTO")
        txtCantidad.Text = dtDetalle.Rows(linea)("CANTIDAD")
        ' ESTADO is stored as the text "0" or "1" and is converted for this numeric comparison.
        If dtDetalle.Rows(linea)("ESTADO") = 0 Then
            cb_estado.SelectedItem = "OK"
        Else
            cb_estado.SelectedItem = "FALLA"
        End If
        If Not dtDetalle.Rows(linea)("NUMMOTIVO_FALLA") = "" Then
            txt_motivo.Tag = dtDetalle.Rows(linea)("CODMOTIVO_FALLA")
            txt_motivo.Text = dtDetalle.Rows(linea)("NUMMOTIVO_FALLA")
            txt_motivo.lbl.Text = dtDetalle.Rows(linea)("DESMOTIVO_FALLA")
        End If
        txtObservacion.Text = dtDetalle.Rows(linea)("OBSERVACION")

    End Sub


    ''' <summary>
    ''' Nothing is deleted unless a line was picked in the grid, nor while the product field is empty
    ''' (Tag 0).
    ''' </summary>
    Private Sub EliminarDetalle()
        ' Deletion only happens in line-edit mode and after confirmation. The picked index is kept
        ' in a local and linea is reset before the row is deleted.
        If estadoDetalle = 2 Then
            If txtProducto.Tag = 0 Then
                Try
                    dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
                Catch ex As Exception
                Finally
                    ' With no product loaded, the picked row is only unselected and focus moves to
                    ' the header.
                    txtSucursal.Focus()
                End Try
                Exit Sub
            End If
            Dim pregunta As New frmMensaje
            pregunta.lblMensaje.Text = "Desea eliminar este detalle?"
            pregunta.ShowDialog()
            If pregunta.DialogResult = System.Windows.Forms.DialogResult.Yes Then
                Dim i As Integer
                i = linea
                linea = 0
                Try
                    dtDetalle.Rows(i).Delete()
                Catch ex As Exception
                    ' A picked index that no longer fits the table only produces a message.
                    Mensaje("Seleccione una Linea!")
                End Try
                ' Rewrites LINEA as position + 1 for each row in Rows, keeping the numbering
                ' consecutive as MakeDatasetDetalle's count + 1 rule expects.
                For i = 0 To dtDetalle.Rows.Count - 1
                    dtDetalle.Rows(i)("LINEA") = i + 1
                Next
                estadoDetalle = 0
            Else
                dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
            End If
            pregunta.Dispose()
        End If
        ' The grid is rebound and the inputs reset even when nothing was picked or the user said
        ' No.
        If dtDetalle.Rows.Count = 0 Then
            dgDetalle.TableStyles.Clear()
            dgDetalle.DataSource = Nothing
        Else
            dgDetalle.DataSource = dtDetalle
            Dim CurCell As DataGridCell
            CurCell = New DataGridCell(dtDetalle.Rows.Count - 1, 0)
            dgDetalle.CurrentCell = CurCell
        End If
        AgregarNuevoDetalle()
    End Sub

    ''' <summary>
    ''' Builds the test report for the code in Tag and shows it in a maximized viewer. Show is not
    ''' modal, so this form stays usable while the report is open.
    ''' </summary>
    Private Sub infTesteo()
        Ver = New VerInformes
        reporte = New Reportes.ImpTesteo
        reporte.SetDataSource(informe.ImpTesteo(Val(Tag)))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub


    ''' <summary>
    ''' Enter from the end date jumps to the product box; '*' shows the date control's Mensaje text.
    ''' </summary>
    Private Sub txt_fechaFin_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_fechaFin.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            txtProducto.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(txt_fechaFin.Mensaje)
        End If
    End Sub

    Private Sub txt_ordenDeTesteo_TextChanged(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Up returns to the assignment date and Down goes on to the product box.
    ''' </summary>
    Private Sub txt_fechaFin_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_fechaFin.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtFechaAsignacion.Focus()
                e.Handled = True
            Case Keys.Down
                txtProducto.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Enter on an OK line goes to the observation. On a FALLA line it needs a motive before moving
    ''' on. The '*' lookup over failure motives fills only Tag and Text of the motive box.
    ''' </summary>
    Private Sub txt_motivo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_motivo.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                If cb_estado.SelectedItem = "OK" Then
                    txtObservacion.Focus()
                Else
                    If txt_motivo.Text = "" Then
                        txt_motivo.Focus()
                        Mensaje("Favor agregue un motivo")
                    Else
                        txtObservacion.Focus()
                    End If
                End If
                KeyAscii = 0
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("MOTIVO_FALLA", "DESMOTIVO_FALLA", _
                "CODMOTIVO_FALLA", "NUMMOTIVO_FALLA", "Buscar Motivo falla", " CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    txt_motivo.Tag = Campo_clave_tablas
                    txt_motivo.Text = Campo_numero_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Up returns to the state combo and Down goes on to the observation.
    ''' </summary>
    Private Sub txt_motivo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_motivo.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                cb_estado.Focus()
                e.Handled = True
            Case Keys.Down
                txtObservacion.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Enter sends a FALLA line to the motive and an OK line straight to the observation;
    ''' cb_estado_Validated routes focus the same way when the combo loses focus.
    ''' </summary>
    Private Sub cb_estado_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cb_estado.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            If Not cb_estado.SelectedItem = "OK" Then
                txt_motivo.Focus()
            Else
                txtObservacion.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Up returns to the quantity and Down goes to the motive.
    ''' </summary>
    Private Sub cb_estado_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_estado.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtCantidad.Focus()
                e.Handled = True
            Case Keys.Down
                txt_motivo.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' For an OK line the motive is wiped and focus jumps past it, so an OK line never keeps a
    ''' motive typed there. For FALLA the motive number is checked.
    ''' </summary>
    Private Sub txt_motivo_Validated(sender As Object, e As EventArgs) Handles txt_motivo.Validated
        If cb_estado.SelectedItem = "OK" Then
            txt_motivo.Text = ""
            txt_motivo.Tag = 0
            txtObservacion.Focus()
        Else
            Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txt_motivo, "CODMOTIVO_FALLA", "MOTIVO_FALLA", "DESMOTIVO_FALLA", "NUMMOTIVO_FALLA", EmpCodigo))
        End If
    End Sub

    Private Sub txtProducto_TextChanged(sender As Object, e As EventArgs) Handles txtProducto.TextChanged

    End Sub

    Private Sub cb_estado_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_estado.SelectedIndexChanged

    End Sub

    Private Sub txtObservacion_TextChanged(sender As Object, e As EventArgs) Handles txtObservacion.TextChanged

    End Sub
    Private Sub txtCantidad_Validated(sender As Object, e As EventArgs) Handles txtCantidad.Validated
        ' An empty box (as Limpiar leaves it; Mono validates every box when the form closes) has no quantity to check.
        If txtCantidad.Text = "" Then Exit Sub
        ' A zero quantity warns and returns focus, but the order check below still runs.
        If txtCantidad.Text = 0 Then
            Mensaje("Favor agrege una cantidad válida")
            txtCantidad.Focus()
        End If
        ' The typed text is converted to a number and added to the quantities already entered for
        ' this barcode, and the sum is compared with the order quantity. With an order of 5 and
        ' lines of 3, typing 3 gives 6, so the warning shows. The sum also contains the line being
        ' edited, if any.
        If Not CantidadPorProducto(txtProducto.Text) + txtCantidad.Text <= GetCantPorProductoEnOrdenDeTesteo(txtProducto.Text) Then
            Mensaje("La cantidad ingresada supera a la de la orden")
            txtProducto.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Focus leaves the combo for the motive on FALLA and for the observation on OK.
    ''' </summary>
    Private Sub cb_estado_Validated(sender As Object, e As EventArgs) Handles cb_estado.Validated
        If Not cb_estado.SelectedItem = "OK" Then
            txt_motivo.Focus()
        Else
            txtObservacion.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter in the testing date jumps to the product box.
    ''' </summary>
    Private Sub txt_fechaTesteo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_fechaTesteo.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            txtProducto.Focus()
        End If
    End Sub

    Private Sub txt_motivo_TextChanged(sender As Object, e As EventArgs) Handles txt_motivo.TextChanged

    End Sub

    Private Sub txtTecnico_TextChanged(sender As Object, e As EventArgs) Handles txtTecnico.TextChanged

    End Sub

    ''' <summary>
    ''' Up from the testing date goes to the save button, Down to the product box.
    ''' </summary>
    Private Sub txt_fechaTesteo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_fechaTesteo.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                cmdGrabar.Focus()
                e.Handled = True
            Case Keys.Down
                txtProducto.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub txt_motivo_TextChanged_1(sender As Object, e As EventArgs) Handles txt_motivo.TextChanged

    End Sub

    Private Sub dgDetalle_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles dgDetalle.Navigate

    End Sub

    Private Sub Borrar1_Click(sender As Object, e As EventArgs) Handles Borrar1.Click

    End Sub

    Private Sub txtObservacion_Validated(sender As Object, e As EventArgs) Handles txtObservacion.Validated

    End Sub
    ''' <summary>
    ''' ComboBox that fills its background with BackColor and draws a one-pixel black border. The
    ''' width and height are reduced by one because DrawRectangle covers one pixel more than its
    ''' size, so the right and bottom edges stay visible.
    ''' </summary>
    Public Class ComboBoxBorde
        Inherits ComboBox
        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            MyBase.OnPaintBackground(e)
            Using sb As New SolidBrush(BackColor)
                e.Graphics.FillRectangle(sb, ClientRectangle)
                e.Graphics.DrawRectangle(Pens.Black, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
            End Using
        End Sub

    End Class
    ''' <summary>
    ''' Barcode and running quantity total used by ControlProductos and CompararProductos.
    ''' </summary>
    Public Class Producto
        Public codigo As String
        Public cantidad As Integer
        Public Sub New(ByVal _codigo As String, ByVal _cantidad As Integer)
            codigo = _codigo
            cantidad = _cantidad
        End Sub
    End Class
End Class

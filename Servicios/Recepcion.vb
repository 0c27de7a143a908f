' Runs a service reception form: a header (branch, voucher type, number, technician, date, client,
' contact) plus a grid of received products, each with quantity, apparent fault and observation.
' objRecepcion supplies the list of record codes (dtCodigo), one record's header (dtDescripcion)
' and its detail lines. Header values are copied into the controls through short-lived bindings
' that are removed at once. Detail lines live only in dtDetalle until Grabar or Eliminar sends the
' whole table back. The mode is held in cmdGrabar: enabled means editing, and its caption "&Grabar
' Mod." means update rather than insert. On Load, Texto must create the tables before Limpiar
' clears them.
Imports System.IO
Imports Funcion.Funcion
Imports SentRecepcion.SentRecepcion
Imports BD.BD
Imports MetroFramework

''' <summary>
''' Me.Tag holds the CODRECEPCION of the record on screen, with 0 meaning none loaded. Each lookup
''' field keeps the database code in its Tag and the user-facing number in its Text, with the
''' description in the matching label.
''' </summary>
Public Class Recepcion

    Dim sentFuncion As New Funcion.Funcion
    Dim objRecepcion As New SentRecepcion.SentRecepcion

    ''' <summary>
    ''' Starts True so the first navigation loads the list. Grabar, Cancelar and Eliminar set it
    ''' back to True so that the next VerificarDatos rereads dtCodigo and sees their changes.
    ''' </summary>
    Dim CargarDatos As Boolean = True      'para cargar los datos 

    ''' <summary>
    ''' One row per record of the company, keyed by CODRECEPCION. The navigation buttons move the
    ''' form's BindingContext position over this table, and AsignarDataBinds reads the current row's
    ''' code into Me.Tag.
    ''' </summary>
    Dim dtCodigo As DataTable
    ''' <summary>
    ''' Replaced on every AsignarDataBinds or AsignarDataBindsBuscar call with the header row of the
    ''' record in Me.Tag.
    ''' </summary>
    Dim dtDescripcion As DataTable
    ''' <summary>
    ''' The detail being edited, with the columns built by MakeTableDetalle. Its table name
    ''' "dtDetalle" is the MappingName that MakeStyleDetalle gives the grid style, so the style
    ''' applies only to this table.
    ''' </summary>
    Dim dtDetalle As DataTable
    ''' <summary>
    ''' Filled only by ColorChanged, and written back to the settings file by _Closing.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String

    ''' <summary>
    ''' Only the value 2 is tested. MakeDatasetDetalle overwrites row linea when it is 2 and appends
    ''' a new row for any other value.
    ''' </summary>
    Dim estadoDetalle As Integer  '0=libre, 1=agregar, 2=editar
    ''' <summary>
    ''' Zero-based row index in dtDetalle of the line picked in the grid. MakeDatasetDetalle and
    ''' EliminarDetalle act on it and then reset it to 0.
    ''' </summary>
    Dim linea As Integer
    ''' <summary>
    ''' Scratch values for MakeDatasetDetalle: i is the new row's LINEA number, and the new row sits
    ''' at i - 1.
    ''' </summary>
    Dim newRow1 As DataRow
    Dim i As Integer
    ''' <summary>
    ''' Product code of the grid line loaded for editing, or 0 for a fresh line.
    ''' txtProducto_Validated skips its duplicate check while the product is unchanged, so an edited
    ''' line is not flagged against itself.
    ''' </summary>
    Dim codproducto As Integer
    ''' <summary>
    ''' When False, AsignarDataBinds loads the header but not the detail. Limpiar sets it True, and
    ''' Grabar turns it off only around its list reload.
    ''' </summary>
    Dim actualizaDetalle As Boolean


#Region "FUNCIONES Y PROCEDIMIENTOS DEL SISTEMA"

    ''' <summary>
    ''' The refresh repaints the gradient, because OnPaintBackground reads both color controls
    ''' directly. The color names are kept for _Closing to save.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Replaces the default background with a diagonal gradient running from TopLeftColor at the
    ''' top-left to BottomRightColor at the bottom-right of the client area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)   'PINTAR EL FONDO
        Dim linGradientBrush As Brush
        Try
            ' LinearGradientBrush throws for a zero-width or zero-height rectangle, as a minimized
            ' form has. The Catch then skips painting, and the Finally still disposes any brush
            ' that was created.
            linGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(linGradientBrush, Me.ClientRectangle)
        Catch
            Exit Sub
        Finally
            If Not linGradientBrush Is Nothing Then linGradientBrush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The grid style is rebuilt because the Observación column width follows Me.Width. For
    ''' example, a 1200-pixel form gives that column 445 pixels. Any exception from the rebuild is
    ''' swallowed, so a resize never fails.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            MakeStyleDetalle()
        Catch ex As Exception
        End Try
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads per-form settings from ElriVo.xml beside the executable: a key equal to the form name
    ''' with "1" for maximized, plus name+"Color1" and name+"Color2" holding color names. The file
    ''' and its configuration/Usuario section must exist, because there is no handler here. The
    ''' designer leaves the state Normal: Mono autoscales a form after maximizing it, past the window.
    ''' </summary>
    Private Sub Configuraciones()
        Dim dir As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim dir2 As String = dir.Location
        Dim dir3 As String = dir2
        dir3 = Path.GetDirectoryName(dir2)
        Dim idata As FileInfo = New FileInfo(dir3 & "\ElriVo.xml")
        Dim doc As Xml.XmlDocument = New Xml.XmlDocument
        doc.Load(idata.FullName)
        Dim Node As Xml.XmlNode

        ' Only "add" children are read, so other node types inside Usuario are skipped. When a key
        ' appears more than once, the last entry wins.
        For Each Node In doc("configuration")("Usuario")
            If Node.Name = "add" Then
                If Node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Node.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If Node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Color.FromName does not fail on an unknown name; it returns a color whose
                    ' ARGB components are all zero.
                    TopLeftColor.Color = System.Drawing.Color.FromName(Node.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = System.Drawing.Color.FromName(Node.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the same keys back to ElriVo.xml. Only existing "add" entries are updated, and keys
    ''' missing from the file are not created.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim dir As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim dir2 As String = dir.Location
        Dim dir3 As String = dir2
        dir3 = Path.GetDirectoryName(dir2)
        Dim idata As FileInfo = New FileInfo(dir3 & "\ElriVo.xml")
        Dim doc As Xml.XmlDocument = New Xml.XmlDocument
        doc.Load(idata.FullName)
        Dim Node As Xml.XmlNode
        ' Mirrors the loop in Configuraciones key for key: 1 or 0 for the window state, and the
        ' stored color names for the two color keys.
        For Each Node In doc("configuration")("Usuario")
            If Node.Name = "add" Then
                If Node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        Node.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Node.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If Node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Node.Attributes.GetNamedItem("value").Value = Color1
                End If

                If Node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Node.Attributes.GetNamedItem("value").Value = Color2
                End If
            End If
        Next
        ' The file is rewritten on every close, whether or not any value changed.
        doc.Save(idata.FullName)
    End Sub

    ''' <summary>
    ''' Attached to the form's KeyPress in Texto. The Escape character (27) closes the form, which
    ''' also runs _Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Call Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Browse mode: the record commands are on, Grabar and Cancelar are off, and the detail add and
    ''' delete images are hidden. Many handlers test cmdGrabar.Enabled to tell browse mode from edit
    ''' mode.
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
        Volcar1.Visible = False
        Volcar2.Visible = False
        Borrar1.Visible = False
        Borrar2.Visible = False
    End Sub

    ''' <summary>
    ''' Edit mode, the exact inverse of HabilitarBotones. The Volcar and Borrar images appear so
    ''' detail lines can be added or removed.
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
    ''' Lazy reload. The list is fetched again only when CargarDatos is set. The new DataTable gets
    ''' a fresh binding manager at position 0, so AsignarDataBinds shows the first record before the
    ''' caller moves the position. dtCodigo must already exist, because its rows are cleared first.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos = True Then
            dtCodigo.Rows.Clear()
            dtCodigo = objRecepcion.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Resets the form to an empty record (Me.Tag 0), empties the detail table and unbinds the
    ''' grid. It also turns detail loading back on for the next AsignarDataBinds.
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
        txtCliente.Tag = 0
        txtCliente.Text = ""
        txtProducto.Tag = 0
        txtProducto.Text = ""
        txtCantidad.Text = ""
        txtFalla.Text = ""
        txtObservacion.Text = ""
        lblSucursal.Text = ""
        lblTipoComprobante.Text = ""
        lblNumero.Text = ""
        lblTecnico.Text = ""
        lblCliente.Text = ""
        lblTelefono.Text = ""
        txtContacto.Text = ""
        lblProducto.Text = ""
        txtFechaRecepcion.ResetText()
        dtDetalle.Rows.Clear()
        dgDetalle.DataSource = Nothing
        dgDetalle.TableStyles.Clear()
        linea = 0
        estadoDetalle = 0
        ' Errors from UnSelect are ignored, since the grid has just lost its data source.
        Try
            dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates the three DataTables. It must run before Limpiar, which clears dtDetalle, and before
    ''' VerificarDatos, which clears dtCodigo.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        MakeTableDetalle()
        Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        lblNumero.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        lblNumero.ForeColor = System.Drawing.Color.IndianRed
        cmdGrabar.Text = "&Grabar"
        Tool1.SetToolTip(Me.cmdNuevo, "Crea un registro nuevo")
        Tool1.SetToolTip(Me.cmdModificar, "Modifica un registro")
        Tool1.SetToolTip(Me.cmdGrabar, "Graba los datos introducidos")
        Tool1.SetToolTip(Me.cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(Me.cmdCancelar, "Cancela la acción actual")
        Tool1.SetToolTip(Me.cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(Me.cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(Me.cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(Me.cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(Me.cmdBuscar, "Busca registros")
        Tool1.SetToolTip(Me.cmdReporte, "Imprime la recepción")
        AddHandler Me.KeyPress, AddressOf Me.Salir
    End Sub

    ''' <summary>
    ''' The order matters: the tables are built in Texto before Limpiar uses them, and
    ''' Configuraciones may maximize the form. The form always opens in insert mode through Nuevo.
    ''' </summary>
    Private Sub Recepcion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Call Texto()
        Limpiar()
        Call Configuraciones()
        HabilitarBotones()
        Call Nuevo()
    End Sub

#End Region

#Region "FUNCIONES PARA EL DETALLE"

    ''' <summary>
    ''' Rebuilds dtDetalle for the record in Me.Tag by pushing each stored row through the entry
    ''' fields and MakeDatasetDetalle. Loaded lines therefore get the same trimming and LINEA
    ''' numbering as typed ones. estadoDetalle must not be 2 here, or every row would overwrite row
    ''' linea instead of being appended.
    ''' </summary>
    Private Sub CargarDetalle()
        Dim rsDetalle As New DataTable
        rsDetalle = objRecepcion.DsRecorrerDetalle(CLng(Val(Me.Tag)))
        ' Resets codproducto and the entry fields before the loop fills them row by row.
        AgregarNuevoDetalle()
        dtDetalle.Rows.Clear()
        Try
            Dim i As Integer
            Dim cantidad As Decimal
            For i = 0 To rsDetalle.Rows.Count - 1
                txtProducto.Tag = rsDetalle.Rows(i)("CODPRODUCTO")
                txtProducto.Text = rsDetalle.Rows(i)("CODIGOBARRA")
                lblProducto.Text = rsDetalle.Rows(i)("DESPRODUCTO")
                cantidad = rsDetalle.Rows(i)("CANTIDAD")
                txtCantidad.TextoSQL(cantidad)
                txtFalla.Text = rsDetalle.Rows(i)("FALLA")
                txtObservacion.Text = rsDetalle.Rows(i)("OBSERVACION")
                ' Appends the row. For the third stored row, dtDetalle already holds two rows, so
                ' the new one gets LINEA 3.
                MakeDatasetDetalle()
                AgregarNuevoDetalle()
            Next
        Catch ex As Exception
            ' On an error the rows copied so far stay in dtDetalle, and the Finally block still
            ' binds them to the grid.
            MsgBox(ex.ToString)
        Finally
            rsDetalle.Dispose()
            MakeStyleDetalle()
            ' With rows, the grid is bound and the last line becomes current. With none, the grid
            ' is left unbound and unstyled.
            If dtDetalle.Rows.Count <> 0 Then
                dgDetalle.DataSource = dtDetalle
                Dim x As Integer = dtDetalle.Rows.Count - 1
                Dim r As New DataGridCell(x, 0)
                dgDetalle.CurrentCell = r
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
            ' Clears the entry fields, which still hold the last loaded row.
            AgregarNuevoDetalle()
        End Try
    End Sub

    ''' <summary>
    ''' CANTIDAD is kept as a string, exactly as typed in txtCantidad. LINEA is the 1-based display
    ''' number that MakeDatasetDetalle and EliminarDetalle maintain.
    ''' </summary>
    Private Sub MakeTableDetalle()
        dtDetalle = New DataTable("dtDetalle")
        dtDetalle.Clear()
        Dim LineaID As New DataColumn("LINEA", GetType(Long))
        Dim CodProductoID As New DataColumn("CODPRODUCTO", GetType(Long))
        Dim CodigoBarraID As New DataColumn("CODIGOBARRA", GetType(String))
        Dim DesProductoID As New DataColumn("DESPRODUCTO", GetType(String))
        Dim CantidadID As New DataColumn("CANTIDAD", GetType(String))
        Dim FallaID As New DataColumn("FALLA", GetType(String))
        Dim ObservacionID As New DataColumn("OBSERVACION", GetType(String))
        dtDetalle.Columns.Add(LineaID)
        dtDetalle.Columns.Add(CodProductoID)
        dtDetalle.Columns.Add(CodigoBarraID)
        dtDetalle.Columns.Add(DesProductoID)
        dtDetalle.Columns.Add(CantidadID)
        dtDetalle.Columns.Add(FallaID)
        dtDetalle.Columns.Add(ObservacionID)
    End Sub

    ''' <summary>
    ''' Writes the entry fields into dtDetalle. In edit state (2) it overwrites row linea and then
    ''' returns to append state. Otherwise it adds a row numbered one past the current count. For
    ''' example, with two rows, i is 3 and the new row at index 2 gets LINEA 3.
    ''' </summary>
    Private Sub MakeDatasetDetalle()
        If estadoDetalle = 2 Then
            dtDetalle.Rows(linea)("CODPRODUCTO") = txtProducto.Tag
            dtDetalle.Rows(linea)("CODIGOBARRA") = txtProducto.Text
            dtDetalle.Rows(linea)("DESPRODUCTO") = lblProducto.Text
            dtDetalle.Rows(linea)("CANTIDAD") = txtCantidad.Text
            dtDetalle.Rows(linea)("FALLA") = txtFalla.Text.Trim
            dtDetalle.Rows(linea)("OBSERVACION") = txtObservacion.Text.Trim
            linea = 0
            estadoDetalle = 0
        Else
            i = dtDetalle.Rows.Count + 1
            newRow1 = dtDetalle.NewRow()
            newRow1("LINEA") = i
            ' The row is added before its fields are set, so that Rows(i - 1) is the row just
            ' added.
            dtDetalle.Rows.Add(newRow1)
            dtDetalle.Rows(i - 1)("CODPRODUCTO") = txtProducto.Tag
            dtDetalle.Rows(i - 1)("CODIGOBARRA") = txtProducto.Text
            dtDetalle.Rows(i - 1)("DESPRODUCTO") = lblProducto.Text
            dtDetalle.Rows(i - 1)("CANTIDAD") = txtCantidad.Text
            dtDetalle.Rows(i - 1)("FALLA") = txtFalla.Text.Trim
            dtDetalle.Rows(i - 1)("OBSERVACION") = txtObservacion.Text.Trim
        End If
    End Sub

    ''' <summary>
    ''' Builds a new read-only style on every call and replaces the old one, so the grid never holds
    ''' two styles with the same MappingName. The fixed columns take 20 + 80 + 255 + 60 + 175 = 590
    ''' pixels, and Observación takes Me.Width - 755.
    ''' </summary>
    Private Sub MakeStyleDetalle()
        Dim TextColLinea, TextColCod, TextColProducto, TextColCantidad As DataGridTextBoxColumn
        Dim TextColFalla, ColObservacion As DataGridTextMultiColumn
        Dim TS1 As New DataGridTableStyle
        TS1.MappingName = "dtDetalle"
        TS1.AlternatingBackColor = Color.LightGray
        TS1.AllowSorting = False
        ' Lines are never edited in the grid itself. A click loads the line into the entry fields
        ' (dgDetalle_MouseUp), and AgregarDetalle writes it back.
        TS1.ReadOnly = True
        'Linea
        TextColLinea = New DataGridTextBoxColumn
        TextColLinea.MappingName = "LINEA"
        TextColLinea.HeaderText = "Nº"
        TextColLinea.Width = 20
        TS1.GridColumnStyles.Add(TextColLinea)
        'Codigo Producto
        TextColCod = New DataGridTextBoxColumn
        TextColCod.MappingName = "CODIGOBARRA"
        TextColCod.HeaderText = "CODIGO"
        TextColCod.Width = 80
        TS1.GridColumnStyles.Add(TextColCod)
        'Producto
        TextColProducto = New DataGridTextBoxColumn
        TextColProducto.MappingName = "DESPRODUCTO"
        TextColProducto.HeaderText = "Descripción"
        TextColProducto.Width = 255
        TS1.GridColumnStyles.Add(TextColProducto)
        'Cantidad
        TextColCantidad = New DataGridTextBoxColumn
        TextColCantidad.MappingName = "CANTIDAD"
        TextColCantidad.HeaderText = "Cantidad"
        TextColCantidad.Width = 60
        TS1.GridColumnStyles.Add(TextColCantidad)
        'Falla
        TextColFalla = New DataGridTextMultiColumn
        TextColFalla.MappingName = "FALLA"
        TextColFalla.HeaderText = "Falla Aparente"
        TextColFalla.Width = 175
        TS1.GridColumnStyles.Add(TextColFalla)
        'Observación
        ColObservacion = New DataGridTextMultiColumn
        ColObservacion.MappingName = "OBSERVACION"
        ColObservacion.HeaderText = "Observación"
        ColObservacion.Width = Me.Width - 755
        TS1.GridColumnStyles.Add(ColObservacion)
        TS1.SelectionBackColor = Color.PaleGreen
        ' The 40-pixel rows leave room for the two multi-line text columns, Falla and Observación.
        TS1.PreferredRowHeight = 40
        dgDetalle.ReadOnly = True
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(TS1)
    End Sub

#End Region

#Region "EVENTOS DE LOS BOTONES"

    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Call Nuevo()
    End Sub

    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Call Modificar()
    End Sub

    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Call Grabar()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Call Cancelar()
    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Call Eliminar()
    End Sub

    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Call Primero()
    End Sub

    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Call Anterior()
    End Sub

    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Call Siguiente()
    End Sub

    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Call Ultimo()
    End Sub

    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Call Buscar()
    End Sub

    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        Call infRecepcion()
    End Sub

    ''' <summary>
    ''' Hover swap: moving over Borrar1 shows Borrar2, which deletes the selected line on click and
    ''' shows Borrar1 again when the mouse leaves. The Volcar pair below does the same for adding a
    ''' line.
    ''' </summary>
    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Borrar1.MouseMove
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub

    Private Sub Borrar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        Call EliminarDetalle()
    End Sub

    Private Sub Borrar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.MouseLeave
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub

    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub

    Private Sub Volcar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        Call AgregarDetalle()
    End Sub

    Private Sub Volcar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.MouseLeave
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub

    ''' <summary>
    ''' In browse mode, grid clicks only move focus away. In edit mode, the clicked row becomes
    ''' linea and is copied into the entry fields, and state 2 makes the next AgregarDetalle
    ''' overwrite that row.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()
            Exit Sub
        End If
        Dim Antlinea As Integer

        Try
            Dim myGrid As DataGrid
            myGrid = CType(sender, DataGrid)
            Dim myHitTest As DataGrid.HitTestInfo
            myHitTest = myGrid.HitTest(e.X, e.Y)
            Antlinea = linea
            ' A click outside any row gives Row -1. The failing lookup lands in the Catch, which
            ' restores the previous linea.
            linea = myHitTest.Row
            dgDetalle.Select(myHitTest.Row)
            estadoDetalle = 2
            Call CargarLineaDetalle()
        Catch ex As Exception
            linea = Antlinea
        Finally
            txtProducto.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Keeps focus off the grid: it goes to cmdNuevo in browse mode and to the product field while
    ''' editing.
    ''' </summary>
    Private Sub dgDetalle_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgDetalle.Scroll
        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()
            Exit Sub
        End If
        txtProducto.Focus()
    End Sub

#End Region

#Region "EVENTOS DE LAS ENTRADAS"

    ''' <summary>
    ''' Up and Down move around a fixed ring of fields: Sucursal, TipoComprobante, Tecnico, Fecha,
    ''' Cliente, Contacto, Producto, Cantidad, Falla, Observacion, and back to Sucursal. Setting
    ''' Handled keeps the arrow key from reaching the control. The handlers below follow the same
    ''' ring, except that Up from Producto goes to Cliente.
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
                txtFechaRecepcion.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub txtFechaRecepcion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFechaRecepcion.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtTecnico.Focus()
                e.Handled = True
            Case Keys.Down
                txtCliente.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub txtCliente_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCliente.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtFechaRecepcion.Focus()
                e.Handled = True
            Case Keys.Down
                txtContacto.Focus()
                e.Handled = True
        End Select
    End Sub


    Private Sub txtProducto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProducto.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtCliente.Focus()
                e.Handled = True
            Case Keys.Down
                txtCantidad.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub txtCantidad_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCantidad.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtProducto.Focus()
                e.Handled = True
            Case Keys.Down
                txtFalla.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub txtFalla_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFalla.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtCantidad.Focus()
                e.Handled = True
            Case Keys.Down
                txtObservacion.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub txtObservacion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtObservacion.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtFalla.Focus()
                e.Handled = True
            Case Keys.Down
                txtSucursal.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub txtContacto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtContacto.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                txtCliente.Focus()
                e.Handled = True
            Case Keys.Down
                txtProducto.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Shared pattern for the KeyPress handlers. A character not found in StringCadena is zeroed
    ''' and marked Handled, so it never reaches the box. Enter (13) moves to the next field, and '*'
    ''' (42) opens a lookup. A nonzero Campo_clave_tablas after the lookup counts as a pick, and its
    ''' code, number and description fill the Tag, Text and label.
    ''' </summary>
    Private Sub txtSucursal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSucursal.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Here Enter is not zeroed, so it still reaches the text box. The Tecnico, Falla,
            ' Observacion and Contacto handlers zero it.
            If KeyAscii = 13 Then txtTipoComprobante.Focus()
            ' The lookup opens only while the field is editable. Modificar locks this field when
            ' the record already has detail lines.
            If KeyAscii = 42 And txtSucursal.ReadOnly = False Then
                Call Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")

                If Campo_clave_tablas <> 0 Then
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

    Private Sub txtTipoComprobante_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTipoComprobante.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then txtTecnico.Focus()
            If KeyAscii = 42 And txtTipoComprobante.ReadOnly = False Then
                Call Buscar_Tabla("TIPOCOMPROBANTE", "DESCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "Buscar Tipo de Comprobante", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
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

    Private Sub txtTecnico_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTecnico.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                txtFechaRecepcion.Focus()
                KeyAscii = 0
            End If
            If KeyAscii = 42 Then
                ' The lookup is limited by the "RECEPCION = 1 AND CODEMPRESA = " filter. Unlike
                ' Sucursal and TipoComprobante, this field has no ReadOnly check.
                Call Buscar_Tabla("OTTECNICO", "DESTECNICO", "CODTECNICO", "NUMTECNICO", "Buscar Recepción", "RECEPCION = 1 AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0.0# Then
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
    ''' No character filter applies here; only Enter and '*' get special handling.
    ''' </summary>
    Private Sub txtFechaRecepcion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaRecepcion.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            txtCliente.Focus()
        End If

        'Mensaje de ayuda sobre el rango de la fecha
        If KeyAscii = 42 Then
            Mensaje(txtFechaRecepcion.Mensaje)
        End If

    End Sub

    ''' <summary>
    ''' Besides the '*' lookup, '+' (43) opens the registered-clients dialog through CargarCliente.
    ''' </summary>
    Private Sub txtCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCliente.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then txtContacto.Focus()
            If KeyAscii = 42 Then
                Call Buscar_Tabla("CLIENTES", "APELLIDO", "CODCLIENTE", "NUMCLIENTE", "Buscar Clientes", "", "", "", "NOMBRE", "Nombre", "NUMCEDULA", "DNI", "RUC", "RUC", "FECHAINGRESO", "Fecha de Ingreso", "")
                If Campo_clave_tablas <> 0 Then
                    txtCliente.Tag = Campo_clave_tablas
                    txtCliente.Text = Campo_numero_tablas
                    ' The label is built from surname plus first name with a separate query,
                    ' rather than taken from the lookup's description column, which is APELLIDO
                    ' alone.
                    lblCliente.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO) +' '+ RTRIM(NOMBRE)", "CLIENTES", "CODCLIENTE", Campo_clave_tablas, EmpCodigo)
                End If
                KeyAscii = 0
            End If
            If KeyAscii = 43 Then
                Call CargarCliente()
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtProducto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProducto.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then txtCantidad.Focus()
            If KeyAscii = 42 Then
                Call Buscar_Tabla("PRODUCTOS", "DESPRODUCTO", "CODPRODUCTO", "CODIGOBARRA", "Buscar Productos", "", "", "", "CODIGOORIGINAL", "Código Original", "CONVERT(VARCHAR, FECHAINGRESO, 103)", "Ingreso", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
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

    Private Sub txtCantidad_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCantidad.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then txtFalla.Focus()
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtFalla_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFalla.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                txtObservacion.Focus()
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter on an empty observation only moves focus, to cmdGrabar in edit mode or cmdNuevo in
    ''' browse mode. Enter with text commits the line through AgregarDetalle. A line with no
    ''' observation is therefore committed with the Volcar2 image.
    ''' </summary>
    Private Sub txtObservacion_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtObservacion.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                If txtObservacion.Text = "" Then
                    If cmdGrabar.Enabled = True Then
                        cmdGrabar.Focus()
                    Else
                        cmdNuevo.Focus()
                    End If
                Else
                    Call AgregarDetalle()
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtContacto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtContacto.KeyPress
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
    ''' validacion_codigo_tabla_dependiente checks the typed number against SUCURSAL and fills the
    ''' label. Its result goes straight to Mensaje; txtCliente_Validated shows that the result is
    ''' "0" when the code is accepted.
    ''' </summary>
    Private Sub txtSucursal_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSucursal.Validated
        Dim igual As String
        igual = funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txtSucursal, lblSucursal, "CODSUCURSAL", "SUCURSAL", "DESSUCURSAL", "NUMSUCURSAL", EmpCodigo)
        Call Mensaje(igual)
    End Sub

    ''' <summary>
    ''' Besides validating the type, in edit mode with an editable type, it proposes the next
    ''' voucher number. That number comes from this machine's DETPC row for the branch and type,
    ''' which also gives the printer name.
    ''' </summary>
    Private Sub txtTipoComprobante_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTipoComprobante.Validated
        Dim igual As String
        igual = funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txtTipoComprobante, lblTipoComprobante, "CODCOMPROBANTE", "TIPOCOMPROBANTE", "DESCOMPROBANTE", "NUMTIPOCOMPRO", EmpCodigo)
        Call Mensaje(igual)

        'Valida si el boton Grabar solo esta habilitado, es decir que esta en modo Nuevo o Modificar, 
        'valida que el txtTipoComprobante no este bloqueado y valida qque el txtTipoComprobante traiga un valor diferente a cero
        'Solo si cumple las 3 condiciones entonces ejecuta todo lo siguiente

        If cmdGrabar.Enabled = True And txtTipoComprobante.ReadOnly = False Then
            If Not txtTipoComprobante.Tag = 0 Then
                nomImpresora = ""
                Try
                    ' The key-column argument carries the branch and type conditions and ends with
                    ' IP, so the DETPC row is also matched on IpMaquina.
                    nomImpresora = funcion.Descripcion_Tabla("IMPRESORA", "DETPC", "CODSUCURSAL = " & txtSucursal.Tag & " AND CODCOMPROBANTE = " & txtTipoComprobante.Tag & " AND IP", IpMaquina, EmpCodigo)
                    If funcion.Validar_Tabla_cod_string("ULTIMO", "DETPC", "CODSUCURSAL = " & txtSucursal.Tag & " AND CODCOMPROBANTE = " & txtTipoComprobante.Tag & " AND IP", IpMaquina, EmpCodigo) = True Then
                        lblNumero.Text = funcion.Descripcion_Tabla("ULTIMO", "DETPC", "CODSUCURSAL = " & txtSucursal.Tag & " AND CODCOMPROBANTE = " & txtTipoComprobante.Tag & " AND IP", IpMaquina, EmpCodigo)
                    Else
                        lblNumero.Text = ""
                    End If
                    ' The number is ULTIMO + 1, bounded by RANGO2. For example, ULTIMO 57 gives
                    ' 58; if RANGO2 is 57, the number is cleared and the Finally block rejects the
                    ' type.
                    If lblNumero.Text <> "" Then
                        lblNumero.Text = Val(lblNumero.Text) + 1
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
                    ' The Finally block runs after both the normal path and the Catch. A blank
                    ' number, from a missing row, an exceeded range or the Catch, clears the type
                    ' and returns focus to it. After a Catch, both messages appear.
                    If lblNumero.Text = "" Then
                        Mensaje("Este comprobante no tiene un rango de número asignado")
                        nomImpresora = ""
                        txtTipoComprobante.Tag = 0
                        txtTipoComprobante.Text = ""
                        lblTipoComprobante.Text = ""
                        lblNumero.Text = ""
                        txtTipoComprobante.Focus()
                    Else
                        ' A missing printer ("" or "0") only gives a warning; saving is still
                        ' allowed.
                        If nomImpresora = "" Or nomImpresora = "0" Then
                            Mensaje("Esta maquina no tiene definida una impresora válida")
                        End If
                    End If
                End Try
            Else
                ' With no type chosen, the number is blanked, so Grabar refuses to save until a
                ' valid type is entered.
                nomImpresora = ""
                lblNumero.Text = ""
            End If
        End If
    End Sub

    Private Sub txtTecnico_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTecnico.Validated
        Dim igual As String
        ' The number-column argument starts with "RECEPCION = 1 AND", so only technicians with
        ' that flag are accepted.
        igual = funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txtTecnico, lblTecnico, "CODTECNICO", "OTTECNICO", "DESTECNICO", "RECEPCION = 1 AND NUMTECNICO", EmpCodigo)
        Call Mensaje(igual)
    End Sub

    ''' <summary>
    ''' Runs only in edit mode. A rejected client, whether unknown or found in VENTASCONFIG, is
    ''' cleared completely, so Grabar's empty-client check blocks the save.
    ''' </summary>
    Private Sub txtCliente_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCliente.Validated
        If cmdGrabar.Enabled = True Then
            Dim igual As String
            igual = funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txtCliente, lblCliente, "CODCLIENTE", "CLIENTES", "RTRIM(APELLIDO)+' '+RTRIM(NOMBRE)", "NUMCLIENTE", EmpCodigo)
            If igual.Trim <> "0" Then
                Mensaje(igual)
                txtCliente.Focus()
            Else
                'Chequea si el cliente figura en VENTASCONFIG, en cuyo caso no se le puede cargar una recepción
                Dim RegistrosHallados As Integer = sentFuncion.Validar_Tabla("CODCONFIG", "VENTASCONFIG", "CLIENTE", txtCliente.Tag, EmpCodigo)
                If RegistrosHallados > 0 Then
                    Mensaje("No puede cargar la Recepción para este cliente")
                    txtCliente.Tag = 0
                    txtCliente.Text = ""
                    lblCliente.Text = ""
                    txtCliente.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub txtProducto_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProducto.Validated
        Dim igual As String
        igual = funcion.validacion_codigo_tabla_dependiente(cmdGrabar, txtProducto, lblProducto, "CODPRODUCTO", "PRODUCTOS", "DESPRODUCTO", "CODIGOBARRA", EmpCodigo)
        Call Mensaje(igual)
        If codproducto <> txtProducto.Tag Then
            If dtDetalle.Rows.Count > 0 Then
                For i As Integer = 0 To dtDetalle.Rows.Count - 1
                    If dtDetalle.Rows(i)("CODPRODUCTO") = txtProducto.Tag Then
                        Mensaje("El Producto ya se ha ingresado")
                        txtProducto.Focus()
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

#End Region

#Region "EVENTOS DEL BOTON NUEVO"

    ''' <summary>
    ''' Starts an insert. Branch and type become editable again, the form is cleared, and the
    ''' defaults are the user's branch (SucCodigo) and today's date. cmdGrabar still reads
    ''' "&amp;Grabar" whenever cmdNuevo is enabled, so Grabar takes the insert path.
    ''' </summary>
    Private Sub Nuevo()
        txtSucursal.ReadOnly = False
        txtTipoComprobante.ReadOnly = False

        DeshabilitarBotones()
        Call Limpiar()
        txtSucursal.Tag = SucCodigo
        txtSucursal.Text = funcion.Descripcion_Tabla("NUMSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        lblSucursal.Text = funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)

        txtFechaRecepcion.Text = Now.ToShortDateString
        txtSucursal.Focus()
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then enters edit mode with the "&amp;Grabar Mod." caption, which
    ''' routes Grabar and Cancelar to their update paths. When the record has lines, branch and type
    ''' are locked, so the number shown stays with them. Focus goes to Tecnico whatever the answer.
    ''' </summary>
    Private Sub Modificar()
        Dim form As New frmMensaje
        form.lblMensaje.Text = "Desea modificar el Comprobante"
        form.ShowDialog()
        If form.DialogResult = DialogResult.Yes Then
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
        form.Dispose()
        txtTecnico.Focus()
    End Sub

    ''' <summary>
    ''' Checks the fields in screen order. The first failure shows a message, focuses that field and
    ''' stops. lblNumero is blank unless txtTipoComprobante_Validated found a number inside the
    ''' range, or the number came from a loaded record.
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
        If txtFechaRecepcion.FechaCadena = "" Then
            Mensaje("Ingrese una fecha de Recepción")
            txtFechaRecepcion.Focus()
            Exit Sub
        End If
        If txtTecnico.Text = "" Then
            Mensaje("Ingrese un encargado de la recepción")
            txtTecnico.Focus()
            Exit Sub
        End If
        If txtCliente.Text = "" Then
            Mensaje("Ingrese un Cliente")
            txtCliente.Focus()
            Exit Sub
        End If
        If txtContacto.Text = "" Then
            Mensaje("Ingrese un Contacto")
            txtContacto.Focus()
            Exit Sub
        End If
        If dtDetalle.Rows.Count = 0 Then
            Mensaje("Ingrese el detalle de Recepción")
            AgregarNuevoDetalle()
            Exit Sub
        End If
        ' The caption selects the path. Insertar gets the header codes and the whole dtDetalle.
        ' Modificar also gets Me.Tag and the shown number.
        If cmdGrabar.Text = "&Grabar" Then
            If Not objRecepcion.Insertar(txtTecnico.Tag, txtCliente.Tag, txtFechaRecepcion.FechaCadena, dtDetalle, IpMaquina, CLng(Val(txtSucursal.Tag)), CLng(Val(txtTipoComprobante.Tag)), UsuCodigo, EmpCodigo, txtContacto.Text.Trim) Then
                Mensaje("El registro no se ha guardado")
                Exit Sub
            Else
                Mensaje("Registro guardado correctamente")
            End If
        Else
            If Not objRecepcion.Modificar(CLng(Val(Me.Tag)), lblNumero.Text, txtTecnico.Tag, txtCliente.Tag, txtFechaRecepcion.FechaCadena, dtDetalle, IpMaquina, CLng(Val(txtSucursal.Tag)), CLng(Val(txtTipoComprobante.Tag)), UsuCodigo, EmpCodigo, txtContacto.Text.Trim) Then
                Mensaje("Registro No se Modifico")
                Exit Sub
            Else
                Mensaje("Registro Modificado")
            End If
        End If

        ' After a successful save, the form returns to browse mode and the list is marked for
        ' reload.
        Call HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        txtSucursal.ReadOnly = False
        txtTipoComprobante.ReadOnly = False
        ' After an update, the record stays on screen as it is. After an insert, the form is
        ' cleared and the list reloaded without detail, and the last list row is then shown with
        ' its detail. That row is the new record only if DsRecorrerCodigo returns it last.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            estadoDetalle = 0
        Else
            Limpiar()
            actualizaDetalle = False
            Call VerificarDatos()
            actualizaDetalle = True
            Me.BindingContext(dtCodigo).Position() = Me.BindingContext(dtCodigo).Count - 1
            AsignarDataBinds()
        End If
    End Sub

#End Region

#Region "EVENTOS DEL BOTON CANCELAR"

    ''' <summary>
    ''' In update mode the shown record is read again, and CargarDatos forces a reload at the next
    ''' navigation. In insert mode the form is cleared and the list reloaded. Both modes leave
    ''' branch and voucher type read-only until Nuevo.
    ''' </summary>
    Private Sub Cancelar()
        Call HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        txtSucursal.ReadOnly = True
        txtTipoComprobante.ReadOnly = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            linea = 0
            estadoDetalle = 0
            Try
                dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
            Catch ex As Exception
            End Try
            ' Reads the header and detail of Me.Tag again. CargarDetalle rebuilds dtDetalle,
            ' discarding the line edits made in memory.
            Call AsignarDataBindsBuscar()
        Else
            Limpiar()
            VerificarDatos()
        End If
    End Sub

#End Region

#Region "EVENTOS DEL BOTON ELIMINAR"

    ''' <summary>
    ''' Needs a loaded record (Me.Tag not 0) and a confirmation. On success the list is reloaded,
    ''' and the fresh binding position 0 shows the first remaining record.
    ''' </summary>
    Private Sub Eliminar()
        If Val(Me.Tag) = 0 Then Exit Sub
        Dim form As New frmMensaje
        form.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
        form.ShowDialog()
        If form.DialogResult = DialogResult.Yes Then
            If objRecepcion.Eliminar(CLng(Val(Me.Tag)), txtTecnico.Tag, txtCliente.Tag, txtFechaRecepcion.FechaCadena, dtDetalle, IpMaquina, CLng(Val(txtSucursal.Tag)), CLng(Val(txtTipoComprobante.Tag)), UsuCodigo, EmpCodigo) Then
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

#End Region

#Region "EVENTOS DE LOS BOTONES DE NAVEGACION"

    ''' <summary>
    ''' Each move reloads the list first if needed. CurrencyManager clamps Position to the valid
    ''' range, so Anterior on the first record or Siguiente on the last stays where it is.
    ''' AsignarDataBinds then reads the new current code.
    ''' </summary>
    Private Sub Primero()
        Call VerificarDatos()
        Me.BindingContext(dtCodigo).Position() = 0
        AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        Call VerificarDatos()
        Me.BindingContext(dtCodigo).Position() -= 1
        AsignarDataBinds()
    End Sub

    Private Sub Siguiente()
        Call VerificarDatos()
        Me.BindingContext(dtCodigo).Position() += 1
        AsignarDataBinds()
    End Sub

    Private Sub Ultimo()
        Call VerificarDatos()
        Me.BindingContext(dtCodigo).Position() = Me.BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub

#End Region

#Region "FUNCIONES PARA EL BOTON BUSCAR"

    ''' <summary>
    ''' Lookup over receptions joined with type, branch, client and technician. The picked
    ''' CODRECEPCION goes into Me.Tag and is shown without moving the dtCodigo position, so the next
    ''' Anterior or Siguiente continues from the earlier list position.
    ''' </summary>
    Private Sub Buscar()
        Call Buscar_Tabla("OTRECEPCION R INNER JOIN TIPOCOMPROBANTE TC ON R.CODCOMPROBANTE = TC.CODCOMPROBANTE INNER JOIN SUCURSAL S ON R.CODSUCURSAL = S.CODSUCURSAL INNER JOIN CLIENTES CL ON R.CODCLIENTE = CL.CODCLIENTE INNER JOIN OTTECNICO T ON R.CODTECNICO = T.CODTECNICO", "CAST(R.NUMRECEPCION AS VARCHAR)+' / '+TC.NUMTIPOCOMPRO ", "CODRECEPCION", "CONVERT(VARCHAR(10), R.FECHARECEPCION, 103)", "Buscar Recepción", "R.CODEMPRESA = ", "", "", "NUMSUCURSAL", "Sucursal", "RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)", "Cliente", "T.DESTECNICO", "Recepción", "", "", "")
        If Campo_clave_tablas <> 0 Then
            Me.Tag = Campo_clave_tablas
            Call AsignarDataBindsBuscar()
        End If
    End Sub

#End Region

#Region "FUNCIONES DE LOS DATOS BINDS"

    ''' <summary>
    ''' Removing every binding leaves the last pushed values in the controls as plain, editable
    ''' values. It is also required before new bindings are added, because binding the same property
    ''' twice throws.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        txtSucursal.DataBindings.Clear()
        txtTipoComprobante.DataBindings.Clear()
        txtTecnico.DataBindings.Clear()
        txtCliente.DataBindings.Clear()
        txtFechaRecepcion.DataBindings.Clear()
        lblSucursal.DataBindings.Clear()
        lblTipoComprobante.DataBindings.Clear()
        lblNumero.DataBindings.Clear()
        lblTecnico.DataBindings.Clear()
        lblCliente.DataBindings.Clear()
        lblTelefono.DataBindings.Clear()
        txtContacto.DataBindings.Clear()
        txtFechaRecepcion.Refresh()
    End Sub

    ''' <summary>
    ''' Binding Tag to dtCodigo copies the current row's CODRECEPCION into Me.Tag at once. The
    ''' header for that code is then fetched and pushed into the controls, and all bindings are
    ''' dropped at the end, so later table changes never reach the screen. With Me.Tag 0 the header
    ''' controls keep their old values.
    ''' </summary>
    Private Sub AsignarDataBinds()
        Call LimpiarDatabinds()
        Me.DataBindings.Add(New Binding("Tag", dtCodigo, "CODRECEPCION"))
        dtDescripcion.Rows.Clear()
        dtDescripcion = objRecepcion.DsRecorrerDescripcion(CLng(Val(Me.Tag)))
        If Not Val(Me.Tag) = 0 Then
            txtSucursal.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODSUCURSAL"))
            txtSucursal.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSAL"))
            lblSucursal.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
            txtTipoComprobante.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODCOMPROBANTE"))
            txtTipoComprobante.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTIPOCOMPRO"))
            lblTipoComprobante.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCOMPROBANTE"))
            lblNumero.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMRECEPCION"))
            txtFechaRecepcion.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHARECEPCION"))
            txtTecnico.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODTECNICO"))
            txtTecnico.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTECNICO"))
            lblTecnico.DataBindings.Add(New Binding("Text", dtDescripcion, "DESTECNICO"))
            txtCliente.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODCLIENTE"))
            txtCliente.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMCLIENTE"))
            lblCliente.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCLIENTE"))
            lblTelefono.DataBindings.Add(New Binding("Text", dtDescripcion, "TELEFONO"))
            txtContacto.DataBindings.Add(New Binding("Text", dtDescripcion, "CONTACTO"))

            If actualizaDetalle = True Then
                Call CargarDetalle()
            End If
        End If
        Call LimpiarDatabinds()
    End Sub

    ''' <summary>
    ''' Same as AsignarDataBinds, but it uses the Me.Tag already set by Buscar or the shown record
    ''' instead of the dtCodigo position.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()
        Call LimpiarDatabinds()
        dtDescripcion.Rows.Clear()
        dtDescripcion = objRecepcion.DsRecorrerDescripcion(CLng(Val(Me.Tag)))
        If Not Val(Me.Tag) = 0 Then
            txtSucursal.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODSUCURSAL"))
            txtSucursal.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSAL"))
            lblSucursal.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
            txtTipoComprobante.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODCOMPROBANTE"))
            txtTipoComprobante.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTIPOCOMPRO"))
            lblTipoComprobante.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCOMPROBANTE"))
            lblNumero.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMRECEPCION"))
            txtFechaRecepcion.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHARECEPCION"))
            txtTecnico.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODTECNICO"))
            txtTecnico.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMTECNICO"))
            lblTecnico.DataBindings.Add(New Binding("Text", dtDescripcion, "DESTECNICO"))
            txtCliente.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODCLIENTE"))
            txtCliente.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMCLIENTE"))
            lblCliente.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCLIENTE"))
            lblTelefono.DataBindings.Add(New Binding("Text", dtDescripcion, "TELEFONO"))
            txtContacto.DataBindings.Add(New Binding("Text", dtDescripcion, "CONTACTO"))
            If actualizaDetalle = True Then
                Call CargarDetalle()
            End If
        End If
        Call LimpiarDatabinds()
    End Sub

#End Region

#Region "FUNCIONES PARA EL DETALLE"

    ''' <summary>
    ''' Product, a nonzero quantity and a fault are required; the observation is optional. The line
    ''' is then appended, or it overwrites row linea when a grid row was picked. The grid is rebound
    ''' with the last line current, and the fields are reset for the next line.
    ''' </summary>
    Private Sub AgregarDetalle()
        If txtProducto.Tag = 0 Then
            Mensaje("Ingrese un Producto")
            txtProducto.Focus()
            Exit Sub
        End If
        If txtCantidad.TxtMonedaBase = 0.0# Then
            Mensaje("Ingrese una Cantidad")
            txtCantidad.Focus()
            Exit Sub
        End If
        If txtFalla.Text.Trim = "" Then
            Mensaje("Ingrese la Falla Aparente")
            txtFalla.Focus()
            Exit Sub
        End If
        Call MakeDatasetDetalle()
        Call MakeStyleDetalle()
        If dtDetalle.Rows.Count <> 0 Then
            dgDetalle.DataSource = dtDetalle
            Dim x As Integer = dtDetalle.Rows.Count - 1
            Dim r As New DataGridCell(x, 0)
            dgDetalle.CurrentCell = r
        Else
            dgDetalle.TableStyles.Clear()
            dgDetalle.DataSource = Nothing
        End If
        Call AgregarNuevoDetalle()
    End Sub

    ''' <summary>
    ''' Readies the entry fields for a new line. codproducto 0 makes the duplicate check in
    ''' txtProducto_Validated apply to any product, and the quantity defaults to 1.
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
        txtFalla.Text = ""
        txtObservacion.Text = ""
        If cmdGrabar.Enabled = True Then
            txtProducto.Focus()
        Else
            cmdNuevo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Copies row linea into the entry fields. It throws for an index outside the table, which
    ''' dgDetalle_MouseUp catches.
    ''' </summary>
    Private Sub CargarLineaDetalle()
        codproducto = dtDetalle.Rows(linea)("CODPRODUCTO")
        txtProducto.Tag = dtDetalle.Rows(linea)("CODPRODUCTO")
        txtProducto.Text = dtDetalle.Rows(linea)("CODIGOBARRA")
        lblProducto.Text = dtDetalle.Rows(linea)("DESPRODUCTO")
        txtCantidad.Text = dtDetalle.Rows(linea)("CANTIDAD")
        txtFalla.Text = dtDetalle.Rows(linea)("FALLA")
        txtObservacion.Text = dtDetalle.Rows(linea)("OBSERVACION")
    End Sub

    ''' <summary>
    ''' Only a line picked in the grid is deleted. With no product loaded there is nothing to delete,
    ''' so the grid selection is dropped and focus goes to Sucursal.
    ''' </summary>
    Private Sub EliminarDetalle()
        If estadoDetalle = 2 Then
            If txtProducto.Tag = 0 Then
                Try
                    dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
                Catch ex As Exception
                Finally
                    txtSucursal.Focus()
                End Try
                Exit Sub
            End If

            Dim form As New frmMensaje
            form.lblMensaje.Text = "Desea eliminar este detalle?"
            form.ShowDialog()
            If form.DialogResult = DialogResult.Yes Then
                Dim Anlinea As Integer
                Anlinea = linea
                linea = 0
                Try
                    ' Deleting a row still in the Added state removes it from Rows at once. An
                    ' index with no row ends in the "Seleccione una Linea!" message.
                    dtDetalle.Rows(Anlinea).Delete()
                Catch ex As Exception
                    Mensaje("Seleccione una Linea!")
                End Try

                '*** ACtualiza el indice de la grilla
                For Anlinea = 0 To dtDetalle.Rows.Count - 1
                    dtDetalle.Rows.Item(Anlinea)("LINEA") = Anlinea + 1
                Next
                estadoDetalle = 0
            Else
                ' When the answer is No, only the grid selection is cleared. estadoDetalle stays
                ' 2, so the line loaded in the fields can still be overwritten.
                dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
            End If
            form.Dispose()
        End If
        ' Runs whether or not anything was deleted. It rebinds the grid with the last line
        ' current, or leaves the grid unbound when the table is empty.
        If dtDetalle.Rows.Count <> 0 Then
            dgDetalle.DataSource = dtDetalle
            Dim x As Integer = dtDetalle.Rows.Count - 1
            Dim r As New DataGridCell(x, 0)
            dgDetalle.CurrentCell = r
        Else
            dgDetalle.TableStyles.Clear()
            dgDetalle.DataSource = Nothing
        End If
        Call AgregarNuevoDetalle()
    End Sub

#End Region

#Region "FUNCIONES PARA INFORME DE RECEPCION"
    ''' <summary>
    ''' Fills the reception report with the data from informe.ImpRecepcion for Me.Tag. The report
    ''' opens in a separate, maximized, non-modal viewer window.
    ''' </summary>
    Private Sub infRecepcion()
        Ver = New VerInformes
        reporte = New Reportes.impRecepcion
        reporte.SetDataSource(informe.ImpRecepcion(CLng(Val(Me.Tag))))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub


#End Region

#Region "FORMULARIO MOSTRAR CLIENTES REGISTRADOS"

    ''' <summary>
    ''' Opens the registered-clients dialog, seeded with what is typed in txtCliente.
    ''' Campo_clave_tablas is cleared before the dialog opens, so no value from an earlier lookup
    ''' remains. On OK, the chosen client's number comes back through Campo_numero_tablas.
    ''' </summary>
    Sub CargarCliente()
        Dim Clientes As New ClienteMostrador
        Dim objFuncion As New Funcion.Funcion

        Campo_clave_tablas = 0
        Clientes.TextBox2.Text = txtCliente.Text
        Clientes.TextBox4.Focus()
        Clientes.ShowDialog()

        If Clientes.DialogResult = Windows.Forms.DialogResult.OK Then
            ' On OK the new client's number is validated, as if focus had left the field, which
            ' also applies the VENTASCONFIG check.
            txtCliente.Text = Campo_numero_tablas
            txtCliente_Validated(Me, Nothing)
        Else
            ' On cancel, the typed client is left unchanged and focus returns to it.
            txtCliente.Focus()
        End If
        Clientes.Dispose()
    End Sub

#End Region

End Class

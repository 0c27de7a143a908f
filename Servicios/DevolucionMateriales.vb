Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D

Public Class DevolucionMateriales
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Data access object for this form: the record list, the header, the detail and the insert,
    ''' modify and delete calls all go through it.
    ''' </summary>
    Dim sentDevolucionMateriales As New sentDevolucionMateriales.DevolucionMateriales

    ''' <summary>
    ''' When True, the next VerificarDatos reloads the list of record keys; Grabar, Cancelar and
    ''' Eliminar set it so that navigation after them sees the current table.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' dtCodigo holds the CODOTDEVOLUCION keys that the navigation buttons walk through with the
    ''' form's BindingContext; dtDescripcion holds the header of the record being shown and is
    ''' replaced on each binding.
    ''' </summary>
    Dim dtCodigo, dtDescripcion As DataTable
    ''' <summary>
    ''' Detail lines being edited, built by MakeTableDetalle and shown in dgDetalle; the whole table
    ''' is passed to Insertar, Modificar and Eliminar.
    ''' </summary>
    Dim dtDetalle As DataTable

    ''' <summary>
    ''' Colour names written back to the configuration file in _Closing; only ColorChanged assigns
    ''' them.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String

    ''' <summary>
    ''' Detail entry mode: 0 makes MakeDatasetDetalle append a new line, while 2 (set by a grid
    ''' click) makes it overwrite the line at index linea and then return to 0.
    ''' </summary>
    Dim estadoDetalle As Integer
    ''' <summary>
    ''' Zero-based index into dtDetalle of the line picked in the grid.
    ''' </summary>
    Dim linea As Integer
    ''' <summary>
    ''' Scratch row and row number used by MakeDatasetDetalle when it appends a line.
    ''' </summary>
    Dim newRow1 As DataRow
    Dim i As Integer
    Dim canDecimales As Integer
    Dim dias As Decimal
    Dim importe As Decimal
    Dim porcentaje As Decimal
    ''' <summary>
    ''' AsignarDataBinds loads the detail only while this is True; Grabar clears it around the list
    ''' reload after an insert, so the intermediate binding does not load a detail that is replaced
    ''' at once.
    ''' </summary>
    Dim actualizaDetalle As Boolean
    ''' <summary>
    ''' Result of the last TxtMoneda3_Validated check; Volcar2 and Enter in TxtMoneda3 add the line
    ''' only when it is True.
    ''' </summary>
    Dim agregaDetalle As Boolean

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Repaints with the new gradient and keeps the colour names so _Closing can store them.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor;
    ''' any exception while building or using the brush is swallowed, leaving the background
    ''' unpainted for that pass.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim backgroundGradient As Brush
        Try
            backgroundGradient = _
                New LinearGradientBrush(ClientRectangle, _
                                        TopLeftColor.Color, _
                                        BottomRightColor.Color, _
                                        LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(backgroundGradient, ClientRectangle)
        Catch
        Finally
            ' The brush is still Nothing when its constructor threw, so it is disposed only if it
            ' was created.
            If Not (backgroundGradient Is Nothing) Then _
                backgroundGradient.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The style is rebuilt because the DESCRIPCION column width is computed from the form width;
    ''' errors while rebuilding are ignored.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            MakeStyleDetalle()
        Catch ex As Exception
        End Try
        Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the running assembly. Under configuration/Usuario, an
    ''' add entry whose key equals the form name sets the window state (value 1 maximized, anything
    ''' else normal). Keys with Color1 and Color2 appended give the gradient colours by name.
    ''' </summary>
    Private Sub Configuraciones()
        Dim CurrentAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim strModuleName As String = CurrentAssembly.Location
        Dim appPath As String = strModuleName
        appPath = System.IO.Path.GetDirectoryName(strModuleName)

        Dim fileInfo As New System.IO.FileInfo(appPath & "\" & "ElriVo.xml")

        Dim doc As New Xml.XmlDocument
        ' There is no error handling here, so a missing file or a missing configuration or Usuario
        ' element raises out of _Load.
        doc.Load(fileInfo.FullName)

        Dim nodo As Xml.XmlNode
        For Each nodo In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Writes the window state (1 when maximized, else 0) and the two colour names into the same
    ''' add entries and saves the file; keys not already present are not created.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim CurrentAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim strModuleName As String = CurrentAssembly.Location
        Dim appPath As String = strModuleName
        appPath = System.IO.Path.GetDirectoryName(strModuleName)

        Dim fileInfo As New System.IO.FileInfo(appPath & "\" & "ElriVo.xml")

        Dim doc As New Xml.XmlDocument
        doc.Load(fileInfo.FullName)

        Dim nodo As Xml.XmlNode
        For Each nodo In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then nodo.Attributes.GetNamedItem("value").Value = Color1
                If nodo.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then nodo.Attributes.GetNamedItem("value").Value = Color2
            End If
        Next

        doc.Save(fileInfo.FullName)
    End Sub

    ''' <summary>
    ''' Closes the form on Esc (character 27); Texto attaches it to the form's KeyPress.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keychar As Short
        keychar = Asc(e.KeyChar)
        If keychar = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Browsing mode: navigation and record commands on, save and cancel off, detail add and delete
    ''' images hidden. Elsewhere cmdGrabar.Enabled is read as the flag that a record is being
    ''' edited.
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
    ''' Editing mode, the exact opposite of HabilitarBotones; the detail images become visible.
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
    ''' Reloads the company's record keys only when CargarDatos is set, then binds the current
    ''' position; a freshly loaded table starts at its first row, so after a reload the first record
    ''' is shown.
    ''' </summary>
    Private Sub VerificarDatos()

        If CargarDatos Then
            dtCodigo.Rows.Clear()
            dtCodigo = sentDevolucionMateriales.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Resets header and detail to an empty record. A Tag of 0 means no code chosen; Me.Tag of 0
    ''' means no record loaded, which Eliminar and AsignarDataBinds test. dtDetalle must already
    ''' exist, which is why _Load calls Texto first.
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
        TextBox3.Text = ""
        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""
        TxtMoneda3.Text = ""
        TxtMoneda4.Tag = 0
        TxtMoneda4.Text = ""
        TxtMoneda5.Text = ""
        TxtMoneda6.Text = ""
        Label2.Text = ""
        Label7.Text = ""
        Label13.Text = ""
        Label16.Text = ""
        Fecha1.ResetText()
        dtDetalle.Rows.Clear()
        dgDetalle.DataSource = Nothing
        dgDetalle.TableStyles.Clear()
        linea = 0
        estadoDetalle = 0
        ' UnSelect can fail when the grid has no current row, so the error is ignored.
        Try
            dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Creates the key, header and detail tables and sets captions, fonts and tool tips; it must
    ''' run before anything that touches dtDetalle.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")

        MakeTableDetalle()

        Label1.Text = "Sucursal*"
        Label3.Text = "Tipo de Comprobante*"
        Label4.Text = "Número"
        Label5.Text = "Fecha de Movimiento"
        Label17.Text = "Pedido Nº*"
        Label6.Text = "Moneda*"
        Label9.Text = "Cotización 1"
        Label10.Text = "Cotización 2"
        Label12.Text = "Cantidad"
        Label14.Text = "Material*"

        Label4.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        Label16.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        Label16.ForeColor = System.Drawing.Color.IndianRed
        Label17.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        TextBox4.Font = New Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        TextBox4.ForeColor = System.Drawing.Color.IndianRed
        ' Quantity boxes use the quantity decimals; the cost and IVA boxes stay hidden but are
        ' still filled and copied into each detail line.
        TxtMoneda3.TxtMonedaDecimales = CANDECIMALESCANTIDAD
        TxtMoneda6.TxtMonedaDecimales = CANDECIMALESCANTIDAD
        TxtMoneda4.Visible = False
        TxtMoneda5.Visible = False
        TxtMoneda6.Visible = False

        cmdGrabar.Text = "&Grabar"
        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")

        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' Order matters: Texto builds the tables that Limpiar clears, Configuraciones restores window
    ''' and colours, HabilitarBotones starts in browsing mode, and VerificarDatos (CargarDatos
    ''' starts True) loads the key list and shows the first record.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Texto()
        Limpiar()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
    End Sub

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
    ''' Validates the quantity first so agregaDetalle reflects the current value, then adds the line
    ''' only if it passed.
    ''' </summary>
    Private Sub Volcar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        TxtMoneda3_Validated(sender, e)
        If agregaDetalle Then
            AgregarDetalle()
        End If
    End Sub

    Private Sub Borrar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarDetalle()
    End Sub

    ''' <summary>
    ''' Starts a new record in editing mode with the user's sucursal and today's date. The date is
    ''' set before MonedaPredeterminada because the rates it loads are looked up for Fecha1.
    ''' </summary>
    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        TextBox1.Tag = SucCodigo
        TextBox1.Text = funcion.Descripcion_Tabla("NUMSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        Label13.Text = funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        Fecha1.Text = Now.ToShortDateString
        MonedaPredeterminada()
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Refuses when the work order linked to the record's pedido has a closing date. On
    ''' confirmation the save button caption becomes the marker Grabar and Cancelar use to tell a
    ''' modification from an insert; with detail lines present, sucursal and comprobante are locked.
    ''' </summary>
    Private Sub Modificar()
        Dim CODOT As Long = funcion.Validar_Tabla("CODOT", "OTPEDIDOCABECERA", "CODOTPEDIDO", TextBox4.Tag, EmpCodigo)
        If funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10), FECHACIERRE, 103), '')", "OTCABECERA", "CODOT", CODOT, EmpCodigo) <> "" Then
            Mensaje("Este registro no puede ser modificado por que la Orden a la cual hace referencia está cerrada")
            Exit Sub
        End If
        Dim obj As New frmMensaje
        obj.lblMensaje.Text = "Desea modificar el Comprobante"
        obj.ShowDialog()
        If obj.DialogResult = Windows.Forms.DialogResult.Yes Then
            DeshabilitarBotones()
            cmdGrabar.Text = "&Grabar Mod."
            If dtDetalle.Rows.Count > 0 Then
                TextBox1.ReadOnly = True
                TextBox2.ReadOnly = True
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
        End If
        obj.Dispose()
        Fecha1.Focus()
    End Sub

    ''' <summary>
    ''' Validates the header fields in screen order, stopping at the first failure with focus on it;
    ''' Label16 holds the next comprobante number and is blank when the range is exhausted or
    ''' missing.
    ''' </summary>
    Private Sub Grabar()
        If TextBox1.Text.Trim = "" Then
            Mensaje("Ingrese una Sucursal")
            TextBox1.Focus()
            Exit Sub
        End If
        If TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese un Tipo de Comprobante")
            TextBox2.Focus()
            Exit Sub
        End If
        If Label16.Text = "" Then
            Mensaje("Este comprobante no tiene un rango asignado")
            TextBox2.Focus()
            Exit Sub
        End If
        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una fecha de Movimiento")
            Fecha1.Focus()
            Exit Sub
        End If
        If TextBox4.Text = "" Then
            Mensaje("Ingrese una Orden")
            TextBox4.Focus()
            Exit Sub
        End If
        If TextBox3.Text = "" Then
            Mensaje("Ingrese una Moneda")
            TextBox3.Focus()
            Exit Sub
        End If
        If Not IsNumeric(TxtMoneda1.Text) Then
            Mensaje("Ingrese una Cotización")
            TxtMoneda1.Focus()
            Exit Sub
        End If
        ' Reached only after IsNumeric accepted the text; a zero rate is rejected as well.
        If CDec(TxtMoneda1.Text) = 0 Then
            Mensaje("La cotización no puede ser 0")
            TxtMoneda1.Focus()
            Exit Sub
        End If
        If Not IsNumeric(TxtMoneda2.Text) Then
            Mensaje("Ingrese una Cotización")
            TxtMoneda2.Focus()
            Exit Sub
        End If
        If CDec(TxtMoneda2.Text) = 0 Then
            Mensaje("La cotización no puede ser 0")
            TxtMoneda2.Focus()
            Exit Sub
        End If
        ' With no detail lines, the entry fields are cleared and focus goes to the material box.
        If dtDetalle.Rows.Count = 0 Then
            Mensaje("Ingrese el detalle de Pedido")
            AgregarNuevoDetalle()
            Exit Sub
        End If
        ' The caption separates the two paths: an insert sends the machine IP, while a
        ' modification sends the record key and its existing number from Label16.
        If cmdGrabar.Text = "&Grabar" Then
            If sentDevolucionMateriales.Insertar(Fecha1.FechaCadena, Val(TextBox4.Tag), TextBox3.Tag, TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, dtDetalle, IpMaquina, Val(TextBox1.Tag), Val(TextBox2.Tag), UsuCodigo, EmpCodigo, "") Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                Exit Sub
            End If
        Else
            If sentDevolucionMateriales.Modificar(Val(Me.Tag), Label16.Text, Val(TextBox2.Tag), Fecha1.FechaCadena, Val(TextBox4.Tag), TextBox3.Tag, TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, dtDetalle, Val(TextBox1.Tag), UsuCodigo, EmpCodigo, "") Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
                Exit Sub
            End If
        End If
        ' Runs only after a successful save; both failure branches exit above and leave the form
        ' in editing mode.
        ImprimirComprobante()
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        TextBox1.ReadOnly = False
        TextBox2.ReadOnly = False
        ' A modification stays on the same record. After an insert the form is cleared, the key
        ' list reloaded and the last key bound, which shows the inserted record when
        ' DsRecorrerCodigo returns it last.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            estadoDetalle = 0
        Else
            Limpiar()
            actualizaDetalle = False
            VerificarDatos()
            actualizaDetalle = True
            Me.BindingContext.Item(dtCodigo).Position = Me.BindingContext.Item(dtCodigo).Count - 1
            AsignarDataBinds()
        End If
    End Sub

    ''' <summary>
    ''' Leaves editing mode. A cancelled modification rebinds the record from the database by
    ''' Me.Tag, discarding edits; a cancelled new record clears the form and reloads the list, which
    ''' shows the first record.
    ''' </summary>
    Private Sub Cancelar()
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        TextBox1.ReadOnly = False
        TextBox2.ReadOnly = False
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            linea = 0
            estadoDetalle = 0
            Try
                dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
            Catch ex As Exception
            End Try
            AsignarDataBindsBuscar()
        Else
            Limpiar()
            VerificarDatos()
        End If
    End Sub

    ''' <summary>
    ''' Acts only when a record is loaded and refuses, like Modificar, when the linked work order is
    ''' closed; after a successful delete the list is reloaded and the first record shown.
    ''' </summary>
    Private Sub Eliminar()
        If Val(Me.Tag) <> 0 Then
            Dim CODOT As Long = funcion.Validar_Tabla("CODOT", "OTPEDIDOCABECERA", "CODOTPEDIDO", TextBox4.Tag, EmpCodigo)
            If funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10), FECHACIERRE, 103), '')", "OTCABECERA", "CODOT", CODOT, EmpCodigo) <> "" Then
                Mensaje("Este registro no puede ser eliminado por que la Orden a la cual hace referencia está cerrada")
                Exit Sub
            End If
            Dim obj As New frmMensaje
            obj.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
            obj.ShowDialog()
            If obj.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentDevolucionMateriales.Eliminar(Val(Me.Tag), Label16.Text, Val(TextBox2.Tag), Fecha1.FechaCadena, Val(TextBox4.Tag), dtDetalle, Val((TextBox1.Tag)), UsuCodigo, EmpCodigo, "") Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            End If
        End If
        cmdNuevo.Focus()
    End Sub

#Region " Navegación "

    ''' <summary>
    ''' Each move calls VerificarDatos first so a pending reload happens before the position
    ''' changes. The CurrencyManager keeps the position within the list, so Anterior on the first
    ''' record and Siguiente on the last stay put.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        Me.BindingContext.Item(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        VerificarDatos()
        Me.BindingContext.Item(dtCodigo).Position -= 1
        AsignarDataBinds()
    End Sub

    Private Sub Siguiente()
        VerificarDatos()
        Me.BindingContext.Item(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub

    Private Sub Ultimo()
        VerificarDatos()
        Me.BindingContext.Item(dtCodigo).Position = Me.BindingContext.Item(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub

    ''' <summary>
    ''' Opens the search over returns joined to comprobante, sucursal, pedido and work order. The
    ''' chosen key is not a position in dtCodigo, so the record is bound by key with
    ''' AsignarDataBindsBuscar; a key of 0 means nothing was chosen.
    ''' </summary>
    Private Sub Buscar()
        buscar_Tabla("OTDEVOLUCIONCABECERA OT INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL INNER JOIN OTPEDIDOCABECERA OTC ON OT.CODOTPEDIDO = OTC.CODOTPEDIDO INNER JOIN OTCABECERA OTCA ON OTC.CODOT = OTCA.CODOT ", _
        "CAST(OT.NUMOTDEVOLUCION AS VARCHAR)+' / '+TC.NUMTIPOCOMPRO", "CODOTDEVOLUCION", "CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103)", "Buscar Devolucion", "OT.CODEMPRESA = ", "", "", "NUMSUCURSAL", "Sucursal", "OTCA.NUMOT", "Orden Nº", "OTC.NUMOTPEDIDO", "Pedido Nº", "", "", "")
        If Campo_clave_tablas <> 0 Then
            Me.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar()
        End If
    End Sub

#End Region

#Region " Datos "

    ''' <summary>
    ''' Takes the first currency row ordered by PRIORIDAD, then sets decimals and loads its rates.
    ''' Any failure, including no rows at all, is swallowed; the warning appears whenever no
    ''' currency number was filled.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dtMoneda As New DataTable
            dtMoneda = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables("Table")
            TextBox3.Tag = dtMoneda.Rows(0)("CODMONEDA")
            TextBox3.Text = dtMoneda.Rows(0)("NUMMONEDA")
            Label7.Text = dtMoneda.Rows(0)("DESMONEDA")
            DecimalMoneda()
            MonedaCotizacion()
        Catch
        Finally
            If TextBox3.Text = "" Then
                Mensaje("No existe una moneda predeterminada, por favor ingrese una")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selling rates of the currency in TextBox3.Tag for the Fecha1 date; failures are
    ''' swallowed, and a missing or zero first rate triggers the warning.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Try
            Dim dtCotizacion As New DataTable
            dtCotizacion = funcion.Moneda_Cotizacion(EmpCodigo, TextBox3.Tag, Fecha1.FechaCadena).Tables("Table")
            TxtMoneda1.TextoSQL(dtCotizacion.Rows(0)("COTIZACION1VENTA"))
            TxtMoneda2.TextoSQL(dtCotizacion.Rows(0)("COTIZACION2VENTA"))
        Catch ex As Exception
        Finally
            ' OrElse stops before the numeric comparison when the text is empty.
            If TxtMoneda1.Text = "" OrElse TxtMoneda1.Text = 0 Then
                Mensaje("No existe una cotización cargada para la fecha " & Fecha1.FechaCadena & " , por favor ingrese una")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Rate boxes get the amount decimals only when the company works with decimals; canDecimales
    ''' follows the currency's own DECIMALES setting, either 0 or the amount decimals.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.DecimalPrincipal(EmpCodigo) = False Then
            TxtMoneda1.TxtMonedaDecimales = 0
            TxtMoneda2.TxtMonedaDecimales = 0
        Else
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
        End If
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", TextBox3.Tag, EmpCodigo) = "0" Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Cost boxes use the decimals of the product's currency, read from TxtMoneda4.Tag, so that tag
    ''' must be set before the costs are formatted.
    ''' </summary>
    Private Sub DecimalMonedaProducto()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", TxtMoneda4.Tag, EmpCodigo) = "0" Then
            TxtMoneda4.TxtMonedaDecimales = 0
            TxtMoneda5.TxtMonedaDecimales = 0
        Else
            TxtMoneda4.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda5.TxtMonedaDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    ''' <summary>
    ''' Removes every binding. The binding methods call it before and after binding, so controls
    ''' keep the values they received but stay detached, and later edits never write back into the
    ''' tables.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        Fecha1.DataBindings.Clear()
        Label2.DataBindings.Clear()
        Label13.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label7.DataBindings.Clear()
        Fecha1.Refresh()
    End Sub

    ''' <summary>
    ''' Binds Me.Tag to CODOTDEVOLUCION at the current dtCodigo position to read the key, loads that
    ''' header and copies its fields into the controls. With an empty list Me.Tag is 0 and the
    ''' controls are left as they are.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        'Al tag le pasamos el CODOTDEVOLUCION
        Me.DataBindings.Add(New Binding("Tag", dtCodigo, "CODOTDEVOLUCION"))
        'Creamos en dtDescripcion un solo registro para certificar que no de error
        dtDescripcion.Rows.Clear()
        dtDescripcion = sentDevolucionMateriales.DsRecorrerDescripcion(Val(Me.Tag))
        'Si no hay registro que no asigne
        If Val(Me.Tag) <> 0 Then
            TextBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODSUCURSAL"))
            TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSAL"))
            Label13.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
            TextBox2.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODCOMPROBANTE"))
            TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMCOMPROBANTE"))
            Label2.DataBindings.Add(New Binding("Text", dtDescripcion, "TIPOCOMPROBANTE"))
            ' The printer lookup reads TextBox1.Tag and TextBox2.Tag, so it must come after those
            ' two bindings.
            nomImpresora = funcion.Descripcion_Tabla("IMPRESORA", "DETPC", "CODSUCURSAL = " & TextBox1.Tag & " AND " & "CODCOMPROBANTE = " & TextBox2.Tag & " AND " & "IP", IpMaquina, EmpCodigo)
            Label16.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMERO"))
            Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAMOVIMIENTO"))
            TextBox4.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODOTPEDIDO"))
            TextBox4.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMOTPEDIDO"))
            TextBox3.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODMONEDA"))
            TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMMONEDA"))
            Label7.DataBindings.Add(New Binding("Text", dtDescripcion, "DESMONEDA"))
            ' Reads the currency code bound into TextBox3.Tag just above, so the decimals are in
            ' place before the rates are shown.
            DecimalMoneda()
            ' The rates are shown formatted (7.500); the bindings only read, as Mono could not parse them back.
            TxtMoneda1.DataBindings.Add(New Binding("Text", dtDescripcion, "COTIZACION1", False, DataSourceUpdateMode.Never))
            TxtMoneda2.DataBindings.Add(New Binding("Text", dtDescripcion, "COTIZACION2", False, DataSourceUpdateMode.Never))
            TxtMoneda1.TextoSQL(TxtMoneda1.Text)
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)
            If actualizaDetalle Then
                CargarDetalle()
            End If
        End If
        LimpiarDatabinds()
    End Sub

    ''' <summary>
    ''' Same copy as AsignarDataBinds, but Me.Tag is already set by Buscar or by the current record
    ''' instead of coming from dtCodigo, and the detail is always loaded.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()
        LimpiarDatabinds()
        dtDescripcion.Rows.Clear()
        dtDescripcion = sentDevolucionMateriales.DsRecorrerDescripcion(Val(Me.Tag))
        If Val(Me.Tag) <> 0 Then
            TextBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODSUCURSAL"))
            TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSAL"))
            Label13.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
            TextBox2.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODCOMPROBANTE"))
            TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMCOMPROBANTE"))
            Label2.DataBindings.Add(New Binding("Text", dtDescripcion, "TIPOCOMPROBANTE"))
            nomImpresora = funcion.Descripcion_Tabla("IMPRESORA", "DETPC", "CODSUCURSAL = " & TextBox1.Tag & " AND " & "CODCOMPROBANTE = " & TextBox2.Tag & " AND " & "IP", IpMaquina, EmpCodigo)
            Label16.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMERO"))
            Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHAMOVIMIENTO"))
            TextBox4.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODOTPEDIDO"))
            TextBox4.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMOTPEDIDO"))
            TextBox5.Tag = funcion.Validar_Tabla("ESTADO", "OTCABECERA", "CODOT", TextBox4.Tag, EmpCodigo)
            TextBox3.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODMONEDA"))
            TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMMONEDA"))
            Label7.DataBindings.Add(New Binding("Text", dtDescripcion, "DESMONEDA"))
            DecimalMoneda()
            TxtMoneda1.DataBindings.Add(New Binding("Text", dtDescripcion, "COTIZACION1", False, DataSourceUpdateMode.Never))
            TxtMoneda2.DataBindings.Add(New Binding("Text", dtDescripcion, "COTIZACION2", False, DataSourceUpdateMode.Never))
            TxtMoneda1.TextoSQL(TxtMoneda1.Text)
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)
            CargarDetalle()
        End If
        LimpiarDatabinds()
    End Sub

    ''' <summary>
    ''' Asks whether to print. While no printer name is known, each OK re-reads the DETPC printer
    ''' for this sucursal, comprobante and machine and checks it with PrinterSettings.IsValid;
    ''' Cancel leaves the loop. When a printer is found, the order report for Me.Tag is sent to it.
    ''' </summary>
    Private Sub ImprimirComprobante()
        Dim obj As New frmMensaje
        obj.lblMensaje.Text = "Desea imprimir este Comprobante"
        obj.ShowDialog()
        If obj.DialogResult = Windows.Forms.DialogResult.Yes Then
            While nomImpresora = ""
                Mensaje("No ha seleccionado una impresora")
                If MsgBox("Ingrese un nombre de impresora... Seleccione OK para imprimir", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, "Impresión de Comprobante") = MsgBoxResult.Ok Then
                    nomImpresora = funcion.Descripcion_Tabla("IMPRESORA", "DETPC", "CODSUCURSAL = " & TextBox1.Tag & " AND " & "CODCOMPROBANTE = " & TextBox2.Tag & " AND " & "IP", IpMaquina, EmpCodigo)
                    Dim DocumentoImp As New System.Drawing.Printing.PrintDocument
                    DocumentoImp.PrinterSettings.PrinterName = nomImpresora
                    If DocumentoImp.PrinterSettings.IsValid = False Then
                        Mensaje("La impresora especificada no es válida")
                        nomImpresora = ""
                    End If
                    DocumentoImp.Dispose()
                Else
                    Exit While
                End If
            End While
            If nomImpresora = "" Then
                Mensaje("Comprobante no impreso")
            Else
                Mensaje("Imprimiendo Comprobante")
                Ver = New VerInformes
                reporte = New Reportes.impOrdenTrabajo
                reporte.SetDataSource(informe.ImpOrdenTrabajo(Val(Me.Tag)))
                reporte.PrintOptions.PrinterName = nomImpresora
                reporte.PrintToPrinter(1, False, 0, 0)
            End If
        Else
            Mensaje("Comprobante no impreso")
        End If
        obj.Dispose()
    End Sub

#End Region

#Region " Keys_Down PRESS "

    ''' <summary>
    ''' Keys missing from StringCadena are dropped. Enter moves on to TextBox2; * opens the sucursal
    ''' search only while the box is editable, and a chosen row fills code, number and description.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim keychar As Short
        keychar = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(keychar)) = 0 Then
            keychar = 0
        Else
            If keychar = 13 Then
                TextBox2.Focus()
            End If
            If keychar = 42 And TextBox1.ReadOnly = False Then
                buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                keychar = 0
            End If
        End If
        ' Setting keychar to 0 marks the key as handled, so a rejected character, or the * itself,
        ' never reaches the text.
        If keychar = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim keychar As Short
        keychar = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(keychar)) = 0 Then
            keychar = 0
        Else
            If keychar = 13 Then
                Fecha1.Focus()
            End If
            If keychar = 42 And TextBox2.ReadOnly = False Then
                buscar_Tabla("TIPOCOMPROBANTE", "DESCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "Buscar Tipo de Comprobante", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                keychar = 0
            End If
        End If
        If keychar = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' No character filter here; Enter moves to the pedido and * shows the date control's message.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim Keychar As Short
        Keychar = Asc(e.KeyChar)
        If Keychar = 13 Then
            TextBox4.Focus()
        End If
        If Keychar = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim keychar As Short
        keychar = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(keychar)) = 0 Then
            keychar = 0
        Else
            If keychar = 13 Then
                TextBox3.Focus()
            End If
            ' The pedido search shows the date in its number column, so the pedido number is read
            ' back by key instead of from Campo_numero_tablas. Unlike the sucursal and comprobante
            ' boxes, * works here even when the box is read-only.
            If keychar = 42 Then
                buscar_Tabla("OTPEDIDOCABECERA OTPC INNER JOIN TIPOCOMPROBANTE TC ON OTPC.CODCOMPROBANTE = TC.CODCOMPROBANTE", "RTRIM(TC.NUMTIPOCOMPRO) +' - '+ CAST(NUMOTPEDIDO AS VARCHAR)", "CODOTPEDIDO", "CONVERT(VARCHAR(10), OTPC.FECHAMOV, 103)", "Buscar Pedido de Materiales", "OTPC.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = funcion.Descripcion_Tabla("NUMOTPEDIDO", "OTPEDIDOCABECERA", "CODOTPEDIDO", Campo_clave_tablas, EmpCodigo)
                End If
                keychar = 0
            End If
        End If
        If keychar = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim keychar As Short
        keychar = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(keychar)) = 0 Then
            keychar = 0
        Else
            If keychar = 13 Then
                TxtMoneda1.Focus()
                ' Enter is swallowed here after moving to the first rate, unlike in the boxes
                ' above.
                keychar = 0
            End If
            If keychar = 42 Then
                buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Label7.Text = Campo_descripcion_tablas
                End If
                keychar = 0
            End If
        End If
        If keychar = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim keychar As Short
        keychar = Asc(e.KeyChar)
        If keychar = 13 Then
            TxtMoneda2.Focus()
        End If
        If keychar = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub TxtMoneda2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda2.KeyPress
        Dim keychar As Short
        keychar = Asc(e.KeyChar)
        If keychar = 13 Then
            TextBox6.Focus()
        End If
        If keychar = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim keychar As Short
        keychar = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(keychar)) = 0 Then
            keychar = 0
        Else
            ' Enter on an empty material ends detail entry by jumping to Grabar, or to Nuevo when
            ' browsing; with a material it goes on to the quantity.
            If keychar = 13 Then
                If TextBox6.Text = "" Then
                    If cmdGrabar.Enabled Then
                        cmdGrabar.Focus()
                    Else
                        cmdNuevo.Focus()
                    End If
                Else
                    TxtMoneda3.Focus()
                End If
                keychar = 0
            End If
            If keychar = 42 Then
                ' The search lists only products in the detail of the pedido in TextBox4.Tag,
                ' showing their original code and ordered quantity.
                buscar_Tabla("PRODUCTOS P INNER JOIN OTPEDIDODETALLE OTPD ON P.CODPRODUCTO = OTPD.CODPRODUCTO", "P.DESPRODUCTO", "P.CODPRODUCTO", "P.CODIGOBARRA", "Buscar Materiales", "OTPD.CODOTPEDIDO = " & TextBox4.Tag & " AND P.CODEMPRESA =", "", "", "P.CODIGOORIGINAL", "Código Original", "OTPD.CANTIDAD", "Cantidad", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox6.Tag = Campo_clave_tablas
                    TextBox6.Text = Campo_numero_tablas
                    TextBox5.Text = Campo_descripcion_tablas
                End If
                keychar = 0
            End If
        End If
        If keychar = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TxtMoneda3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda3.KeyPress
        Dim keychar As Short
        keychar = Asc(e.KeyChar)
        ' Enter runs the same validate-then-add path as clicking Volcar2.
        If keychar = 13 Then
            TxtMoneda3_Validated(sender, e)
            If agregaDetalle Then
                AgregarDetalle()
            End If
        End If
        If keychar = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Up and Down arrows cycle through the fields in the order TextBox1, TextBox2, Fecha1,
    ''' TextBox4, TextBox3, TxtMoneda1, TxtMoneda2, TextBox6, TxtMoneda3, wrapping from the last
    ''' back to the first; each handler below covers one field.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda3.Focus()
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
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Txtmoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Txtmoneda2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Textbox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda2.Focus()
                e.Handled = True
            Case Keys.Down
                TxtMoneda3.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Txtmoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

#End Region

#Region " Validateds "

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox1, Label13, "CODSUCURSAL", "SUCURSAL", "DESSUCURSAL", "NUMSUCURSAL", EmpCodigo))
    End Sub

    ''' <summary>
    ''' While a new comprobante is entered, computes its next number from DETPC for this sucursal,
    ''' comprobante and machine: ULTIMO plus one, blanked when it passes RANGO2. With ULTIMO 149 and
    ''' RANGO2 150 the number is 150; with ULTIMO 150 it becomes 151 and is blanked.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox2, Label2, "CODCOMPROBANTE", "TIPOCOMPROBANTE", "DESCOMPROBANTE", "NUMTIPOCOMPRO", EmpCodigo))
        If cmdGrabar.Enabled = True And TextBox2.ReadOnly = False Then
            If Not TextBox2.Tag = 0 Then
                nomImpresora = ""
                Try
                    nomImpresora = funcion.Descripcion_Tabla("IMPRESORA", "DETPC", "CODSUCURSAL = " & TextBox1.Tag & " AND " & "CODCOMPROBANTE = " & TextBox2.Tag & " AND " & "IP", IpMaquina, EmpCodigo)
                    If funcion.Validar_Tabla_cod_string("ULTIMO", "DETPC", "CODSUCURSAL = " & TextBox1.Tag & " AND " & "CODCOMPROBANTE = " & TextBox2.Tag & " AND " & "IP", IpMaquina, EmpCodigo) = True Then
                        Label16.Text = funcion.Descripcion_Tabla("ULTIMO", "DETPC", "CODSUCURSAL = " & TextBox1.Tag & " AND " & "CODCOMPROBANTE = " & TextBox2.Tag & " AND " & "IP", IpMaquina, EmpCodigo)
                    Else
                        Label16.Text = ""
                    End If
                    If Not Label16.Text = "" Then
                        ' Option Strict Off lets the numeric sum be assigned straight to Text.
                        Label16.Text = Val(Label16.Text) + 1
                        If Val(Label16.Text) > funcion.Validar_Tabla("RANGO2", "DETPC", "CODSUCURSAL = " & TextBox1.Tag & " AND " & "CODCOMPROBANTE = " & TextBox2.Tag & " AND " & "IP", IpMaquina, EmpCodigo) Then
                            Label16.Text = ""
                        End If
                    End If
                Catch
                    ' After this Catch the Finally block sees the blank number too, so the range
                    ' message follows this one.
                    Mensaje("A ocurrido un error con el nombre de impresora y el último número de comprobante")
                    nomImpresora = ""
                    TextBox2.Tag = 0
                    TextBox2.Text = ""
                    Label2.Text = ""
                    Label16.Text = ""
                Finally
                    ' A blank number clears the comprobante and returns focus to it; otherwise a
                    ' printer name that is empty, 0, or rejected by PrinterSettings.IsValid is
                    ' reported, and in the last case cleared.
                    If Label16.Text = "" Then
                        Mensaje("Este comprobante no tiene un rango de número asignado")
                        nomImpresora = ""
                        TextBox2.Tag = 0
                        TextBox2.Text = ""
                        Label2.Text = ""
                        Label16.Text = ""
                        TextBox2.Focus()
                    Else
                        If nomImpresora = "" Or nomImpresora = "0" Then
                            Mensaje("Esta maquina no tiene definida una impresora válida")
                        Else
                            Dim DocumentoImp As New System.Drawing.Printing.PrintDocument
                            DocumentoImp.PrinterSettings.PrinterName = nomImpresora
                            If DocumentoImp.PrinterSettings.IsValid = False Then
                                Mensaje("La impresora especificada no es válida")
                                nomImpresora = ""
                            End If
                            DocumentoImp.Dispose()
                        End If
                    End If
                End Try
            End If
        Else
            nomImpresora = ""
            Label16.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Shows the date control's own message whenever the date is left.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        ' A throwaway Label receives the description the helper fills in. TextBox5.Tag gets the
        ' pedido's work order; while editing, a closed order rejects the pedido, otherwise that
        ' value is stamped into ESTADO of every detail line already entered.
        Dim Label As New Label
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox4, Label, "CODOTPEDIDO", "OTPEDIDOCABECERA", "NUMOTPEDIDO", "NUMOTPEDIDO", EmpCodigo))
        TextBox5.Tag = funcion.Validar_Tabla("CODOT", "OTPEDIDOCABECERA", "CODOTPEDIDO", TextBox4.Tag, EmpCodigo)
        If cmdGrabar.Enabled And Not TextBox4.Tag = 0 Then
            If funcion.Descripcion_Tabla("ISNULL(CONVERT(VARCHAR(10), FECHACIERRE, 103), '')", "OTCABECERA", "CODOT", TextBox5.Tag, EmpCodigo) <> "" Then
                Mensaje("La Orden está cerrada")
                TextBox4.Tag = 0
                TextBox4.Text = ""
                TextBox4.Focus()
                Exit Sub
            Else
                If dtDetalle.Rows.Count > 0 Then
                    For i As Integer = 0 To dtDetalle.Rows.Count - 1
                        dtDetalle.Rows(i)("ESTADO") = TextBox5.Tag
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' An empty currency falls back to the default one; otherwise decimals and rates are reloaded
    ''' for the date, replacing any rates typed by hand.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox3, Label7, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo))
        If TextBox3.Text = "" Then
            MonedaPredeterminada()
        Else
            DecimalMoneda()
            MonedaCotizacion()
        End If
    End Sub

    ''' <summary>
    ''' Rejects a material already in the detail: when adding, any matching line; when editing line
    ''' linea, any other line. Then it prefills the quantity with what is still returnable and loads
    ''' the product's currency, costs and IVA rate into the hidden boxes.
    ''' </summary>
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Dim Label As New Label
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox6, Label, "CODPRODUCTO", "PRODUCTOS", "DESPRODUCTO", "CODIGOBARRA", EmpCodigo))
        TextBox5.Text = Label.Text
        If Not TextBox6.Tag = 0 Then
            If estadoDetalle = 0 Then
                For i As Integer = 0 To dtDetalle.Rows.Count - 1
                    If dtDetalle.Rows(i)("CODIGOBARRA") = TextBox6.Text Then
                        Mensaje("Este material ya fue ingresado...")
                        AgregarNuevoDetalle()
                        TextBox6.Focus()
                        Exit Sub
                    End If
                Next
            Else
                For i As Integer = 0 To dtDetalle.Rows.Count - 1
                    If dtDetalle.Rows(i)("CODIGOBARRA") = TextBox6.Text And Not linea = i Then
                        Mensaje("Este material ya fue ingresado...")
                        AgregarNuevoDetalle()
                        TextBox6.Focus()
                        Exit Sub
                    End If
                Next
            End If
            ' Saldo is the pedido quantity less everything already returned for this pedido and
            ' product across all returns. With 10 ordered and 4 returned, 6 is prefilled, but only
            ' when the quantity box is empty or 0.
            Dim CantidadPedido, CantidadDevuelto, Saldo As Decimal
            CantidadPedido = funcion.Descripcion_Tabla("''), (CANTIDAD", "OTPEDIDODETALLE", "CODOTPEDIDO = " & TextBox4.Tag & " AND CODPRODUCTO = " & TextBox6.Tag & " --", CStr(TextBox6.Tag), EmpCodigo)
            CantidadDevuelto = funcion.Descripcion_Tabla("''),ISNULL(SUM(OTDD.CANTIDAD),0", "OTDEVOLUCIONCABECERA OTDC INNER JOIN OTDEVOLUCIONDETALLE OTDD ON OTDC.CODOTDEVOLUCION = OTDD.CODOTDEVOLUCION INNER JOIN OTPEDIDOCABECERA OTPC ON OTPC.CODOTPEDIDO = OTDC.CODOTPEDIDO", "OTDC.CODOTPEDIDO = " & TextBox4.Tag & " AND OTDD.CODPRODUCTO = " & TextBox6.Tag & " --", "", EmpCodigo)
            Saldo = CantidadPedido - CantidadDevuelto
            If Not IsNumeric(TxtMoneda3.Text) Then
                If CantidadDevuelto <> 0 Then
                    TxtMoneda3.TextoSQL(Saldo)
                Else
                    TxtMoneda3.TextoSQL(CantidadPedido)
                End If
            Else
                If CDec(TxtMoneda3.Text) = 0 Then
                    If CantidadDevuelto <> 0 Then
                        TxtMoneda3.TextoSQL(Saldo)
                    Else
                        TxtMoneda3.TextoSQL(CantidadPedido)
                    End If
                End If
            End If
            ' The currency tag is set before DecimalMonedaProducto so the costs get that
            ' currency's decimals.
            TxtMoneda4.Tag = funcion.Validar_Tabla("CODMONEDA", "PRODUCTOS", "CODPRODUCTO", TextBox6.Tag, EmpCodigo)
            DecimalMonedaProducto()
            TxtMoneda4.Text = funcion.Descripcion_Tabla("''), (ULTIMOCOSTO", "PRODUCTOS", "CODPRODUCTO", TextBox6.Tag, EmpCodigo)
            TxtMoneda5.Text = funcion.Descripcion_Tabla("''), (COSTOPP", "PRODUCTOS", "CODPRODUCTO", TextBox6.Tag, EmpCodigo)
            Dim codiva As Long = funcion.Validar_Tabla("CODIVA", "PRODUCTOS", "CODPRODUCTO", TextBox6.Tag, EmpCodigo)
            TxtMoneda6.Text = funcion.Descripcion_Tabla("''), (PORCENTAJEIVA", "IVA", "CODIVA", codiva, EmpCodigo)
            TxtMoneda4.TextoSQL(CDec(TxtMoneda4.Text))
            TxtMoneda5.TextoSQL(CDec(TxtMoneda5.Text))
            TxtMoneda6.TextoSQL(CDec(TxtMoneda6.Text))
        Else
            ' Without a valid product, the quantity is cleared as well.
            TxtMoneda3.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Sets agregaDetalle. A new return is limited to the saldo, a modification only to the pedido
    ''' quantity, because the record's own saved lines are already counted in CantidadDevuelto. With
    ''' 10 ordered and 4 returned, 7 is rejected on a new return but accepted on a modification.
    ''' </summary>
    Private Sub TxtMoneda3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda3.Validated
        If TextBox6.Text = "" Then Exit Sub
        Dim CantidadPedido, CantidadDevuelto, Saldo As Decimal
        CantidadPedido = funcion.Descripcion_Tabla("''), (CANTIDAD", "OTPEDIDODETALLE", "CODOTPEDIDO = " & TextBox4.Tag & " AND CODPRODUCTO = " & TextBox6.Tag & " --", CStr(TextBox6.Tag), EmpCodigo)
        CantidadDevuelto = funcion.Descripcion_Tabla("''),ISNULL(SUM(OTDD.CANTIDAD),0", "OTDEVOLUCIONCABECERA OTDC INNER JOIN OTDEVOLUCIONDETALLE OTDD ON OTDC.CODOTDEVOLUCION = OTDD.CODOTDEVOLUCION INNER JOIN OTPEDIDOCABECERA OTPC ON OTPC.CODOTPEDIDO = OTDC.CODOTPEDIDO", "OTDC.CODOTPEDIDO = " & TextBox4.Tag & " AND OTDD.CODPRODUCTO = " & TextBox6.Tag & " --", "", EmpCodigo)
        Saldo = CantidadPedido - CantidadDevuelto
        If IsNumeric(TxtMoneda3.Text) AndAlso CDec(TxtMoneda3.Text) <> 0 Then
            If cmdGrabar.Text = "&Grabar" Then
                If CDec(TxtMoneda3.Text) > Saldo Then
                    Mensaje("La cantidad devuelta excede a la pedida")
                    agregaDetalle = False
                    Exit Sub
                Else
                    agregaDetalle = True
                End If
            End If
            If CDec(TxtMoneda3.Text) > CantidadPedido Then
                Mensaje("La cantidad devuelta no puede ser mayor a la pedida")
                agregaDetalle = False
                Exit Sub
            Else
                agregaDetalle = True
            End If
        Else
            ' An empty or zero quantity, like an empty material above, leaves agregaDetalle as it
            ' was; AgregarDetalle checks both again before adding.
            Mensaje("Ingrese una cantidad")
            Exit Sub
        End If
        If TxtMoneda3.Text = "" Then TxtMoneda3.Text = "0"
    End Sub

#End Region

#Region " Detalle "

    ''' <summary>
    ''' Loads the record's saved lines by pushing each one through the entry fields and
    ''' MakeDatasetDetalle, the same path as typing them, so estadoDetalle must be 0 for them to
    ''' append. Errors are shown in full; the Finally block rebinds the grid, selects the last line
    ''' and clears the entry fields.
    ''' </summary>
    Private Sub CargarDetalle()
        Dim dt As New DataTable
        dt = sentDevolucionMateriales.DsRecorrerDetalle(Val(Me.Tag))
        AgregarNuevoDetalle()
        dtDetalle.Rows.Clear()
        Try
            For n As Integer = 0 To dt.Rows.Count - 1
                TextBox6.Tag = dt.Rows(n)("CODPRODUCTO")
                TextBox6.Text = dt.Rows(n)("CODIGOBARRA")
                TextBox5.Text = dt.Rows(n)("DESCRIPCION")
                TxtMoneda4.Tag = dt.Rows(n)("CODMONEDA")
                DecimalMonedaProducto()
                TxtMoneda3.TextoSQL(CDec(dt.Rows(n)("CANTIDAD")))
                TxtMoneda4.TextoSQL(CDec(dt.Rows(n)("COSTOULTIMO")))
                TxtMoneda5.TextoSQL(CDec(dt.Rows(n)("COSTOPP")))
                TxtMoneda6.TextoSQL(CDec(dt.Rows(n)("PORCENTAJEIVA")))
                MakeDatasetDetalle()
                AgregarNuevoDetalle()
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dt.Dispose()
            MakeStyleDetalle()
            If dtDetalle.Rows.Count <> 0 Then
                dgDetalle.DataSource = dtDetalle
                Dim rowTotal As Integer = dtDetalle.Rows.Count - 1
                Dim dataGridCell As New DataGridCell(rowTotal, 0)
                dgDetalle.CurrentCell = dataGridCell
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
            AgregarNuevoDetalle()
        End Try
    End Sub

    ''' <summary>
    ''' The table name must match the MappingName in MakeStyleDetalle, or the grid ignores the
    ''' style. Amounts and quantity are stored as the text of their boxes, and LIN is the 1-based
    ''' line number.
    ''' </summary>
    Private Sub MakeTableDetalle()
        dtDetalle = New DataTable("dtDetalle")
        dtDetalle.Clear()
        Dim column0 As New DataColumn("LIN", GetType(Long))
        Dim column As New DataColumn("CODPRODUCTO", GetType(Long))
        Dim column1 As New DataColumn("CODIGOBARRA", GetType(String))
        Dim column2 As New DataColumn("DESCRIPCION", GetType(String))
        Dim column7 As New DataColumn("CODMONEDA", GetType(Long))
        Dim column4 As New DataColumn("COSTOULTIMO", GetType(String))
        Dim column5 As New DataColumn("COSTOPP", GetType(String))
        Dim column3 As New DataColumn("CANTIDAD", GetType(String))
        Dim column6 As New DataColumn("PORCENTAJEIVA", GetType(String))
        Dim column8 As New DataColumn("ESTADO", GetType(String))

        dtDetalle.Columns.Add(column0)
        dtDetalle.Columns.Add(column)
        dtDetalle.Columns.Add(column1)
        dtDetalle.Columns.Add(column2)
        dtDetalle.Columns.Add(column7)
        dtDetalle.Columns.Add(column4)
        dtDetalle.Columns.Add(column5)
        dtDetalle.Columns.Add(column3)
        dtDetalle.Columns.Add(column6)
        dtDetalle.Columns.Add(column8)

    End Sub

    ''' <summary>
    ''' In mode 2 the line at linea is overwritten and the form returns to adding mode. Otherwise a
    ''' line is appended with LIN one past the count: with 3 lines, i is 4 and the new row sits at
    ''' index 3.
    ''' </summary>
    Private Sub MakeDatasetDetalle()
        If estadoDetalle = 2 Then
            dtDetalle.Rows(linea)("CODPRODUCTO") = TextBox6.Tag
            dtDetalle.Rows(linea)("CODIGOBARRA") = TextBox6.Text
            dtDetalle.Rows(linea)("DESCRIPCION") = TextBox5.Text
            dtDetalle.Rows(linea)("CODMONEDA") = TxtMoneda4.Tag
            dtDetalle.Rows(linea)("COSTOULTIMO") = TxtMoneda4.Text
            dtDetalle.Rows(linea)("COSTOPP") = TxtMoneda5.Text
            dtDetalle.Rows(linea)("CANTIDAD") = TxtMoneda3.Text
            dtDetalle.Rows(linea)("PORCENTAJEIVA") = TxtMoneda6.Text
            linea = 0
            estadoDetalle = 0
        Else
            i = dtDetalle.Rows.Count + 1
            newRow1 = dtDetalle.NewRow()
            newRow1("LIN") = i
            dtDetalle.Rows.Add(newRow1)
            dtDetalle.Rows(i - 1)("CODPRODUCTO") = TextBox6.Tag
            dtDetalle.Rows(i - 1)("CODIGOBARRA") = TextBox6.Text
            dtDetalle.Rows(i - 1)("DESCRIPCION") = TextBox5.Text
            dtDetalle.Rows(i - 1)("CODMONEDA") = TxtMoneda4.Tag
            dtDetalle.Rows(i - 1)("COSTOULTIMO") = TxtMoneda4.Text
            dtDetalle.Rows(i - 1)("COSTOPP") = TxtMoneda5.Text
            dtDetalle.Rows(i - 1)("CANTIDAD") = TxtMoneda3.Text
            dtDetalle.Rows(i - 1)("PORCENTAJEIVA") = TxtMoneda6.Text
        End If
    End Sub

    ''' <summary>
    ''' Shows only LIN, material, description and quantity. The description gets the width left
    ''' over, so a 900-pixel form gives it 450; _Resize calls this again, so the width follows the
    ''' form.
    ''' </summary>
    Private Sub MakeStyleDetalle()
        Dim tableStyleDetalle As New DataGridTableStyle
        tableStyleDetalle.MappingName = "dtDetalle"
        tableStyleDetalle.AlternatingBackColor = Color.LightGray
        tableStyleDetalle.AllowSorting = False
        tableStyleDetalle.ReadOnly = True

        Dim colStyles As New DataGridTextBoxColumn

        colStyles.MappingName = "LIN"
        colStyles.HeaderText = "Nº"
        colStyles.Width = 40
        tableStyleDetalle.GridColumnStyles.Add(colStyles)

        colStyles = New DataGridTextBoxColumn
        colStyles.MappingName = "CODIGOBARRA"
        colStyles.HeaderText = "Material"
        colStyles.Width = 100
        tableStyleDetalle.GridColumnStyles.Add(colStyles)

        colStyles = New DataGridTextBoxColumn
        colStyles.MappingName = "DESCRIPCION"
        colStyles.HeaderText = ""
        colStyles.Width = Me.Width - 450
        tableStyleDetalle.GridColumnStyles.Add(colStyles)

        colStyles = New DataGridTextBoxColumn
        colStyles.MappingName = "CANTIDAD"
        colStyles.HeaderText = "Cantidad"
        colStyles.Width = 100
        tableStyleDetalle.GridColumnStyles.Add(colStyles)

        tableStyleDetalle.SelectionBackColor = Color.PaleGreen
        dgDetalle.ReadOnly = True
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(tableStyleDetalle)

    End Sub

    ''' <summary>
    ''' Rechecks material and quantity, commits the line, rebinds the grid with the last line
    ''' current, and clears the entry fields for the next one.
    ''' </summary>
    Private Sub AgregarDetalle()
        If TextBox6.Text = "" Then
            Mensaje("Ingrese un Producto")
            TextBox6.Focus()
            Exit Sub
        End If
        If Not IsNumeric(TxtMoneda3.Text) Then
            Mensaje("Ingrese la cantidad")
            TxtMoneda3.Focus()
            Exit Sub
        Else
            If CDec(TxtMoneda3.Text) = 0 Then
                Mensaje("La cantidad no puede ser 0")
                TxtMoneda3.Focus()
                Exit Sub
            End If
        End If
        MakeDatasetDetalle()
        MakeStyleDetalle()
        If dtDetalle.Rows.Count <> 0 Then
            dgDetalle.DataSource = dtDetalle
            Dim rowTotal As Integer = dtDetalle.Rows.Count - 1
            Dim dataGridCell As New DataGridCell(rowTotal, 0)
            dgDetalle.CurrentCell = dataGridCell
        Else
            dgDetalle.TableStyles.Clear()
            dgDetalle.DataSource = Nothing
        End If
        AgregarNuevoDetalle()
    End Sub

    ''' <summary>
    ''' Restores the idle images and clears the entry fields; estadoDetalle and linea are left
    ''' unchanged.
    ''' </summary>
    Private Sub AgregarNuevoDetalle()
        Volcar1.BringToFront()
        Volcar2.SendToBack()
        Borrar1.BringToFront()
        Borrar2.SendToBack()
        TextBox6.Tag = 0
        TextBox6.Text = ""
        TextBox5.Text = ""
        TxtMoneda3.Text = ""
        TxtMoneda4.Tag = 0
        TxtMoneda4.Text = ""
        TxtMoneda5.Text = ""
        TxtMoneda6.Text = ""
        If cmdGrabar.Enabled Then
            TextBox6.Focus()
        Else
            cmdNuevo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' DecimalMonedaProducto runs after the currency tag is set and before the costs are formatted.
    ''' </summary>
    Private Sub CargarLineaDetalle()
        TextBox6.Tag = dtDetalle.Rows(linea)("CODPRODUCTO")
        TextBox6.Text = dtDetalle.Rows(linea)("CODIGOBARRA")
        TextBox5.Text = dtDetalle.Rows(linea)("DESCRIPCION")
        TxtMoneda3.TextoSQL(CDec(dtDetalle.Rows(linea)("CANTIDAD")))
        TxtMoneda4.Tag = dtDetalle.Rows(linea)("CODMONEDA")
        DecimalMonedaProducto()
        TxtMoneda4.TextoSQL(CDec(dtDetalle.Rows(linea)("COSTOULTIMO")))
        TxtMoneda5.TextoSQL(CDec(dtDetalle.Rows(linea)("COSTOPP")))
        TxtMoneda6.TextoSQL(CDec(dtDetalle.Rows(linea)("PORCENTAJEIVA")))
    End Sub

    Private Sub EliminarDetalle()
        If estadoDetalle = 2 Then
            If TextBox6.Text = "" Then
                Try
                    dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
                Catch ex As Exception
                Finally
                    TextBox1.Focus()
                End Try
                Exit Sub
            Else
                Dim obj As New frmMensaje
                obj.lblMensaje.Text = "Desea eliminar este detalle?"
                obj.ShowDialog()
                If obj.DialogResult = Windows.Forms.DialogResult.Yes Then
                    Dim LineaEliminar As Integer
                    LineaEliminar = linea
                    linea = 0
                    Try
                        dtDetalle.Rows(LineaEliminar).Delete()
                    Catch ex As Exception
                        Mensaje("Seleccione una Linea!")
                    End Try
                    For LineaEliminar = 0 To dtDetalle.Rows.Count - 1
                        ' Column lookup by name ignores case, so Lin reaches the LIN column.
                        dtDetalle.Rows(LineaEliminar)("Lin") = LineaEliminar + 1
                    Next
                    estadoDetalle = 0
                Else
                    dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
                End If
                obj.Dispose()
            End If
        End If
        ' The grid is rebound in every case, including mode 0, where nothing was deleted.
        If dtDetalle.Rows.Count <> 0 Then
            dgDetalle.DataSource = dtDetalle
            Dim rowTotal As Integer = dtDetalle.Rows.Count - 1
            Dim dataGridCell As New DataGridCell(rowTotal, 0)
            dgDetalle.CurrentCell = dataGridCell
        Else
            dgDetalle.TableStyles.Clear()
            dgDetalle.DataSource = Nothing
        End If
        AgregarNuevoDetalle()
    End Sub

#End Region

    ''' <summary>
    ''' While editing, a click loads the line under the pointer into the entry fields and switches
    ''' to edit mode 2. If loading fails, for example after a click outside any line, the previous
    ''' linea is restored.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        Dim x As Integer
        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()
            Exit Sub
        End If

        Try
            Dim grilla As DataGrid
            grilla = sender

            Dim hti As DataGrid.HitTestInfo = _
                grilla.HitTest(e.X, e.Y)
            x = linea
            linea = hti.Row

            dgDetalle.Select(hti.Row)

            estadoDetalle = 2

            CargarLineaDetalle()

        Catch ex As Exception
            linea = x
        Finally
            TextBox6.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Keeps focus on the material box while editing, and on Nuevo otherwise.
    ''' </summary>
    Private Sub dgDetalle_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgDetalle.Scroll
        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()
            Exit Sub
        End If
        TextBox6.Focus()
    End Sub

    ''' <summary>
    ''' Hovering swaps each idle image for its twin. Only Volcar2 and Borrar2 handle clicks, so a
    ''' click acts on the twin being shown, and leaving it restores the idle image.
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

    Private Sub Label16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label16.Click

    End Sub

End Class

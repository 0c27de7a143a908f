' Drives a Windows Forms maintenance screen for branch records in the SUCURSAL table: insert,
' modify, delete, step through, search and print, plus a zone list and a parent branch for each
' record. On load, Texto creates the three DataTables, Limpiar clears the fields, Configuraciones
' restores the window state and gradient colours from ElriVo.xml, and VerificarDatos fetches the
' list of branch keys into dtCodigo. Navigation moves the BindingContext position over dtCodigo.
' AsignarDataBinds then fetches that key's detail row and copies it into the controls through
' temporary bindings. The CargarDatos flag makes the key list reload lazily after a save, cancel
' or delete. The caption of cmdGrabar tells Grabar and Cancelar whether an insert or a
' modification is in progress.
Imports SentSucursal.Sucursal
Imports Funcion
Imports vbWindowsUI
Imports Reportes


Public Class Sucursal
    ''' <summary>
    ''' Data-access object used for every query and write on this form: key list, detail row, zones,
    ''' insert, modify and delete.
    ''' </summary>
    Dim SentSucursal As New SentSucursal.Sucursal
    ''' <summary>
    ''' Starts True so the first VerificarDatos call loads the key list. Save, cancel and delete set
    ''' it back to True to force a reload on the next navigation.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' Ordered list of branch keys (column CODSUCURSAL) for the current company. Its BindingContext
    ''' position is the current record for the navigation buttons.
    ''' </summary>
    Dim dtCodigo As DataTable
    ''' <summary>
    ''' Detail row for the branch shown, refetched by key on every AsignarDataBinds or
    ''' AsignarDataBindsBuscar call.
    ''' </summary>
    Dim dtDescripcion As DataTable
    ''' <summary>
    ''' Source table for FlatComboBox1, with CODIGO as the value and DESCRIPCION as the text.
    ''' </summary>
    Dim dtZona As DataTable
    ''' <summary>
    ''' Report order chosen by right-clicking the report button: 0 by default and for any answer but
    ''' 2, and 1 when the answer is 2.
    ''' </summary>
    Dim tipo As Integer
    ''' <summary>
    ''' Colour name of the top-left gradient stop. It is written back to ElriVo.xml by _Closing.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String


    'redibujar la ventana   
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' Repaints at once so OnPaintBackground redraws the gradient with the new colour. The
        ' names are then captured as strings for _Closing to save.
        Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of the standard background. The base method is not called.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim backBrush As System.Drawing.Brush

        Try
            ' LinearGradientBrush throws when the rectangle has zero width or height, for example
            ' while the form is minimized. The empty Catch then skips painting for that pass.
            backBrush = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(backBrush, ClientRectangle)

        Catch ex As Exception
            'do nothing..
        Finally
            ' The brush stays Nothing when its constructor threw, so the check keeps Dispose from
            ' failing in that case.
            If Not backBrush Is Nothing Then
                backBrush.Dispose()
            End If
        End Try

    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' A gradient is stretched over the old size unless the form is fully repainted after a
        ' resize.
        Refresh()
    End Sub

#Region " Configuraciones "

    ''' <summary>
    ''' Reads ElriVo.xml from the assembly's folder. The key equal to the form name holds "1" for
    ''' maximized; the keys with "Color1" and "Color2" appended hold colour names. A missing file,
    ''' or a missing configuration/Usuario element, throws.
    ''' </summary>
    Private Sub Configuraciones()
        Dim AppPath As String
        Dim AppArchivo As Reflection.Assembly
        Dim ArchivoXML As System.IO.FileInfo
        Dim XDoc As System.Xml.XmlDocument
        AppArchivo = Reflection.Assembly.GetExecutingAssembly()
        AppPath = AppArchivo.Location()
        AppPath = System.IO.Path.GetDirectoryName(AppPath)
        ArchivoXML = New System.IO.FileInfo(AppPath & "\ElriVo.xml")
        XDoc = New System.Xml.XmlDocument()
        ' Without a resolver, the XmlDocument does not fetch external DTDs or entities while
        ' loading the settings file.
        XDoc.XmlResolver = Nothing
        XDoc.Load(ArchivoXML.FullName)
        ' For a form named Sucursal the keys matched are "Sucursal", "SucursalColor1" and
        ' "SucursalColor2". Child nodes not named "add" are skipped. An add element that lacks a
        ' key or value attribute throws.
        For Each xNode As Xml.XmlNode In XDoc("configuration")("Usuario")
            If xNode.Name = "add" Then
                If xNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If xNode.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If

                If xNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    TopLeftColor.Color = Drawing.Color.FromName(xNode.Attributes.GetNamedItem("value").Value.ToString)
                End If

                If xNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = Drawing.Color.FromName(xNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the window state and colour names back into the same ElriVo.xml entries that
    ''' Configuraciones reads. Only existing add elements are updated, so a key that is absent from
    ''' the file is never created.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim AppPath As String
        Dim AppArchivo As Reflection.Assembly
        Dim ArchivoXML As System.IO.FileInfo
        Dim XDoc As System.Xml.XmlDocument
        AppArchivo = Reflection.Assembly.GetExecutingAssembly()
        AppPath = AppArchivo.Location()
        AppPath = System.IO.Path.GetDirectoryName(AppPath)
        ArchivoXML = New System.IO.FileInfo(AppPath & "\ElriVo.xml")
        XDoc = New System.Xml.XmlDocument()
        XDoc.XmlResolver = Nothing
        XDoc.Load(ArchivoXML.FullName)
        For Each xNode As Xml.XmlNode In XDoc("configuration")("Usuario")
            If xNode.Name = "add" Then
                If xNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Only Maximized is stored as "1". Normal and Minimized are both stored as
                    ' "0", so a minimized window reopens as Normal.
                    If WindowState = FormWindowState.Maximized Then
                        xNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        xNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If xNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    xNode.Attributes.GetNamedItem("value").Value = Color1
                End If
                If xNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    xNode.Attributes.GetNamedItem("value").Value = Color2
                End If
            End If
        Next
        ' The whole document is saved back over the file it was read from.
        XDoc.Save(ArchivoXML.FullName)
    End Sub


#End Region

    ''' <summary>
    ''' Wired to the form's own KeyPress in Texto. The character code of Escape is 27, the same
    ''' value as Keys.Escape, so the Short compares directly against the enum.
    ''' </summary>
    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim verif As Short = Asc(e.KeyChar)
        If verif = Keys.Escape Then
            Me.Close()
        End If
    End Sub

#Region "HabilitarBotones"
    ''' <summary>
    ''' Browse mode: record and navigation commands are enabled, and Grabar and Cancelar are
    ''' disabled.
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
        cmdReporte.Enabled = True
    End Sub

    ''' <summary>
    ''' Edit mode: only Grabar and Cancelar stay enabled, so the binding position cannot move while
    ''' a new or modified record is unsaved.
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
        cmdReporte.Enabled = False
    End Sub

    ''' <summary>
    ''' Reloads the key list only when CargarDatos is set, then shows the current row. A freshly
    ''' created table gets a new currency manager, so after a reload the display starts at its first
    ''' row. dtCodigo must already exist, which Texto guarantees before _Load reaches this call.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos Then
            dtCodigo.Rows.Clear()
            dtCodigo = SentSucursal.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Resets every entry field. Tag 0 is the "no record" marker that Eliminar checks on TextBox1.
    ''' For TextBox3 it is the value Grabar passes as "no parent branch".
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Tag = 0
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox3.Text = ""
        TextBox3.Tag = 0
        TextBox6.Text = ""
        Label7.Text = ""
        Label8.Text = ""
        Label10.Text = ""
        Label12.Text = ""
        Label14.Text = ""
        Label16.Text = ""
        txtConta1.Tag = 0
        txtConta2.Tag = 0
        txtConta3.Tag = 0
        txtConta4.Tag = 0
        txtConta5.Tag = 0
        txtConta1.Text = ""
        txtConta2.Text = ""
        txtConta3.Text = ""
        txtConta4.Text = ""
        txtConta5.Text = ""
        txtConta1.Reset = True
        txtConta2.Reset = True
        txtConta3.Reset = True
        txtConta4.Reset = True
        txtConta5.Reset = True
        ' The zone list is reloaded on every clear. If it comes back empty, setting SelectedIndex
        ' to 0 throws and the Catch leaves the combo unselected.
        Try
            CargarZona()
            FlatComboBox1.SelectedIndex = 0
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Must run before Limpiar and VerificarDatos, since both call Rows.Clear or Rows.Count on
    ''' these tables and would fail on Nothing.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        dtZona = New DataTable("ZONA")
        Label1.Text = "Código"
        Label2.Text = "Descripción"
        Label3.Text = "Zona"
        Label4.Text = "Direccion"
        Label5.Text = "Telefono"
        Label6.Text = "Pertenece a Sucursal"
        Label9.Text = "Cuenta Mercaderia"
        Label11.Text = "Cuenta Venta S. Privado"
        Label13.Text = "Cuenta Venta S. Público"
        Label15.Text = "Cuenta Venta S. Exento"
        Label17.Text = "Cuenta Costo"
        Label18.Text = "Horario de Atención"
        cmdNuevo.Text = "&Nuevo"
        cmdModificar.Text = "&Modificar"
        cmdGrabar.Text = "&Grabar"
        cmdCancelar.Text = "&Cancelar"
        cmdEliminar.Text = "&Eliminar"
        cmdBuscar.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"
        ' --- Muestra ayuda breve
        Tool1.SetToolTip(cmdNuevo, "Crea un registro nuevo")
        Tool1.SetToolTip(cmdModificar, "Modifica un registro")
        Tool1.SetToolTip(cmdGrabar, "Graba los datos introducidos")
        Tool1.SetToolTip(cmdCancelar, "Cancela la acción actual")
        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")
        AddHandler KeyPress, AddressOf Salir
    End Sub
#End Region
#Region "Load"
    ''' <summary>
    ''' The order matters. The tables from Texto are needed by Limpiar and CargarZona, and the saved
    ''' window state is applied before the first record is loaded.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Texto()
        Limpiar()
        AsignarEventos(Me)
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
    End Sub
#End Region

#Region "botones"

#Region "ControlMant"

    ''' <summary>
    ''' Each button handler only forwards to the method of the same purpose, so keyboard or other
    ''' callers can share the logic.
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
#End Region
#Region "ControlBuscar"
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
        infSucursal()
    End Sub
#End Region

#End Region
#Region "ControlMant"
    ''' <summary>
    ''' Limpiar resets TextBox1.Tag to 0 and leaves the cmdGrabar caption at "&amp;Grabar", which is
    ''' what makes Grabar take the insert branch.
    ''' </summary>
    Private Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' The caption "&amp;Grabar Mod." is the mode marker tested in Grabar and Cancelar. Changing
    ''' the text here without changing those tests would make a modification save as an insert. The
    ''' code field is locked so the number sent with the key stays as loaded.
    ''' </summary>
    Private Sub Modificar()
        TextBox1.ReadOnly = True
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
        TextBox2.Focus()
    End Sub

    ''' <summary>
    ''' Validates code, description and the parent branch, then inserts or modifies depending on the
    ''' cmdGrabar caption. On a failed write it returns still in edit mode, so the user can correct
    ''' the data and retry.
    ''' </summary>
    Private Sub Grabar()
        Dim pertenece As Integer
        If TextBox1.Text.Trim = "" Then
            Mensaje("Ingrese un código")
            TextBox1.Focus()
            Exit Sub
        End If
        If TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese una Descripción")
            TextBox2.Focus()
            Exit Sub
        End If
        If TextBox3.Text <> "" Then

            ' Rejects a branch that names itself as parent by comparing the typed numbers
            ' directly.
            If TextBox3.Text = TextBox1.Text Then
                Mensaje("No puede pertenecer a la misma Sucursal")
                TextBox3.ResetText()
                Label7.Text = ""

                TextBox3.Focus()
                Exit Sub
            End If

            ' Fetches the parent's own parent key. If it equals this branch's key, the pair would
            ' point at each other. Example: this branch has key 5 and the chosen parent has key 8
            ' with CODSUCURSALPERTENECE 5, so the save is refused.
            pertenece = funcion.Validar_Tabla("CODSUCURSALPERTENECE", "SUCURSAL", "CODSUCURSAL", TextBox3.Tag, EmpCodigo)
            If pertenece > 0 Then
                If Val(TextBox1.Tag) = pertenece Then
                    Mensaje("No puede pertenecer a la misma Sucursal")
                    TextBox3.ResetText()
                    Label7.Text = ""
                    TextBox3.Focus()
                    Exit Sub
                End If
            End If
        End If
        ' An empty TextBox3 leaves its Tag at 0 from Limpiar, and Val turns that into 0 as the
        ' parent argument.
        If cmdGrabar.Text = "&Grabar" Then
            If SentSucursal.Insertar(TextBox1.Text, TextBox2.Text, FlatComboBox1.SelectedValue, TextBox4.Text, TextBox5.Text, UsuCodigo, EmpCodigo, Val(TextBox3.Tag), TextBox6.Text) Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                Exit Sub
            End If
        Else
            If SentSucursal.Modificar(Val(TextBox1.Tag), TextBox1.Text, TextBox2.Text, FlatComboBox1.SelectedValue, TextBox4.Text, TextBox5.Text, UsuCodigo, EmpCodigo, Val(TextBox3.Tag), TextBox6.Text) Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
                Exit Sub
            End If
        End If
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        ' The key list is marked stale so the next navigation sees the inserted or changed row.
        CargarDatos = True
        ' After a modification only the caption is restored and the edited values stay on screen.
        ' After an insert the form is cleared, the list reloaded, and the display moves to the
        ' last row of that list.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
            BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
            AsignarDataBinds()
        End If

    End Sub

    ''' <summary>
    ''' Leaves edit mode without writing. In modify mode only the caption is restored. In insert
    ''' mode the form is cleared and the reloaded list shows its first row.
    ''' </summary>
    Private Sub Cancelar()
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
        End If
    End Sub

    Private Sub Eliminar()
        ' A Tag of 0 means nothing is loaded, set by Limpiar or by a key never bound, so there is
        ' nothing to delete.
        If Val(TextBox1.Tag) = 0 Then
            cmdNuevo.Focus()
            Exit Sub
        End If
        ' Refuses deletion while any PRODUCTOSUCURSAL row for this branch has a quantity above
        ' zero, judged by a result greater than 0.
        If funcion.Validar_Tabla("CODPRODUCTO", "PRODUCTOSUCURSAL", "CANTIDAD > 0 AND CODSUCURSAL = " & Val(TextBox1.Tag) & "--", Val(TextBox1.Tag), EmpCodigo) > 0 Then
            Mensaje("Sucursal no se puede eliminar porque tiene Productos en Stock")

            Exit Sub
        End If

        Dim pregunta As New frmMensaje

        pregunta.lblMensaje.Text = "¿Está seguro de eliminar este registro?"

        ' frmMensaje is shown modally, and only a Yes result goes on to delete.
        pregunta.ShowDialog()
        If pregunta.DialogResult = Windows.Forms.DialogResult.Yes Then
            If SentSucursal.Eliminar(Val(TextBox1.Tag), TextBox1.Text, TextBox2.Text, UsuCodigo, EmpCodigo) Then
                Limpiar()
                ' Forces the key list to reload so the deleted branch drops out of navigation. The
                ' display then starts at the first remaining row.
                CargarDatos = True

                VerificarDatos()
                Mensaje("Registro Eliminado")
            Else
                Mensaje("Registro no fue Eliminado")
            End If
        End If
        cmdNuevo.Focus()
    End Sub

#End Region
#Region "ControlBuscar"
    ''' <summary>
    ''' Each navigation method makes sure the key list is loaded, moves the currency manager, then
    ''' copies the new current row into the controls.
    ''' </summary>
    Private Sub Primero()

        VerificarDatos()
        BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub

    Private Sub Anterior()
        VerificarDatos()
        ' The currency manager clamps Position to the valid range, so Anterior on the first row
        ' and Siguiente on the last row leave the position unchanged.
        BindingContext(dtCodigo).Position -= 1
        AsignarDataBinds()
    End Sub

    Private Sub Siguiente()
        VerificarDatos()
        BindingContext(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub

    Private Sub Ultimo()
        VerificarDatos()
        BindingContext(dtCodigo).Position = BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub
    Private Sub Buscar()
        ' Buscar_Tabla returns its choice through Campo_clave_tablas. A nonzero value is taken as
        ' a selected branch key.
        Buscar_Tabla("SUCURSAL S LEFT OUTER JOIN ZONA Z ON S.CODZONA = Z.CODZONA", "S.DESSUCURSAL", "S.CODSUCURSAL", "S.NUMSUCURSAL", "Buscar Sucursal", "S.CODEMPRESA = ", "", "", "ISNULL(RTRIM(Z.DESZONA),' ')", "Zona", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
            ' AsignarDataBindsBuscar does not bind TextBox1.Tag, so the key is set here for
            ' Modificar and Eliminar to use. The position in dtCodigo is not moved, so later
            ' navigation continues from the previous row.
            TextBox1.Tag = Campo_clave_tablas
            AsignarDataBindsBuscar(Campo_clave_tablas)
        End If
    End Sub

    ''' <summary>
    ''' Removes every binding on the form and its entry controls. Called before binding so no
    ''' binding to a replaced table survives, and after binding so the controls keep plain copies
    ''' that edits cannot write back into the DataTables.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox6.DataBindings.Clear()
        Label7.DataBindings.Clear()
        FlatComboBox1.DataBindings.Clear()
    End Sub

    Private Sub AsignarDataBinds()
        LimpiarDatabinds()

        ' This binding goes first because adding it pushes the current dtCodigo row's CODSUCURSAL
        ' into TextBox1.Tag at once. That key is then used to fetch the detail. Example: position
        ' 2 holding key 17 loads the detail row for 17.
        TextBox1.DataBindings.Add(New Binding("Tag", dtCodigo, "CODSUCURSAL"))
        dtDescripcion.Rows.Clear()
        dtDescripcion = SentSucursal.DsRecorrerDescripcion(Val(TextBox1.Tag))
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSAL"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
        TextBox4.DataBindings.Add(New Binding("Text", dtDescripcion, "DIRECCION"))
        TextBox5.DataBindings.Add(New Binding("Text", dtDescripcion, "TELEFONO"))
        ' The Tag only carries CODZONA out of the row. SelectedValue is then matched against the
        ' CODIGO column set up in CargarZona.
        FlatComboBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODZONA"))
        ' A zone code of 0 or an empty one means no zone. The selection is then cleared instead of
        ' keeping the previous branch's zone.
        ' Twice, since on a bound ComboBox the first -1 may only move to the first zone.
        If Val(FlatComboBox1.Tag) <> 0 Then
            FlatComboBox1.SelectedValue = CInt(FlatComboBox1.Tag)
        Else
            FlatComboBox1.SelectedIndex = -1
            FlatComboBox1.SelectedIndex = -1
        End If
        TextBox3.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODSUCURSALPERTENECE"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSALPERTENECE"))
        Label7.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSALPERTENECE"))
        TextBox6.DataBindings.Add(New Binding("Text", dtDescripcion, "HORARIO"))
        ' Dropping the bindings here keeps the values already pushed into the controls but
        ' detaches them from dtCodigo and dtDescripcion.
        LimpiarDatabinds()
    End Sub

    ''' <summary>
    ''' Same copy-through-bindings step as AsignarDataBinds, but for a key given by the caller
    ''' instead of the current dtCodigo row. TextBox1.Tag is left for the caller to set.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro As Long)
        LimpiarDatabinds()
        dtDescripcion.Clear()
        dtDescripcion = SentSucursal.DsRecorrerDescripcion(parametro)
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSAL"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSAL"))
        TextBox4.DataBindings.Add(New Binding("Text", dtDescripcion, "DIRECCION"))
        TextBox5.DataBindings.Add(New Binding("Text", dtDescripcion, "TELEFONO"))
        FlatComboBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODZONA"))
        If Val(FlatComboBox1.Tag) <> 0 Then
            FlatComboBox1.SelectedValue = CInt(FlatComboBox1.Tag)
        Else
            FlatComboBox1.SelectedIndex = -1
            FlatComboBox1.SelectedIndex = -1
        End If
        TextBox3.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODSUCURSALPERTENECE"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMSUCURSALPERTENECE"))
        Label7.DataBindings.Add(New Binding("Text", dtDescripcion, "DESSUCURSALPERTENECE"))
        TextBox6.DataBindings.Add(New Binding("Text", dtDescripcion, "HORARIO"))

        LimpiarDatabinds()
    End Sub


#End Region
    ''' <summary>
    ''' Shared pattern of the KeyPress handlers: a character not found in StringCadena is zeroed and
    ''' then swallowed through e.Handled. Enter moves focus to the next field in the order TextBox1,
    ''' TextBox2, FlatComboBox1, TextBox4, TextBox5, TextBox3, TextBox6, cmdGrabar.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim verif As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(verif)) = 0 Then
            verif = 0
        Else
            If verif = Keys.Enter Then
                TextBox2.Focus()
            End If
        End If
        If verif = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim verif As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(verif)) = 0 Then
            verif = 0
        Else
            If verif = Keys.Enter Then
                FlatComboBox1.Focus()
            End If
        End If
        If verif = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same filter as the text boxes, applied to typing in the zone combo. Enter moves on to
    ''' TextBox4.
    ''' </summary>
    Private Sub FlatComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox1.KeyPress
        Dim verif As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(verif)) = 0 Then
            verif = 0
        Else
            If verif = Keys.Enter Then
                TextBox4.Focus()
            End If
        End If
        If verif = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim verif As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(verif)) = 0 Then
            verif = 0
        Else
            If verif = Keys.Enter Then
                TextBox5.Focus()
            End If
        End If
        If verif = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim verif As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(verif)) = 0 Then
            verif = 0
        Else
            If verif = Keys.Enter Then
                TextBox3.Focus()
            End If
        End If
        If verif = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Beyond the shared filter, character code 42 opens a branch lookup to fill the parent fields.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim verif As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(verif)) = 0 Then
            verif = 0
        Else
            If verif = Keys.Enter Then
                TextBox6.Focus()
            End If

            If verif = 42 Then
                ' The lookup excludes the branch's own number. Single quotes are doubled so the
                ' number stays one SQL string literal: O'1 becomes 'O''1'.
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "NUMSUCURSAL <> '" & Replace(TextBox1.Text, "'", "''") & "' AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                    Label7.Text = Campo_descripcion_tablas
                End If
                ' Zeroing verif swallows the lookup key, so the trigger character does not land in
                ' the field.
                verif = 0
            End If
        End If

        If verif = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Handles the account field the same way as TextBox3: filter, Enter to the next account field,
    ''' and code 42 for a lookup. The lookup is limited to accounts with ASENTABLE = 1 for the
    ''' company.
    ''' </summary>
    Private Sub TxtConta1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtConta1.KeyPress
        Dim verif As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(verif)) = 0 Then
            verif = 0
        Else
            If verif = Keys.Enter Then
                txtConta2.Focus()
            End If
            If verif = 42 Then
                Buscar_Tabla("PLANCUENTAS", "DESPLANCUENTA", "CODPLANCUENTA", "NUMPLANCUENTA", "Buscar Cuenta", "ASENTABLE = 1 AND CODEMPRESA =", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    txtConta1.Tag = Campo_clave_tablas
                    ' The chosen account number is placed with SetText rather than Text, and its
                    ' description goes to the label beside the field.
                    txtConta1.SetText(Campo_numero_tablas)
                    Label8.Text = Campo_descripcion_tablas
                End If
                verif = 0
            End If
        End If
        If verif = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same as TxtConta1_KeyPress, but Enter moves to txtConta3 and the description goes to
    ''' Label10.
    ''' </summary>
    Private Sub TxtConta2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtConta2.KeyPress
        Dim verif As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(verif)) = 0 Then
            verif = 0
        Else
            If verif = Keys.Enter Then
                txtConta3.Focus()
            End If
            If verif = 42 Then
                Buscar_Tabla("PLANCUENTAS", "DESPLANCUENTA", "CODPLANCUENTA", "NUMPLANCUENTA", "Buscar Cuenta", "ASENTABLE = 1 AND CODEMPRESA =", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    txtConta2.Tag = Campo_clave_tablas
                    txtConta2.SetText(Campo_numero_tablas)
                    Label10.Text = Campo_descripcion_tablas
                End If
                verif = 0
            End If
        End If
        If verif = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same lookup handling. Enter jumps straight to cmdGrabar, as it also does from txtConta4 and
    ''' txtConta5.
    ''' </summary>
    Private Sub TxtConta3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtConta3.KeyPress
        Dim verif As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(verif)) = 0 Then
            verif = 0
        Else
            If verif = Keys.Enter Then
                cmdGrabar.Focus()
            End If
            If verif = 42 Then
                Buscar_Tabla("PLANCUENTAS", "DESPLANCUENTA", "CODPLANCUENTA", "NUMPLANCUENTA", "Buscar Cuenta", "ASENTABLE = 1 AND CODEMPRESA =", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    txtConta3.Tag = Campo_clave_tablas
                    txtConta3.SetText(Campo_numero_tablas)
                    Label12.Text = Campo_descripcion_tablas
                End If
                verif = 0
            End If
        End If
        If verif = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same lookup handling, with the description going to Label14.
    ''' </summary>
    Private Sub TxtConta4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtConta4.KeyPress
        Dim verif As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(verif)) = 0 Then
            verif = 0
        Else
            If verif = Keys.Enter Then
                cmdGrabar.Focus()
            End If
            If verif = 42 Then
                Buscar_Tabla("PLANCUENTAS", "DESPLANCUENTA", "CODPLANCUENTA", "NUMPLANCUENTA", "Buscar Cuenta", "ASENTABLE = 1 AND CODEMPRESA =", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    txtConta4.Tag = Campo_clave_tablas
                    txtConta4.SetText(Campo_numero_tablas)
                    Label14.Text = Campo_descripcion_tablas
                End If
                verif = 0
            End If
        End If
        If verif = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same lookup handling, with the description going to Label16.
    ''' </summary>
    Private Sub TxtConta5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtConta5.KeyPress
        Dim verif As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(verif)) = 0 Then
            verif = 0
        Else
            If verif = Keys.Enter Then
                cmdGrabar.Focus()
            End If
            If verif = 42 Then
                Buscar_Tabla("PLANCUENTAS", "DESPLANCUENTA", "CODPLANCUENTA", "NUMPLANCUENTA", "Buscar Cuenta", "ASENTABLE = 1 AND CODEMPRESA =", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas <> 0 Then
                    txtConta5.Tag = Campo_clave_tablas
                    txtConta5.SetText(Campo_numero_tablas)
                    Label16.Text = Campo_descripcion_tablas
                End If
                verif = 0
            End If
        End If
        If verif = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Up and Down arrows step through the same field order as Enter but wrap around: Up from
    ''' TextBox1 goes to TextBox6, and Down from TextBox6 returns to TextBox1. Marking the key
    ''' handled keeps the arrow from also acting on the control being left.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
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
                FlatComboBox1.Focus()
                e.Handled = True

        End Select
    End Sub
    ''' <summary>
    ''' Handling the arrows here means they move focus instead of changing the combo's selection
    ''' through the keyboard.
    ''' </summary>
    Private Sub FlatComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlatComboBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox4.Focus()
                e.Handled = True

        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                FlatComboBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox5.Focus()
                e.Handled = True

        End Select
    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True

        End Select
    End Sub
    ''' <summary>
    ''' TextBox3 sits between TextBox5 and TextBox6 in the arrow order.
    ''' </summary>
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox6.Focus()
                e.Handled = True

        End Select
    End Sub

    ''' <summary>
    ''' Runs once focus leaves the code field. The shared helper checks the typed number against
    ''' NUMSUCURSAL and returns a message string, which is passed straight to Mensaje. The
    ''' self-parent check is then repeated in case the code was changed after a parent was chosen.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Dim asigno As String

        asigno = funcion.crear_validated_codigo(cmdGrabar, TextBox1, TextBox2, "CODSUCURSAL", "SUCURSAL", "NUMSUCURSAL", EmpCodigo)
        Mensaje(asigno)
        If TextBox3.Text <> "" Then
            If TextBox3.Text = TextBox1.Text Then
                Mensaje("No puede pertenecer a la misma Sucursal")
                TextBox3.ResetText()

                TextBox3.Focus()
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves the typed parent number into its key and description through the shared helper,
    ''' then applies the same two parent checks as Grabar. Unlike Grabar, it also resets the Tag to
    ''' 0 so a rejected parent is not sent on the next save.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Dim validacion As String
        Dim pertenece As Integer
        validacion = funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox3, Label7, "CODSUCURSAL", "SUCURSAL", "DESSUCURSAL", "NUMSUCURSAL", EmpCodigo)
        Mensaje(validacion)
        If TextBox3.Text <> "" Then

            If TextBox3.Text = TextBox1.Text Then
                Mensaje("No puede pertenecer a la misma Sucursal")
                TextBox3.ResetText()
                TextBox3.Tag = 0
                Label7.Text = ""
                TextBox3.Focus()
                Exit Sub
            End If
            ' Same two-branch cycle check as in Grabar, comparing the chosen parent's own parent
            ' key with this branch's key.
            pertenece = funcion.Validar_Tabla("CODSUCURSALPERTENECE", "SUCURSAL", "CODSUCURSAL", TextBox3.Tag, EmpCodigo)
            If pertenece > 0 Then
                If Val(TextBox1.Tag) = pertenece Then
                    Mensaje("No puede pertenecer a la misma Sucursal")
                    TextBox3.ResetText()
                    TextBox3.Tag = 0
                    Label7.Text = ""
                    TextBox3.Focus()


                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the branch report from informe.infSucursal with the order in tipo and shows it in a
    ''' maximized, non-modal viewer. The form stays usable while the report is open.
    ''' </summary>
    Private Sub infSucursal()
        Ver = New VerInformes
        reporte = New Reportes.infSucursal
        reporte.SetDataSource(informe.infSucursal(tipo))
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        'Hacemos que el visor trabaje con la clase de reportes que hemos creado.
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' A right click only chooses the order. The report itself is opened by the Click handler.
    ''' </summary>
    Private Sub cmdReporte_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdReporte.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim repo As String = InputBox("Ingrese el orden del reporte" & vbCrLf & "1 Orden Alfabético" & vbCrLf & "2 Orden Numerico")


            ' Val of an empty answer, which is what a cancelled InputBox returns, is 0, so
            ' cancelling selects alphabetical order. Example: typing "2" sets tipo to 1, and "1"
            ' or "abc" sets tipo to 0.
            If Val(repo) = 2 Then
                tipo = 1
            Else
                tipo = 0
            End If
        End If
    End Sub


    ''' <summary>
    ''' Replaces the zone table with a fresh one for the company and rebinds the combo. The query
    ''' result must have CODIGO and DESCRIPCION columns for ValueMember, DisplayMember and the
    ''' SelectedValue matching in AsignarDataBinds to work.
    ''' </summary>
    Private Sub CargarZona()
        If dtZona.Rows.Count > 0 Then
            dtZona.Rows.Clear()

        End If
        dtZona = SentSucursal.Zona(EmpCodigo)
        FlatComboBox1.DataSource = dtZona
        FlatComboBox1.ValueMember = "CODIGO"
        FlatComboBox1.DisplayMember = "DESCRIPCION"
    End Sub


    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    ''' <summary>
    ''' Closes the arrow-key ring: Down from the last field wraps to TextBox1.
    ''' </summary>
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True

        End Select
    End Sub

    ''' <summary>
    ''' Last field in the Enter chain, so Enter moves focus to cmdGrabar.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim verif As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(verif)) = 0 Then
            verif = 0
        Else
            If verif = Keys.Enter Then
                cmdGrabar.Focus()
            End If
        End If
        If verif = 0 Then
            e.Handled = True
        End If
    End Sub

End Class

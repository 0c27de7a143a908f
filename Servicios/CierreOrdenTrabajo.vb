' Runs a Windows Forms screen that closes work orders: the user picks an order by number or
' through a lookup, the grid lists the orders returned for it, and the user marks each row as
' finished or delivered before submitting the table. The table dtDetalle is built once at load,
' and every later step refills, restyles or reads it. Processing passes that table with codCliente
' and the session's user and company codes to objOrdenTrabajo.Cierre. Window state and the two
' gradient colours are read from ElriVo.xml at load and written back when the form closes.
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports System.Reflection.Assembly
Public Class CierreOrdenTrabajo
    ''' <summary>
    ''' Service object that supplies the rows to close (DsRecorrerCierre) and carries out the close
    ''' (Cierre).
    ''' </summary>
    Dim objOrdenTrabajo As New SentOrdenTrabajo.OrdenTrabajo
    ''' <summary>
    ''' Grid source with the columns set by MakeTableDetalle; it must exist before Limpiar or
    ''' CargarDetalle run.
    ''' </summary>
    Dim dtDetalle As DataTable
    ''' <summary>
    ''' Shared loop counter for Buscar and CargarDetalle.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Colour names captured in ColorChanged; _Closing writes them back to the configuration file.
    ''' </summary>
    Dim Color1, Color2 As String
    ''' <summary>
    ''' Client of the chosen order, set when TextBox4 is validated or filled from its lookup; it
    ''' filters Buscar and is sent to Cierre.
    ''' </summary>
    Dim codCliente As Long

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) _
Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        ' Repaints so OnPaintBackground redraws the gradient with the new colours.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As Brush = Nothing
        Try
            ' Diagonal gradient from the top-left colour to the bottom-right colour across the
            ' whole client area.
            b = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                Me.TopLeftColor.Color, Me.BottomRightColor.Color, _
                System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch
        Finally
            ' The brush is disposed in Finally so it is released even when creating or filling
            ' with it fails, since the empty Catch swallows the error.
            If Not b Is Nothing Then
                b.Dispose()
            End If
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ' The ESN column width depends on the form width, so the table style is rebuilt on
            ' every resize; any failure here is ignored and the refresh still happens.
            MakeStyleDetalle()
        Catch ex As Exception

        End Try
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the executable's folder. Under configuration/Usuario, the key equal
    ''' to the form name holds "1" for maximized and anything else for normal. The keys
    ''' name+"Color1" and name+"Color2" hold colour names that are read back with Color.FromName. The
    ''' designer leaves the state Normal: Mono autoscales a form after maximizing it, past the window.
    ''' </summary>
    Private Sub Configuraciones()
        Dim program As System.Reflection.Assembly = GetExecutingAssembly()
        Dim filefullpath As String = program.Location
        Dim filepath As String = filefullpath
        filepath = Path.GetDirectoryName(filefullpath)
        Dim file As FileInfo = New FileInfo(filepath & "\ElriVo.xml")
        Dim xmlDoc As XmlDocument = New XmlDocument
        xmlDoc.Load(file.FullName)
        Dim node As XmlNode
        For Each node In xmlDoc("configuration")("Usuario")
            If node.Name = "add" Then
                ' A node counts only if its key matches exactly; the last matching node wins when
                ' keys are repeated.
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If node.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = System.Drawing.Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = System.Drawing.Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim program As System.Reflection.Assembly = GetExecutingAssembly()
        Dim filefullpath As String = program.Location
        Dim filepath As String = filefullpath
        filepath = Path.GetDirectoryName(filefullpath)
        Dim file As FileInfo = New FileInfo(filepath & "\ElriVo.xml")
        Dim xmlDoc As XmlDocument = New XmlDocument
        xmlDoc.Load(file.FullName)
        Dim node As XmlNode
        ' Updates only keys that already exist in the Usuario section; no nodes are added, so a
        ' missing key is never saved.
        For Each node In xmlDoc("configuration")("Usuario")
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
        Next
        ' Saving happens on every close, even when nothing changed.
        xmlDoc.Save(file.FullName)
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Character code 27 is Escape, so pressing Escape closes the form.
        Select Case Asc(e.KeyChar)
            Case 27
                Me.Close()
        End Select
    End Sub

    Private Sub Limpiar()
        ' A Tag of 0 marks that no order is selected; TextBox4_Validated uses the same value for
        ' no match.
        TextBox4.Tag = 0
        TextBox4.Text = ""
        Label18.Text = ""
        dtDetalle.Rows.Clear()
        dgDetalle.DataSource = Nothing
        dgDetalle.TableStyles.Clear()
        Try
            ' After the data source is cleared there may be no current row, so a failed unselect
            ' is ignored.
            dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
        Catch ex As Exception
        End Try
        TextBox4.Focus()
    End Sub

    Private Sub Texto()
        ' Builds dtDetalle first, because Limpiar, called right after in _Load, clears its rows.
        Call MakeTableDetalle()
        Label17.Text = "Orden de Trabajo*"
        cmdProcesar.Text = "&Procesar"
        cmdBuscar.Text = "&Buscar"
        cmdLimpiar.Text = "&Limpiar"
        cmdSalir.Text = "&Salir"
        Tool1.SetToolTip(cmdProcesar, "Procesa el Cierre")
        Tool1.SetToolTip(cmdBuscar, "Buscar Orden de Trabajo")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios")
        Tool1.SetToolTip(cmdSalir, "Sale del Proceso")
        ' Salir is attached here rather than with Handles, so the Escape check is added once per
        ' call to Texto.
        AddHandler KeyPress, AddressOf Salir
    End Sub

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The order matters: Texto creates the table before Limpiar uses it, and Configuraciones
        ' runs last so the saved window state and colours override the designer values.
        Call AsignarEventos(Me)
        Call Texto()
        Call Limpiar()
        Call Configuraciones()
    End Sub

    Private Sub Buscar()
        ' The lookup only lists orders that are not closed (FECHACIERRE IS NULL) for the client
        ' in codCliente.
        Call Buscar_Tabla("OTCABECERA OT INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO", "CAST(OT.NUMOT AS VARCHAR)+' / '+TC.NUMTIPOCOMPRO +' ESN = ' + ISNULL(OT.ESN, '')", "CODOT", "CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103)", "Buscar Orden de Trabajo", "OT.CODCLIENTE = " & codCliente & " AND OT.FECHACIERRE IS NULL AND OT.CODEMPRESA = ", "", "", "NUMSUCURSAL", "Sucursal", "T.DESTECNICO", "Técnico", "", "", "", "", "")
        ' Campo_clave_tablas holds the key picked in the lookup, 0 when nothing was picked. The
        ' matching row is marked finished, and the grid selection is then redrawn so every
        ' finished row is highlighted and all others are not.
        If Campo_clave_tablas <> 0 Then
            For i = 0 To dtDetalle.Rows.Count - 1
                ' Row i of dtDetalle is taken to be grid row i; MakeStyleDetalle turns sorting off
                ' so that this holds.
                If dtDetalle.Rows(i)("CODOT") = Campo_clave_tablas Then
                    dtDetalle.Rows(i)("FINALIZADO") = True
                End If
                If dtDetalle.Rows(i)("FINALIZADO") = True Then
                    dgDetalle.Select(i)
                Else
                    dgDetalle.UnSelect(i)
                End If
            Next
        End If
        cmdProcesar.Focus()
    End Sub

    Public Sub Procesar()
        ' TextBox4 holds the order number, so an empty box stops the process before confirmation.
        If TextBox4.Text = "" Then
            Call Mensaje("Ingrese un Cliente")
            Exit Sub
        End If
        Dim frm As New frmMensaje
        frm.lblMensaje.Text = "Está seguro de realizar este proceso?"
        frm.ShowDialog()
        If frm.DialogResult = Windows.Forms.DialogResult.Yes Then
            ' The whole table goes to Cierre with the FINALIZADO and ENTREGADO flags as set in the
            ' grid; the form is cleared afterwards whether the close succeeded or failed.
            If objOrdenTrabajo.Cierre(dtDetalle, codCliente, UsuCodigo, EmpCodigo) Then
                Call Mensaje("Proceso realizado correctamente")
            Else
                Call Mensaje("El proceso no se ha realizado")
            End If
            Call Limpiar()
        Else
            cmdProcesar.Focus()
        End If
        frm.Dispose()
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Characters not found in StringCadena are swallowed by setting KeyAscii to 0, which marks
        ' the event handled at the end.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            Select Case KeyAscii
                Case Asc(Chr(13))
                    cmdProcesar.Focus()
                Case Asc("*")
                    ' This lookup lists every order of the company that is authorized or rejected
                    ' and not yet closed, for any client, unlike Buscar.
                    Call Buscar_Tabla("OTCABECERA OT INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO", "CAST(OT.NUMOT AS VARCHAR)+' / '+TC.NUMTIPOCOMPRO +' ESN = ' + ISNULL(OT.ESN, '')", "CODOT", "CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103)", "Buscar Orden de Trabajo", "(OT.FECHAAUTORI IS NOT NULL OR OT.FECHARECHAZADO IS NOT NULL) AND OT.FECHACIERRE IS NULL AND OT.CODEMPRESA = ", "", "", "NUMSUCURSAL", "Sucursal", "RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)", "Cliente", "T.DESTECNICO", "Recepción", "", "", "")
                    If Campo_clave_tablas <> 0 Then
                        TextBox4.Tag = Campo_clave_tablas
                        ' Fills the box with the order number for the chosen CODOT and takes its
                        ' client, so later steps use that client.
                        TextBox4.Text = funcion.Descripcion_Tabla("NUMOT", "OTCABECERA", "CODOT", Campo_clave_tablas, EmpCodigo)
                        Label18.Text = Campo_descripcion_tablas
                        codCliente = funcion.Descripcion_Tabla("CODCLIENTE", "OTCABECERA", "CODOT", Campo_clave_tablas, EmpCodigo)
                    End If
                    ' The asterisk itself is never typed into the box.
                    KeyAscii = 0
            End Select
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            ' Up and Down move focus between the exit and process buttons instead of moving the
            ' caret.
            Case Keys.Up
                cmdSalir.Focus()
                e.Handled = True
            Case Keys.Down
                cmdProcesar.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        ' Resolves the typed NUMOT to a CODOT, and its client to codCliente. A result of 0 means
        ' no match, and the grid is not loaded.
        TextBox4.Tag = funcion.Validar_Tabla("CODOT", "OTCABECERA", "NUMOT", TextBox4.Text.Trim, EmpCodigo)
        ' Tag is an Object, so this comparison is late-bound against the value returned by
        ' Validar_Tabla.
        If Not TextBox4.Tag = 0 Then
            codCliente = funcion.Descripcion_Tabla("CODCLIENTE", "OTCABECERA", "CODOT", TextBox4.Tag, EmpCodigo)
            Call CargarDetalle()
        Else
            Call Mensaje("Código no existe... Verifique!!")
        End If
    End Sub

    Private Sub CargarDetalle()
        ' Rows are cleared first, so a failed load never leaves rows from the previous order.
        dtDetalle.Rows.Clear()
        Try
            Dim dtDetalleAux As DataTable
            ' Val turns a Tag that cannot be read as a number into 0 before the lookup.
            dtDetalleAux = objOrdenTrabajo.DsRecorrerCierre(CLng(Val(TextBox4.Tag)))
            For i = 0 To dtDetalleAux.Rows.Count - 1
                Dim dr As DataRow = dtDetalle.NewRow
                ' The new row is added before its fields are set, so row i of dtDetalle lines up
                ' with row i of dtDetalleAux.
                dtDetalle.Rows.Add(dr)
                dtDetalle.Rows(i)("CODOT") = dtDetalleAux.Rows(i)("CODOT")
                ' The source column NUMCOMPROBANTE is copied into the local column spelled
                ' NUMCOMPOROBANTE, which the grid style maps.
                dtDetalle.Rows(i)("NUMCOMPOROBANTE") = dtDetalleAux.Rows(i)("NUMCOMPROBANTE")
                dtDetalle.Rows(i)("NUMOT") = dtDetalleAux.Rows(i)("NUMOT")
                dtDetalle.Rows(i)("FECHAMOVIMIENTO") = dtDetalleAux.Rows(i)("FECHAMOVIMIENTO")
                dtDetalle.Rows(i)("ESN") = dtDetalleAux.Rows(i)("ESN")
                dtDetalle.Rows(i)("FINALIZADO") = dtDetalleAux.Rows(i)("FINALIZADO")
                dtDetalle.Rows(i)("ENTREGADO") = dtDetalleAux.Rows(i)("ENTREGADO")
            Next i
        Catch ex As Exception
            ' After an error the rows already copied stay, and Finally still binds them to the
            ' grid.
            MsgBox(ex.ToString)
        Finally
            MakeStyleDetalle()
            If dtDetalle.Rows.Count <> 0 Then
                dgDetalle.DataSource = dtDetalle
                Dim rowActual As Integer = 0
                ' Puts the current cell on the last row, for example row 2 when three rows were
                ' loaded.
                rowActual = dtDetalle.Rows.Count - 1
                Dim DataGridCellActual As Windows.Forms.DataGridCell
                DataGridCellActual = New Windows.Forms.DataGridCell(rowActual, 0)
                dgDetalle.CurrentCell = DataGridCellActual
                cmdProcesar.Focus()
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
                ' An empty result means no row came back for this order, so the screen is reset.
                Call Mensaje("Esta Orden de Trabajo no está autorizada o rechazada")
                Call Limpiar()
            End If
        End Try
    End Sub

    Private Sub MakeTableDetalle()
        ' The table name CIERRE must equal the MappingName in MakeStyleDetalle, or the grid
        ' ignores the style.
        dtDetalle = New DataTable("CIERRE")
        dtDetalle.Clear()
        Dim CODOT As DataColumn = New DataColumn("CODOT", GetType(Long))
        Dim NUMCOMPOROBANTE As DataColumn = New DataColumn("NUMCOMPOROBANTE", GetType(String))
        Dim NUMOT As DataColumn = New DataColumn("NUMOT", GetType(String))
        Dim FECHAMOVIMIENTO As DataColumn = New DataColumn("FECHAMOVIMIENTO", GetType(String))
        Dim ESN As DataColumn = New DataColumn("ESN", GetType(String))
        ' FINALIZADO and ENTREGADO are Boolean so they can be shown as check boxes by
        ' DataGridBoolColumn.
        Dim FINALIZADO As DataColumn = New DataColumn("FINALIZADO", GetType(Boolean))
        Dim ENTREGADO As DataColumn = New DataColumn("ENTREGADO", GetType(Boolean))
        dtDetalle.Columns.Add(CODOT)
        dtDetalle.Columns.Add(NUMCOMPOROBANTE)
        dtDetalle.Columns.Add(NUMOT)
        dtDetalle.Columns.Add(FECHAMOVIMIENTO)
        dtDetalle.Columns.Add(ESN)
        dtDetalle.Columns.Add(FINALIZADO)
        dtDetalle.Columns.Add(ENTREGADO)
    End Sub

    Private Sub MakeStyleDetalle()

        Dim TablaEstilo As New DataGridTableStyle()
        TablaEstilo.MappingName = "CIERRE"
        TablaEstilo.AlternatingBackColor = Color.LightGray
        Dim CajaColumna As DataGridTextBoxColumn

        CajaColumna = New DataGridTextBoxColumn()
        CajaColumna.MappingName = "NUMCOMPOROBANTE"
        CajaColumna.HeaderText = "Tipo"
        CajaColumna.Width = 60
        TablaEstilo.GridColumnStyles.Add(CajaColumna)

        CajaColumna = New DataGridTextBoxColumn()
        CajaColumna.MappingName = "NUMOT"
        CajaColumna.HeaderText = "Número"
        CajaColumna.Width = 80
        TablaEstilo.GridColumnStyles.Add(CajaColumna)

        CajaColumna = New DataGridTextBoxColumn()
        CajaColumna.MappingName = "FECHAMOVIMIENTO"
        CajaColumna.HeaderText = "Fecha"
        CajaColumna.Width = 80
        TablaEstilo.GridColumnStyles.Add(CajaColumna)

        CajaColumna = New DataGridTextBoxColumn()
        CajaColumna.MappingName = "ESN"
        CajaColumna.HeaderText = "ESN"
        ' The ESN column takes the width left over, for example 480 when the form is 900 wide.
        CajaColumna.Width = Me.Width - 420
        TablaEstilo.GridColumnStyles.Add(CajaColumna)

        ' FINALIZADO is the fifth styled column, index 4, and ENTREGADO the sixth, index 5;
        ' dgDetalle_MouseUp relies on these indexes.
        Dim cajacheck As New DataGridBoolColumn
        cajacheck.MappingName = "FINALIZADO"
        cajacheck.HeaderText = "Finalizado"
        cajacheck.Width = 100
        cajacheck.Alignment = HorizontalAlignment.Center
        TablaEstilo.GridColumnStyles.Add(cajacheck)

        Dim cajacheck2 As New DataGridBoolColumn
        cajacheck2.MappingName = "ENTREGADO"
        cajacheck2.HeaderText = "Entregado"
        cajacheck2.Width = 100
        cajacheck2.Alignment = HorizontalAlignment.Center
        TablaEstilo.GridColumnStyles.Add(cajacheck2)

        TablaEstilo.SelectionBackColor = Color.PaleGreen
        TablaEstilo.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 8, FontStyle.Bold)

        ' The grid is read-only, so the check boxes change only through dgDetalle_MouseUp.
        dgDetalle.ReadOnly = True
        dgDetalle.TableStyles.Clear()
        ' Sorting stays off so grid row indexes keep matching dtDetalle row indexes.
        TablaEstilo.AllowSorting = False
        dgDetalle.TableStyles.Add(TablaEstilo)
    End Sub

    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        Try
            Dim dg As DataGrid = sender
            Dim hti As DataGrid.HitTestInfo = dg.HitTest(e.X, e.Y)
            ' Reads the value in the first row of the clicked column; "True" or "False" shows the
            ' click landed in one of the Boolean columns.
            Dim stVal As String = dgDetalle(0, hti.Column)
            Dim stRow As String = hti.Row
            Dim stCol As String = hti.Column
            If (stVal = "False" Or stVal = "True") And (hti.Row = Val(stRow) And 4 = Val(stCol)) Then
                ' Clearing FINALIZADO also clears ENTREGADO, so a delivered order is always
                ' finished.
                If dtDetalle.Rows(hti.Row)("FINALIZADO") = False Then
                    dtDetalle.Rows(hti.Row)("FINALIZADO") = True

                Else
                    dtDetalle.Rows(hti.Row)("FINALIZADO") = False
                    dtDetalle.Rows(hti.Row)("ENTREGADO") = False
                End If
            End If
            If (stVal = "False" Or stVal = "True") And (hti.Row = Val(stRow) And 5 = Val(stCol)) Then
                ' Setting ENTREGADO also sets FINALIZADO, keeping the same rule from the other
                ' side.
                If dtDetalle.Rows(hti.Row)("ENTREGADO") = False Then
                    dtDetalle.Rows(hti.Row)("FINALIZADO") = True
                    dtDetalle.Rows(hti.Row)("ENTREGADO") = True
                Else
                    dtDetalle.Rows(hti.Row)("ENTREGADO") = False
                End If
            End If
        Catch ex As Exception
        Finally
            ' Focus goes back to the process button after each click so Enter runs the close.
            cmdProcesar.Focus()
        End Try
    End Sub

    Private Sub dgDetalle_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgDetalle.Scroll
        cmdProcesar.Focus()
    End Sub

    Private Sub cmdProcesar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProcesar.Click
        Call Procesar()
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Call Limpiar()
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Call Buscar()
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub
End Class

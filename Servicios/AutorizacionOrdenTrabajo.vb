' Lets the user authorize or reject work orders. An order is picked by typing its number, by
' pressing * in the order box, or through the client-filtered Buscar search. Its rows load into an
' in-memory table shown in a DataGrid. Clicks on the grid's two flag columns set each row as
' authorized or rejected, and Procesar sends the whole table to the order service. The table
' dtDetalle is built at load and shared by loading, toggling, searching and processing, while
' codCliente ties the search and the submission to the current order's client. Window state and
' the two gradient colours are read from ElriVo.xml at load and written back on close.
Imports System.IO
Imports System.Xml
Imports System.Reflection

Public Class AutorizacionOrdenTrabajo
    ''' <summary>
    ''' Shared service object: CargarDetalle fetches rows through it and Procesar submits them
    ''' through it.
    ''' </summary>
    Dim sentOrdenTrabajo As New SentOrdenTrabajo.OrdenTrabajo
    ''' <summary>
    ''' Built by MakeTableDetalle and replaced by CargarDetalle with the table the service returns;
    ''' its AUTORIZADO and RECHAZADO columns are read and written as 0 or 1 per row.
    ''' </summary>
    Dim dtDetalle As DataTable
    Dim i As Integer
    ''' <summary>
    ''' Colour names captured in ColorChanged, which _Closing writes back under the form's Color1
    ''' and Color2 keys.
    ''' </summary>
    Dim Color1, Color2 As String
    ''' <summary>
    ''' Client of the current order, read from OTCABECERA whenever an order is resolved; it filters
    ''' Buscar and is passed to the authorization call.
    ''' </summary>
    Dim codCliente As Long

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh repaints the gradient with the newly chosen colours, and the names are kept for
        ' saving on close.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim bsh As Brush
        Try
            ' Diagonal gradient from the top-left colour to the bottom-right colour over the whole
            ' client area; any drawing error is swallowed so painting never throws.
            bsh = New Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(bsh, ClientRectangle)
        Catch
        Finally
            ' bsh stays Nothing when the brush constructor throws, for example on a zero-size
            ' client area, hence the check before Dispose.
            If Not bsh Is Nothing Then
                bsh.Dispose()
            End If
        End Try
    End Sub

    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The ESN column width follows Me.Width, so the grid style is rebuilt on every resize;
        ' failures are ignored.
        Try
            MakeStyleDetalle()
        Catch ex As Exception
        End Try
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml beside the executing assembly. Under configuration/Usuario, the "add"
    ''' entry keyed by the form name holds "1" for maximized, and keys ending in Color1 and Color2
    ''' hold colour names, for example AutorizacionOrdenTrabajoColor1. Load throws if the file is
    ''' absent.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ensamblado As Assembly = Assembly.GetExecutingAssembly()
        Dim Ubica As String = ensamblado.Location
        Dim fic As String
        fic = Ubica
        fic = System.IO.Path.GetDirectoryName(Ubica)
        Dim fi As New IO.FileInfo(fic & "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(fi.FullName) ' Cargar archivo

        Dim xmlNode As XmlNode
        ' Every child is visited, so if a key appears twice the later entry wins.
        For Each xmlNode In doc("configuration")("Usuario")
            If xmlNode.Name = "add" Then
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If xmlNode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = Color.FromName(xmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = Color.FromName(xmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Only values of add entries already in the file are rewritten; missing keys are not created,
    ''' and the file is saved back in place.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim ensamblado As Assembly = Assembly.GetExecutingAssembly()
        Dim Ubica As String = ensamblado.Location
        Dim fic As String
        fic = Ubica
        fic = System.IO.Path.GetDirectoryName(Ubica)

        Dim fi As New IO.FileInfo(fic & "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(fi.FullName)

        Dim xmlNode As XmlNode
        For Each xmlNode In doc("configuration")("Usuario")
            If xmlNode.Name = "add" Then
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any state other than Maximized, including Minimized, is stored as "0".
                    If Me.WindowState = FormWindowState.Maximized Then
                        xmlNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        xmlNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    xmlNode.Attributes.GetNamedItem("value").Value = Color1
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    xmlNode.Attributes.GetNamedItem("value").Value = Color2
                End If
            End If
        Next
        doc.Save(fi.FullName)
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' 27 is Escape; this handler is attached to the form's KeyPress in Texto.
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub

    Private Sub Limpiar()
        ' Tag 0 is the no-order marker that TextBox4_Validated also sets when a lookup fails.
        TextBox4.Tag = 0
        TextBox4.Text = ""
        Label18.Text = ""
        ' Needs dtDetalle to exist, which is why _Load runs Texto before Limpiar.
        dtDetalle.Rows.Clear()
        dgDetalle.DataSource = Nothing
        dgDetalle.TableStyles.Clear()
        Try
            ' Any failure here, such as there being no current row, is ignored.
            dgDetalle.UnSelect(dgDetalle.CurrentRowIndex)
        Catch ex As Exception
        End Try
        TextBox4.Focus()
    End Sub

    Private Sub Texto()
        ' Encabezado de Detalle
        MakeTableDetalle()

        Me.Label17.Text = "Orden de Trabajo" & "*"
        Me.cmdProcesar.Text = "&Procesar"
        Me.cmdBuscar.Text = "&Buscar"
        Me.cmdLimpiar.Text = "&Limpiar"
        Me.cmdSalir.Text = "&Salir"

        Me.Tool1.SetToolTip(Me.cmdProcesar, "Procesa la autorización")
        Me.Tool1.SetToolTip(Me.cmdBuscar, "Buscar Orden de Trabajo")
        Me.Tool1.SetToolTip(Me.cmdLimpiar, "Limpia los criterios")
        Me.Tool1.SetToolTip(Me.cmdSalir, "Sale del Proceso")
        AddHandler Me.KeyPress, AddressOf Salir

    End Sub

    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Order matters: Texto creates dtDetalle before Limpiar clears it, and Configuraciones
        ' runs last so stored window state and colours replace the designer values.
        AsignarEventos(Me)
        Texto()
        Limpiar()
        Configuraciones()
    End Sub

    Private Sub Buscar()
        ' Lists the current client's orders that have neither an authorization nor a closing date,
        ' showing number, voucher type and ESN with date, branch and technician.
        Buscar_Tabla("OTCABECERA OT INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO", "CAST(OT.NUMOT AS VARCHAR)+' / '+TC.NUMTIPOCOMPRO +' ESN = ' + ISNULL(OT.ESN, '')", "CODOT", "CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103)", "Buscar Orden de Trabajo", "OT.CODCLIENTE = " & codCliente & " AND OT.FECHAAUTORI IS NULL AND OT.FECHACIERRE IS NULL AND OT.CODEMPRESA = ", "", "", "NUMSUCURSAL", "Sucursal", "T.DESTECNICO", "Técnico", "", "", "", "", "")

        ' Campo_clave_tablas holds the chosen CODOT, 0 when nothing was chosen. The matching row
        ' is flagged authorized, then the selection is resynced so every authorized row is
        ' highlighted; if the chosen order is not in dtDetalle, only the resync happens.
        If Not Campo_clave_tablas = 0 Then
            For i = 0 To dtDetalle.Rows.Count - 1
                If dtDetalle.Rows(i).Item("CODOT") = Campo_clave_tablas Then
                    dtDetalle.Rows(i).Item("AUTORIZADO") = 1
                End If
                If dtDetalle.Rows(i).Item("AUTORIZADO") = 1 Then
                    dgDetalle.Select(i)
                Else
                    dgDetalle.UnSelect(i)
                End If
            Next
        End If
        cmdProcesar.Focus()

    End Sub

    Public Sub Procesar()


        ' Only checks that text is present; the order key actually used below is TextBox4.Tag.
        If TextBox4.Text = "" Then
            Mensaje("Ingrese un Cliente")
            Exit Sub
        End If


        Dim cantItems As Long
        ' Counts the solution rows of the order; with none, the form is reset and nothing is sent.
        cantItems = funcion.Validar_Tabla("CODOT", "OTPROBLEMASOLUCION", " CODOT", TextBox4.Tag, EmpCodigo)
        If cantItems <= 0 Then
            Mensaje("La solucion de orden de trabajo no tiene detalles cargados, favor verificar")
            TextBox4.Text = ""
            TextBox4.Tag = 0
            Label18.Text = ""
            Exit Sub
        End If

        Dim dig As New frmMensaje
        dig.lblMensaje.Text = "Está seguro de realizar este proceso?"
        dig.ShowDialog()
        If dig.DialogResult = DialogResult.Yes Then
            ' The whole table goes to the service, unflagged rows included; the result is reported
            ' and the form is cleared either way.
            If sentOrdenTrabajo.Autorizacion(dtDetalle, codCliente, UsuCodigo, EmpCodigo) = True Then
                Mensaje("Proceso realizado correctamente")
            Else
                Mensaje("El proceso no se ha realizado")
            End If
            Limpiar()
        Else
            cmdProcesar.Focus()
        End If
        dig.Dispose()
        dig = Nothing
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Keys absent from StringCadena get KeyAscii 0 and are swallowed at the end of this
        ' handler.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdProcesar.Focus()
            End If
            ' 42 is "*". It opens a search over all clients' orders that have a solution date but
            ' no authorization or closing date, and the "*" itself is never typed into the box.
            If KeyAscii = 42 Then
                Buscar_Tabla("OTCABECERA OT " & vbCrLf &
                                     "INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE " & vbCrLf &
                                     "INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL " & vbCrLf &
                                     "INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE " & vbCrLf &
                                     "INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO", "CAST(OT.NUMOT AS VARCHAR)+' / '+TC.NUMTIPOCOMPRO +' ESN = ' + ISNULL(OT.ESN, '')", "CODOT", "CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103)", "Buscar Orden de Trabajo", "FECHAAUTORI IS NULL AND FECHACIERRE IS NULL AND FECHASOLUCION IS NOT NULL AND OT.CODEMPRESA = ", "", "", "NUMSUCURSAL", "Sucursal", "RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)", "Cliente", "T.DESTECNICO", "Recepción", "", "", "")

                ' On a choice, the box shows the order's NUMOT, Tag keeps its CODOT, the label
                ' gets the description and codCliente comes from the order; rows are not loaded
                ' here but in TextBox4_Validated.
                If Not Campo_clave_tablas = 0 Then
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = funcion.Descripcion_Tabla("NUMOT", "OTCABECERA", "CODOT", Campo_clave_tablas, EmpCodigo)
                    Label18.Text = Campo_descripcion_tablas
                    codCliente = funcion.Descripcion_Tabla("CODCLIENTE", "OTCABECERA", "CODOT", Campo_clave_tablas, EmpCodigo)
                End If
                KeyAscii = 0
            End If

        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        ' Up and Down move focus to the Salir and Procesar buttons instead of acting inside the
        ' box.
        Select Case e.KeyCode
            Case Keys.Up
                cmdSalir.Focus()
                e.Handled = True
            Case Keys.Down
                cmdProcesar.Focus()
                e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' Resolves the typed NUMOT to a CODOT, and a Tag of 0 means not found. The order's client
    ''' goes to codCliente.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        TextBox4.Tag = funcion.Validar_Tabla("CODOT", "OTCABECERA", "NUMOT", TextBox4.Text.Trim, EmpCodigo)
        If Not TextBox4.Tag = 0 Then
            codCliente = funcion.Descripcion_Tabla("CODCLIENTE", "OTCABECERA", "CODOT", TextBox4.Tag, EmpCodigo)
            Dim cantItems As Long
            ' Same solution-detail check as Procesar, done here so an order without details is
            ' rejected before its rows are loaded.
            cantItems = funcion.Validar_Tabla("CODOT", "OTPROBLEMASOLUCION", " CODOT", TextBox4.Tag, EmpCodigo)
            If cantItems <= 0 Then
                Mensaje("La solucion de orden de trabajo no tiene detalles cargados, favor verificar")
                TextBox4.Text = ""
                TextBox4.Tag = 0
                Label18.Text = ""
                TextBox4.Focus()
            Else
                CargarDetalle()
            End If
        Else
            Mensaje("Código no existe... Verifique!!")
        End If
    End Sub

    Private Sub CargarDetalle()
        ' Old rows are cleared first, so if the service call throws, dtDetalle is the emptied
        ' table and the Finally block takes the empty branch, showing the message and resetting.
        dtDetalle.Rows.Clear()
        Try
            dtDetalle = sentOrdenTrabajo.DsRecorrerAutorizacion(Val(TextBox4.Tag))
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ' The DataGrid applies this style only when the bound table's name equals its
            ' MappingName, AUTORIZADO.
            MakeStyleDetalle()
            If Not dtDetalle.Rows.Count = 0 Then
                Me.dgDetalle.DataSource = dtDetalle
                Dim filas As Integer = dtDetalle.Rows.Count - 1
                ' Makes the last row current; with 3 rows the cell is (2, 0).
                Dim cel As New DataGridCell(filas, 0)
                dgDetalle.CurrentCell = cel
                cmdProcesar.Focus()
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
                Mensaje("Esta Orden de Trabajo no está pendiente o no está presupuestada")
                Limpiar()
            End If
        End Try
    End Sub

    Private Sub MakeTableDetalle()
        ' The name must equal the MappingName set in MakeStyleDetalle for the grid styles to apply
        ' to this table.
        dtDetalle = New DataTable("AUTORIZADO")
        dtDetalle.Clear()
        Dim dc1 As New DataColumn("CODOT", GetType(Int64))
        Dim dc2 As New DataColumn("NUMCOMPOROBANTE", (GetType(String)))
        Dim dc3 As New DataColumn("NUMOT", GetType(String))
        Dim dc4 As New DataColumn("FECHAMOVIMIENTO", GetType(String))
        Dim dc5 As New DataColumn("ESN", GetType(String))
        Dim dc6 As New DataColumn("AUTORIZADO", (GetType(String)))
        Dim dc7 As New DataColumn("RECHAZADO", (GetType(String)))

        dtDetalle.Columns.Add(dc1)
        dtDetalle.Columns.Add(dc2)
        dtDetalle.Columns.Add(dc3)
        dtDetalle.Columns.Add(dc4)
        dtDetalle.Columns.Add(dc5)
        dtDetalle.Columns.Add(dc6)
        dtDetalle.Columns.Add(dc7)

    End Sub

    ''' <summary>
    ''' The grid is left ReadOnly, so the two flag columns change only through dgDetalle_MouseUp.
    ''' The order in which styles are added gives the column indices 0 to 5 that MouseUp tests.
    ''' </summary>
    Private Sub MakeStyleDetalle()
        Dim ts As New DataGridTableStyle
        ts.MappingName = "AUTORIZADO"
        ts.AlternatingBackColor = Color.LightGray
        ts.AllowSorting = False

        Dim cs As New DataGridTextBoxColumn
        cs.MappingName = "NUMCOMPROBANTE"
        cs.HeaderText = "Tipo"
        cs.Width = 60
        cs.ReadOnly = True
        ts.GridColumnStyles.Add(cs)

        cs = New DataGridTextBoxColumn
        cs.MappingName = "NUMOT"
        cs.HeaderText = "Número"
        cs.Width = 80
        cs.ReadOnly = True
        ts.GridColumnStyles.Add(cs)

        cs = New DataGridTextBoxColumn
        cs.MappingName = "FECHAMOVIMIENTO"
        cs.HeaderText = "Fecha"
        cs.Width = 80
        cs.ReadOnly = True
        ts.GridColumnStyles.Add(cs)

        cs = New DataGridTextBoxColumn
        cs.MappingName = "ESN"
        cs.HeaderText = "ESN"
        ' ESN takes the width left after the other columns; a 900-pixel form gives 400.
        cs.Width = Me.Width - 500
        cs.ReadOnly = True
        ts.GridColumnStyles.Add(cs)

        Dim csb As New DataGridBoolColumn
        csb.MappingName = "AUTORIZADO"
        csb.HeaderText = "Autorizar"
        csb.Width = 100
        csb.Alignment = HorizontalAlignment.Center
        ' 0 and 1 match the values that the row flags are compared with and set to elsewhere.
        csb.FalseValue = 0
        csb.TrueValue = 1
        csb.ReadOnly = False
        ts.GridColumnStyles.Add(csb)

        csb = New DataGridBoolColumn
        csb.MappingName = "RECHAZADO"
        csb.HeaderText = "Rechazar"
        csb.Width = 100
        csb.Alignment = HorizontalAlignment.Center
        csb.FalseValue = 0
        csb.TrueValue = 1
        csb.ReadOnly = False
        ts.GridColumnStyles.Add(csb)

        ts.SelectionBackColor = Color.PaleGreen
        ts.HeaderFont = New Font("Microsoft Sans Serif", 8, System.Drawing.FontStyle.Bold)
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(ts)
        dgDetalle.ReadOnly = True

    End Sub

    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        Try
            Dim dg As DataGrid = CType(sender, DataGrid)
            Dim hti As DataGrid.HitTestInfo = dg.HitTest(e.X, e.Y)
            ' Column 4 is Autorizar and 5 is Rechazar, by style order. The flags exclude each
            ' other: clicking Autorizar on a row with 0/1 gives 1/0, and clicking it again gives
            ' 0/0. A click on the header or blank area has Row -1, which throws and is swallowed.
            If hti.Column = 4 Then
                If dtDetalle.Rows(hti.Row).Item("AUTORIZADO") = 0 Then
                    dtDetalle.Rows(hti.Row).Item("AUTORIZADO") = 1
                    dtDetalle.Rows(hti.Row).Item("RECHAZADO") = 0
                Else
                    dtDetalle.Rows(hti.Row).Item("AUTORIZADO") = 0
                End If
            ElseIf hti.Column = 5 Then
                If dtDetalle.Rows(hti.Row).Item("RECHAZADO") = 0 Then
                    dtDetalle.Rows(hti.Row).Item("AUTORIZADO") = 0
                    dtDetalle.Rows(hti.Row).Item("RECHAZADO") = 1
                Else
                    dtDetalle.Rows(hti.Row).Item("RECHAZADO") = 0
                End If
            End If
            ' Resyncs highlighting after each toggle so every authorized row shows selected and
            ' every other row does not.
            For i = 0 To dtDetalle.Rows.Count - 1

                If dtDetalle.Rows(i).Item("AUTORIZADO") = 1 Then
                    dgDetalle.Select(i)
                Else
                    dgDetalle.UnSelect(i)
                End If
            Next

        Catch ex As Exception
        Finally
            ' Focus always leaves the grid after a click, as it does on scroll, keeping keyboard
            ' input away from the read-only grid.
            cmdProcesar.Focus()
        End Try
    End Sub

    Private Sub dgDetalle_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgDetalle.Scroll
        cmdProcesar.Focus()
    End Sub

    Private Sub cmdProcesar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProcesar.Click
        Procesar()
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Close()
    End Sub

    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub
End Class

' Lets the user set ranges for branch, voucher type, order number, client, technician and date,
' turns them into an SQL filter fragment, and lists the matching work orders in a tree with their
' problems, solutions and labour. Mostrar runs Validaciones, then ArmarCondicion, which rewrites
' the shared condicion field, then CargarConsulta, which passes condicion to sentOrdenTrabajo and
' fills TDetalle. Reporte hands the same condicion to the report. Panel1's visibility switches
' between the filter view and the results view: Consultar shows it, Limpiar and CargarConsulta
' hide it, and Panel1_VisibleChanged swaps the buttons. Window state and gradient colours are read
' from ElriVo.xml on Load and written back on Closing.
Imports System
Imports System.Xml
Imports System.IO
Imports System.Configuration
Imports System.Reflection
Imports BD

Public Class OrdenTrabajoConsulta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The single data object behind both queries: one header query per Mostrar, then three detail
    ''' queries for each header row returned.
    ''' </summary>
    Private sentOrdenTrabajo As New SentOrdenTrabajo.OrdenTrabajo()
    ''' <summary>
    ''' Only ColorChanged sets these colour names. _Closing writes them back to ElriVo.xml.
    ''' </summary>
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' SQL fragment built by ArmarCondicion, made of clauses that each begin with "AND", or empty
    ''' when no bound is filled; CargarConsulta and infConsultaOrdenTrabajo both read it.
    ''' </summary>
    Private condicion As String
    Private dtOrdenTrabajo As New DataTable()
    ''' <summary>
    ''' dtProblema, dtSolucion and dtManoObra are replaced for every order inside CargarConsulta;
    ''' these initial instances only give the first Rows.Clear call a table to act on.
    ''' </summary>
    Private dtProblema As New DataTable()
    Private dtSolucion As New DataTable()
    Private dtManoObra As New DataTable()

    ''' <summary>
    ''' Repaints at once so the gradient shows the new colour, and records both colour names so
    ''' _Closing can persist them.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = Me.TopLeftColor.Color.Name.ToString
        Color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor at the top-left to
    ''' BottomRightColor at the bottom-right, in place of the plain background; any exception while
    ''' building or filling is swallowed so a paint pass cannot raise.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim linearBrush As Drawing.Brush
        Try

            ' LinearGradientBrush throws for a zero-width or zero-height rectangle, for example a
            ' minimised form; the empty Catch absorbs that and the Finally then sees a Nothing
            ' brush.
            linearBrush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(linearBrush, Me.ClientRectangle)
        Catch
        Finally
            If Not (linearBrush Is Nothing) Then linearBrush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The brush is sized to ClientRectangle, so the entire background is redrawn after each resize
    ''' to stretch the gradient over the new size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml next to the executing assembly. Under configuration/Usuario, "add" entries
    ''' keyed by the form Name set the window state: value "1" maximises, any other value means
    ''' normal. Keys Name &amp; "Color1" and Name &amp; "Color2" give colour names for
    ''' Color.FromName. A missing file or missing Usuario element raises an exception out of Load.
    ''' </summary>
    Private Sub Configuraciones()
        Dim ui As Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim DirTrabajo As String = ui.Location
        Dim DirConfiguracion As String = DirTrabajo
        ' Only the folder of the executing assembly is kept; the config file is looked up next to
        ' it.
        DirConfiguracion = System.IO.Path.GetDirectoryName(DirTrabajo)

        Dim FileConfig As New System.IO.FileInfo(DirConfiguracion & "\ElriVo.xml")
        Dim oXmlDocument As New XmlDocument()
        oXmlDocument.Load(FileConfig.FullName)

        Dim node As XmlNode
        ' Child nodes of Usuario that are not "add" elements, such as comments, are skipped by the
        ' Name check below.
        For Each node In oXmlDocument.Item("configuration").Item("Usuario")
            If node.Name = "add" Then
                ' The three key checks are independent, and the three keys are distinct, so each
                ' node can match at most one of them.
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If node.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = Drawing.Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = Drawing.Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirrors Configuraciones over the same file and loop, but writes instead of reads: the
    ''' window-state entry gets "1" when maximised and "0" otherwise, so a minimised form reopens
    ''' normal. Only existing "add" entries are updated; a key missing from the file is not created.
    ''' The colour entries receive the names last captured by ColorChanged.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ui As Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim DirTrabajo As String = ui.Location
        Dim DirConfiguracion As String = DirTrabajo
        DirConfiguracion = System.IO.Path.GetDirectoryName(DirTrabajo)
        Dim FileConfig As New System.IO.FileInfo(DirConfiguracion & "\ElriVo.xml")
        Dim oXmlDocument As New XmlDocument()
        oXmlDocument.Load(FileConfig.FullName)
        Dim node As XmlNode
        For Each node In oXmlDocument.Item("configuration").Item("Usuario")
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
        ' Overwrites ElriVo.xml with the whole edited document, including any entries for other
        ' forms that were read in unchanged.
        oXmlDocument.Save(FileConfig.FullName)

    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in Texto; character 27 (Escape) closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 27 Then Close()
    End Sub
    ''' <summary>
    ''' Restores the default filter: tree and condicion emptied, every range box and description
    ''' label cleared, then both branch bounds prefilled with the current branch SucCodigo, both
    ''' dates set to today, Contraer and the title option checked, and Panel1 hidden. Because of the
    ''' prefill, ArmarCondicion will add a branch clause after a reset unless the user clears those
    ''' boxes.
    ''' </summary>
    Private Sub Limpiar()
        TDetalle.Nodes.Clear()
        condicion = ""
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Label2.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label8.Text = ""
        Label12.Text = ""
        Label14.Text = ""
        Label16.Text = ""
        Label18.Text = ""
        ' Tag keeps the internal branch code while Text shows the branch number; ArmarCondicion
        ' filters on Text (S.NUMSUCURSAL), not on Tag.
        TextBox1.Tag = SucCodigo
        TextBox1.Text = funcion.Descripcion_Tabla("NUMSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        Label2.Text = funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        TextBox2.Tag = SucCodigo
        TextBox2.Text = funcion.Descripcion_Tabla("NUMSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        Label4.Text = funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        ' Dates are assigned as short date strings in the current culture's format.
        Fecha1.Text = Now.ToShortDateString
        Fecha2.Text = Now.ToShortDateString
        CheckBox1.Checked = True
        FlatCheckBox1.Checked = True
        Me.Panel1.Visible = False
    End Sub
    ''' <summary>
    ''' Sets the Spanish captions and tooltips for the filter and command controls, enables hot
    ''' tracking on the tree and attaches Salir.
    ''' </summary>
    Private Sub Texto()
        TDetalle.HotTracking = True
        Label1.Text = "Desde Sucursal"
        Label3.Text = "Hasta Sucursal"
        Label5.Text = "Desde Comprobante"
        Label7.Text = "Hasta Comprobante"
        Label9.Text = "Desde Número"
        Label10.Text = "Hasta Número"
        Label11.Text = "Desde Cliente"
        Label13.Text = "Hasta Cliente"
        Label15.Text = "Desde Técnico"
        Label17.Text = "Hasta Técnico"
        Label19.Text = "Desde Fecha"
        Label20.Text = "Hasta Fecha"
        CheckBox1.Text = "Contraer"
        GroupBox1.Text = "Fecha"
        RadioButton1.Text = "Movimiento"
        RadioButton2.Text = "Proceso"
        cmdMostrar.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
        cmdConsultar.Text = "&Consultar"
        cmdReporte.Text = "&Reporte"
        FlatCheckBox1.Text = "Título en Todas las Páginas"

        Tool1.SetToolTip(cmdMostrar, "Muestra el informe")
        Tool1.SetToolTip(cmdLimpiar, "Limpia los criterios del informe")
        Tool1.SetToolTip(cmdConsultar, "Consultar registros")
        Tool1.SetToolTip(cmdReporte, "Haga clik derecho para seleccionar el tipo de informe")
        ' Attached at run time rather than with Handles; _Load calls Texto once, and a second call
        ' would attach Salir a second time.
        AddHandler KeyPress, AddressOf Salir
    End Sub

#Region " Funciones y Procedimientos para controlar el formulario "
    ''' <summary>
    ''' Order matters: event wiring, captions, then Limpiar's defaults, and Configuraciones last so
    ''' the saved window state and colours override what was set before.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call AsignarEventos(Me)
        Call Texto()
        Call Limpiar()
        Call Configuraciones()
    End Sub
    ''' <summary>
    ''' Nothing changes when validation fails: condicion keeps its previous value and the tree is
    ''' left as it was.
    ''' </summary>
    Private Sub cmdMostrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMostrar.Click
        If Validaciones() Then
            Call ArmarCondicion()
            Call CargarConsulta()
        End If
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Call Limpiar()
    End Sub
    ''' <summary>
    ''' Only shows the filter panel; Panel1_VisibleChanged clears the tree, hides the command
    ''' buttons and moves focus to the first box.
    ''' </summary>
    Private Sub cmdConsultar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConsultar.Click
        Call Consultar()
    End Sub
    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        Call infConsultaOrdenTrabajo()
    End Sub
#End Region


    Private Sub Consultar()

        Panel1.Visible = True

    End Sub

    ''' <summary>
    ''' Rebuilds TDetalle from condicion. Each header row gives a green node labelled with branch,
    ''' voucher/number, technician, client, date, equipment and ESN, tagged with its CODIGO. Because
    ''' every header is added under the current SelectedNode, the headers nest: "Problemas" sits
    ''' under the order, the Soluciones header sits under "Problemas" after the problem rows, and
    ''' the labour header sits under the Soluciones header after the solution rows.
    ''' </summary>
    Private Sub CargarConsulta()
        Dim i As Integer
        Dim j As Integer

        'cargamos el nodo
        dtOrdenTrabajo = sentOrdenTrabajo.DsRecorrerConsulta(condicion, EmpCodigo)
        Me.TDetalle.Nodes.Clear()

        'cargamos los nodos segun la cantidad del dataset 
        Try

            ' With no rows the loop does nothing; the Finally still runs and hides Panel1, leaving
            ' an empty tree.
            For i = 0 To dtOrdenTrabajo.Rows.Count - 1 '

                ' Example: NUMSUCURSAL 2, NUMCOMPROBANTE A and NUMERO 15 start the label as
                ' "Sucursal 2 - A/15 - Técnico ..." with the remaining fields appended in the same
                ' way.
                Dim nodeA As New TreeNode("Sucursal " & dtOrdenTrabajo.Rows(i).Item("NUMSUCURSAL") & " - " & dtOrdenTrabajo.Rows(i).Item("NUMCOMPROBANTE") & "/" & dtOrdenTrabajo.Rows(i).Item("NUMERO") & " - Técnico " & dtOrdenTrabajo.Rows(i).Item("DESTECNICO") & " - Cliente " & dtOrdenTrabajo.Rows(i).Item("DESCLIENTE") & " - Fecha " & dtOrdenTrabajo.Rows(i).Item("FECHAMOVIMIENTO") & " - Equipo " & dtOrdenTrabajo.Rows(i).Item("MARCA") & " " & dtOrdenTrabajo.Rows(i).Item("MODELO") & " - ESN " & dtOrdenTrabajo.Rows(i).Item("ESN"))
                ' Val turns the code into a Double and yields 0 for text with no leading digits;
                ' the same Val result, converted with CLng, keys the three detail queries below.
                nodeA.Tag = Val(dtOrdenTrabajo.Rows(i).Item("CODIGO"))
                nodeA.ForeColor = Color.Green
                TDetalle.Nodes.Add(nodeA)
                ' SelectedNode serves as the insertion cursor: every following Add goes under
                ' whichever node was selected last.
                TDetalle.SelectedNode = nodeA

                dtProblema.Rows.Clear()
                ' One detail query per table per order, so 20 orders cost 1 header query plus 60
                ' detail queries.
                dtProblema = sentOrdenTrabajo.DsRecorrerDetalle(CLng(Val(dtOrdenTrabajo.Rows(i).Item("CODIGO"))))

                Dim node1 As New TreeNode("- Problemas -")
                node1.ForeColor = Color.Blue
                TDetalle.SelectedNode.Nodes.Add(node1)
                TDetalle.SelectedNode = node1

                For j = 0 To dtProblema.Rows.Count - 1

                    Dim node As New TreeNode(dtProblema.Rows(j).Item("DESCRIPCION"))
                    node.ForeColor = Color.Blue

                    TDetalle.SelectedNode.Nodes.Add(node)
                Next

                dtSolucion.Rows.Clear()
                dtSolucion = sentOrdenTrabajo.DsRecorrerSolucion(CLng(Val(dtOrdenTrabajo.Rows(i).Item("CODIGO"))))

                Dim node2 As TreeNode
                ' Both branches use red; only the caption tells an order with no solution rows
                ' from one that has them.
                If dtSolucion.Rows.Count = 0 Then
                    node2 = New TreeNode("- Soluciones no cargadas -")
                    node2.ForeColor = Color.Red
                Else
                    node2 = New TreeNode("- Soluciones -")
                    node2.ForeColor = Color.Red
                End If
                TDetalle.SelectedNode.Nodes.Add(node2)
                TDetalle.SelectedNode = node2

                For j = 0 To dtSolucion.Rows.Count - 1
                    ' IVA and price are rounded to CANDECIMALESCANTIDAD places with Math.Round's
                    ' default midpoint-to-even rule; with 2 places, 10.125 shows as 10.12 and
                    ' 10.135 as 10.14.
                    Dim node3 As New TreeNode("Moneda " & dtSolucion.Rows(j).Item("MONEDA") & " - IVA " & Math.Round(dtSolucion.Rows(j).Item("PORCENTAJEIVA"), CInt(CANDECIMALESCANTIDAD)) & " - Precio " & Math.Round(dtSolucion.Rows(j).Item("PRECIO"), CInt(CANDECIMALESCANTIDAD)) & " - " & dtSolucion.Rows(j).Item("DESCRIPCION"))
                    node3.ForeColor = Color.Red
                    TDetalle.SelectedNode.Nodes.Add(node3)
                Next

                dtManoObra.Rows.Clear()
                dtManoObra = sentOrdenTrabajo.DsRecorrerManoObra(CLng(Val(dtOrdenTrabajo.Rows(i).Item("CODIGO"))))

                Dim node4 As TreeNode
                ' As with solutions, the caption alone marks an order with no labour rows; the
                ' colour is black either way.
                If dtManoObra.Rows.Count = 0 Then
                    node4 = New TreeNode("- Mano de obra no cargada -")
                    node4.ForeColor = Color.Black
                Else
                    node4 = New TreeNode("- Mano de Obra -")
                    node4.ForeColor = Color.Black
                End If

                TDetalle.SelectedNode.Nodes.Add(node4)
                TDetalle.SelectedNode = node4

                For j = 0 To dtManoObra.Rows.Count - 1
                    ' Hours and amount use the same rounding as the solution lines.
                    Dim node5 As New TreeNode("Técnico " & dtManoObra.Rows(j).Item("DESTECNICO") & " - Fecha " & dtManoObra.Rows(j).Item("FECHA") & " - Horas " & Math.Round(dtManoObra.Rows(j).Item("HORA"), CInt(CANDECIMALESCANTIDAD)) & " - Importe " & Math.Round(dtManoObra.Rows(j).Item("IMPORTE"), CInt(CANDECIMALESCANTIDAD)) & " - " & dtManoObra.Rows(j).Item("DESCRIPCION"))
                    node5.ForeColor = Color.Black
                    TDetalle.SelectedNode.Nodes.Add(node5)
                Next
            Next

        Catch ex As Exception
            ' Shows the full exception text; the nodes added before the failure stay in the tree.
            MsgBox(ex.ToString)
        Finally
            ' Runs on success and failure alike, so the Contraer box always decides the final
            ' collapsed or expanded state.
            If CheckBox1.Checked Then
                TDetalle.CollapseAll()
            Else
                TDetalle.ExpandAll()
            End If

            dtOrdenTrabajo.Dispose()
            dtProblema.Dispose()
            ' Hiding the panel fires Panel1_VisibleChanged, which brings back Consultar and
            ' Reporte and focuses Consultar.
            Panel1.Visible = False

        End Try


    End Sub

    ''' <summary>
    ''' Keystroke rules shared, with different targets, by all ten range boxes: a character absent
    ''' from StringCadena is zeroed and swallowed; Enter (13) moves focus to the next box without
    ''' being marked handled; "*" (42) opens Buscar_Tabla and is always swallowed. After the lookup
    ''' a nonzero Campo_clave_tablas is taken as a chosen row, and Tag, Text and the description
    ''' label are filled from the Campo_*_tablas values.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        ' InStr returns 0 when the character is not found, so Enter and "*" only take effect if
        ' StringCadena contains them.
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox2.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            ' A zero key leaves the box and its label exactly as they were.
            If Campo_clave_tablas <> 0 Then
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = Campo_numero_tablas
                Label2.Text = Campo_descripcion_tablas
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same rules as TextBox1 for the upper branch bound; Enter moves to TextBox3 and a chosen row
    ''' fills Label4.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox3.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox2.Tag = Campo_clave_tablas
                TextBox2.Text = Campo_numero_tablas
                Label4.Text = Campo_descripcion_tablas
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Voucher-type lower bound: the lookup runs on TIPOCOMPROBANTE and a chosen row fills Label6.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox4.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("TIPOCOMPROBANTE", "DESCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "Buscar Tipo de Comprobante", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox3.Tag = Campo_clave_tablas
                TextBox3.Text = Campo_numero_tablas
                Label6.Text = Campo_descripcion_tablas
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Voucher-type upper bound; a chosen row fills Label8 and Enter moves to TextBox5.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox5.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("TIPOCOMPROBANTE", "DESCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "Buscar Tipo de Comprobante", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox4.Tag = Campo_clave_tablas
                TextBox4.Text = Campo_numero_tablas
                Label8.Text = Campo_descripcion_tablas
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Order-number lower bound: the lookup runs over OTCABECERA joined to voucher type, branch,
    ''' client and technician. No label is filled; Text is the NUMOT read back for the chosen CODOT
    ''' through funcion.Descripcion_Tabla rather than Campo_numero_tablas.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox6.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("OTCABECERA OT INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO", "CAST(OT.NUMOT AS VARCHAR)+' / '+TC.NUMTIPOCOMPRO +' ESN = ' + ISNULL(OT.ESN, '')", "CODOT", "CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103)", "Buscar Orden de Trabajo", "OT.CODEMPRESA = ", "", "", "NUMSUCURSAL", "Sucursal", "RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)", "Cliente", "T.DESTECNICO", "Técnico", "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox5.Tag = Campo_clave_tablas
                TextBox5.Text = funcion.Descripcion_Tabla("NUMOT", "OTCABECERA", "CODOT", Campo_clave_tablas, EmpCodigo)
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Order-number upper bound, identical to TextBox5 apart from the target box and next focus.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox7.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("OTCABECERA OT INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO", "CAST(OT.NUMOT AS VARCHAR)+' / '+TC.NUMTIPOCOMPRO +' ESN = ' + ISNULL(OT.ESN, '')", "CODOT", "CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103)", "Buscar Orden de Trabajo", "OT.CODEMPRESA = ", "", "", "NUMSUCURSAL", "Sucursal", "RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)", "Cliente", "T.DESTECNICO", "Técnico", "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox6.Tag = Campo_clave_tablas
                TextBox6.Text = funcion.Descripcion_Tabla("NUMOT", "OTCABECERA", "CODOT", Campo_clave_tablas, EmpCodigo)
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Client lower bound; the label gets surname and name, trimmed and joined by a space, through
    ''' a second lookup by the chosen CODCLIENTE.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox8.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("CLIENTES", "APELLIDO", "CODCLIENTE", "NUMCLIENTE", "Buscar Clientes", "", "", "", "NOMBRE", "Nombre", "NUMCEDULA", "DNI", "RUC", "RUC", "FECHAINGRESO", "Fecha de Ingreso", "")
            If Campo_clave_tablas <> 0 Then
                TextBox7.Tag = Campo_clave_tablas
                TextBox7.Text = Campo_numero_tablas
                Label12.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO)+' '+RTRIM(NOMBRE)", "CLIENTES", "CODCLIENTE", Campo_clave_tablas, EmpCodigo)
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Client upper bound, same as TextBox7 but filling Label14.
    ''' </summary>
    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox9.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("CLIENTES", "APELLIDO", "CODCLIENTE", "NUMCLIENTE", "Buscar Clientes", "", "", "", "NOMBRE", "Nombre", "NUMCEDULA", "DNI", "RUC", "RUC", "FECHAINGRESO", "Fecha de Ingreso", "")
            If Campo_clave_tablas <> 0 Then
                TextBox8.Tag = Campo_clave_tablas
                TextBox8.Text = Campo_numero_tablas
                Label14.Text = funcion.Descripcion_Tabla("RTRIM(APELLIDO)+' '+RTRIM(NOMBRE)", "CLIENTES", "CODCLIENTE", Campo_clave_tablas, EmpCodigo)
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Technician lower bound, looked up in OTTECNICO; a chosen row fills Label16.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            TextBox10.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("OTTECNICO", "DESTECNICO", "CODTECNICO", "NUMTECNICO", "Buscar Técnico", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox9.Tag = Campo_clave_tablas
                TextBox9.Text = Campo_numero_tablas
                Label16.Text = Campo_descripcion_tablas
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Technician upper bound; Enter moves on to the first date.
    ''' </summary>
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then
            Fecha1.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("OTTECNICO", "DESTECNICO", "CODTECNICO", "NUMTECNICO", "Buscar Técnico", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox10.Tag = Campo_clave_tablas
                TextBox10.Text = Campo_numero_tablas
                Label18.Text = Campo_descripcion_tablas
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The date fields have no StringCadena filter: Enter moves focus on and "*" fills in today's
    ''' short date.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            Fecha2.Focus()
        End If
        If tecla = 42 Then
            Fecha1.Text = Now.ToShortDateString
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            cmdMostrar.Focus()
        End If
        If tecla = 42 Then
            Fecha2.Text = Now.ToShortDateString
        End If
    End Sub
    ''' <summary>
    ''' Up and Down walk a ring of TextBox1 to TextBox10, Fecha1 and Fecha2: Up from TextBox1 goes
    ''' to Fecha2 and Down from Fecha2 goes to TextBox1. Handled stops the control's own arrow
    ''' handling.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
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
                TextBox3.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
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
                TextBox3.Focus()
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
                TextBox6.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox7.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox8.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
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
                TextBox10.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Down leaves the text boxes for the first date.
    ''' </summary>
    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha2.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Down wraps around to TextBox1, closing the ring.
    ''' </summary>
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Passes the box, its label and the table's number and description columns to
    ''' funcion.descripcion_rango, and shows whatever string it returns through Mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.descripcion_rango(TextBox1, Me.Label2, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(funcion.descripcion_rango(TextBox2, Me.Label4, "NUMSUCURSAL", "SUCURSAL", "DESSUCURSAL", EmpCodigo))
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.descripcion_rango(TextBox3, Me.Label6, "NUMTIPOCOMPRO", "TIPOCOMPROBANTE", "DESCOMPROBANTE", EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Me.Label8, "NUMTIPOCOMPRO", "TIPOCOMPROBANTE", "DESCOMPROBANTE", EmpCodigo))
    End Sub
    ''' <summary>
    ''' The order-number range has no visible description label, so a throwaway Label receives the
    ''' routine's output; NUMOT is passed as both the number and the description column.
    ''' </summary>
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Dim unLabel As New Label
        Mensaje(funcion.descripcion_rango(TextBox5, unLabel, "NUMOT", "OTCABECERA", "NUMOT", EmpCodigo))
    End Sub
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Dim unLabel As New Label
        Mensaje(funcion.descripcion_rango(TextBox6, unLabel, "NUMOT", "OTCABECERA", "NUMOT", EmpCodigo))
    End Sub
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        Mensaje(funcion.descripcion_rango(TextBox7, Me.Label12, "NUMCLIENTE", "CLIENTES", "RTRIM(APELLIDO)+' '+RTRIM(NOMBRE)", EmpCodigo))
    End Sub
    Private Sub TextBox8_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.Validated
        Mensaje(funcion.descripcion_rango(TextBox8, Me.Label14, "NUMCLIENTE", "CLIENTES", "RTRIM(APELLIDO)+' '+RTRIM(NOMBRE)", EmpCodigo))
    End Sub
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Mensaje(funcion.descripcion_rango(TextBox9, Me.Label16, "NUMTECNICO", "OTTECNICO", "DESTECNICO", EmpCodigo))
    End Sub
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Mensaje(funcion.descripcion_rango(TextBox10, Me.Label18, "NUMTECNICO", "OTTECNICO", "DESTECNICO", EmpCodigo))
    End Sub
    ''' <summary>
    ''' The date control exposes its own Mensaje text, which is shown the same way as the lookup
    ''' messages.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
    End Sub
    ''' <summary>
    ''' Builds the report from condicion as last built by Mostrar, not from the fields as they are
    ''' now. After Limpiar, condicion is empty until Mostrar is pressed again. The labels and the
    ''' order numbers are passed only as captions.
    ''' </summary>
    Private Sub infConsultaOrdenTrabajo()
        ' auxTitulo is not assigned below, so it goes to the report as 0.
        Dim auxTitulo As Byte
        Dim auxtipo As Byte
        Dim auxTotales As Byte

        ' Movimiento gives 0 and Proceso gives 1, the same choice that makes ArmarCondicion filter
        ' FECHAMOVIMIENTO or FECHAPROCESO.
        If Me.RadioButton1.Checked Then auxtipo = 0 Else auxtipo = 1  'tipo
        ' FlatCheckBox1, captioned for the title on every page, is what sets auxTotales.
        If Me.FlatCheckBox1.Checked Then auxTotales = 1 Else auxTotales = 0

        ' Each click creates a new viewer and a new report instance, so several report windows can
        ' be open at once.
        Ver = New VerInformes
        reporte = New Reportes.infOrdenTrabajoCliente
        ' The descriptions from the labels go to the report, not the range numbers, except for the
        ' order bounds, which are passed as typed; dates go as their FechaCadena strings.
        reporte.SetDataSource(informe.infOrdenTrabajoConsulta(Label2.Text, Label4.Text, Label6.Text, Label8.Text, TextBox5.Text, TextBox6.Text, Label12.Text, Label14.Text, Label16.Text, Label18.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, auxtipo, auxTitulo, condicion, auxTotales))
        ' The group tree is hidden, and the viewer opens maximised with Show, so the consulta form
        ' stays usable alongside it.
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' Checks each range where both ends are filled, in form order, and on the first reversed pair
    ''' shows a message, focuses the upper bound and returns False. A range with one or both ends
    ''' empty always passes. Order numbers are compared numerically through Val; branch, voucher,
    ''' client and technician are compared as strings, matching the quoted comparisons
    ''' ArmarCondicion writes into SQL.
    ''' </summary>
    Public Function Validaciones() As Boolean

        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            If TextBox2.Text < TextBox1.Text Then Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....") : TextBox2.Focus() : Return False
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            If TextBox4.Text < TextBox3.Text Then Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....") : TextBox4.Focus() : Return False
        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            If Val(TextBox6.Text) < Val(TextBox5.Text) Then Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....") : TextBox6.Focus() : Return False
        End If

        If TextBox7.Text.Length <> 0 And TextBox8.Text.Length <> 0 Then
            If TextBox8.Text < TextBox7.Text Then Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....") : TextBox8.Focus() : Return False
        End If

        If TextBox9.Text.Length <> 0 And TextBox10.Text.Length <> 0 Then
            If TextBox10.Text < TextBox9.Text Then Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....") : TextBox10.Focus() : Return False
        End If

        ' An empty FechaCadena means the bound is unset and the date check is skipped.
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then Mensaje("La fecha desde debe ser Menor") : Fecha2.Focus() : Return False
        End If


        Return True

    End Function

    ''' <summary>
    ''' Doubles every single quote so the value fits inside a quoted SQL literal; for example D'A
    ''' becomes D''A.
    ''' </summary>
    Private Function Comillas(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Rebuilds condicion from scratch. For each range: both ends give a &gt;= and a &lt;= clause,
    ''' only the lower end gives &gt;=, only the upper end gives &lt;=, and neither gives nothing.
    ''' Every clause starts with "AND", so the result only reads correctly appended after an
    ''' existing condition. Example: branch 1 to 3 and only an upper order number 20 give "AND
    ''' S.NUMSUCURSAL &gt;= '1' AND S.NUMSUCURSAL &lt;= '3' AND OT.NUMOT &lt;= 20 ".
    ''' </summary>
    Private Sub ArmarCondicion()

        condicion = ""
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND S.NUMSUCURSAL >= '" & Comillas(TextBox1.Text) & "' AND S.NUMSUCURSAL <= '" & Comillas(TextBox2.Text) & "' "
        End If
        If TextBox1.Text.Length <> 0 And TextBox2.Text.Length = 0 Then
            condicion = condicion & "AND S.NUMSUCURSAL >= '" & Comillas(TextBox1.Text) & "'"
        End If
        If TextBox1.Text.Length = 0 And TextBox2.Text.Length <> 0 Then
            condicion = condicion & "AND S.NUMSUCURSAL <= '" & Comillas(TextBox2.Text) & "' "
        End If

        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND TC.NUMTIPOCOMPRO >= '" & Comillas(TextBox3.Text) & "' AND TC.NUMTIPOCOMPRO <= '" & Comillas(TextBox4.Text) & "' "
        End If
        If TextBox3.Text.Length <> 0 And TextBox4.Text.Length = 0 Then
            condicion = condicion & "AND TC.NUMTIPOCOMPRO >= '" & Comillas(TextBox3.Text) & "'"
        End If
        If TextBox3.Text.Length = 0 And TextBox4.Text.Length <> 0 Then
            condicion = condicion & "AND TC.NUMTIPOCOMPRO <= '" & Comillas(TextBox4.Text) & "' "
        End If

        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length <> 0 Then
            ' Order numbers go in unquoted through Val, so "12abc" becomes 12 and text with no
            ' leading digits becomes 0.
            condicion = condicion & "AND OT.NUMOT >= " & Val(TextBox5.Text) & " AND OT.NUMOT <= " & Val(TextBox6.Text) & " "
        End If
        If TextBox5.Text.Length <> 0 And TextBox6.Text.Length = 0 Then
            condicion = condicion & "AND OT.NUMOT >= " & Val(TextBox5.Text) & ""
        End If
        If TextBox5.Text.Length = 0 And TextBox6.Text.Length <> 0 Then
            condicion = condicion & "AND OT.NUMOT <= " & Val(TextBox6.Text) & " "
        End If

        If TextBox7.Text.Length <> 0 And TextBox8.Text.Length <> 0 Then
            condicion = condicion & "AND CL.NUMCLIENTE >= '" & Comillas(TextBox7.Text) & "' AND CL.NUMCLIENTE <= '" & Comillas(TextBox8.Text) & "' "
        End If
        If TextBox7.Text.Length <> 0 And TextBox8.Text.Length = 0 Then
            condicion = condicion & "AND CL.NUMCLIENTE >= '" & Comillas(TextBox7.Text) & "'"
        End If
        If TextBox7.Text.Length = 0 And TextBox8.Text.Length <> 0 Then
            condicion = condicion & "AND CL.NUMCLIENTE <= '" & Comillas(TextBox8.Text) & "' "
        End If


        If TextBox9.Text.Length <> 0 And TextBox10.Text.Length <> 0 Then
            condicion = condicion & "AND T.NUMTECNICO >= '" & Comillas(TextBox9.Text) & "' AND T.NUMTECNICO <= '" & Comillas(TextBox10.Text) & "' "
        End If
        If TextBox9.Text.Length <> 0 And TextBox10.Text.Length = 0 Then
            condicion = condicion & "AND T.NUMTECNICO >= '" & Comillas(TextBox9.Text) & "'"
        End If
        If TextBox9.Text.Length = 0 And TextBox10.Text.Length <> 0 Then
            condicion = condicion & "AND T.NUMTECNICO <= '" & Comillas(TextBox10.Text) & "' "
        End If

        Dim auxcampo As String
        ' The radio buttons pick which date column the date range filters on.
        If Me.RadioButton1.Checked Then auxcampo = "OT.FECHAMOVIMIENTO" Else auxcampo = "OT.FECHAPROCESO"

        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            ' The date strings are converted by the database's CAST to DATETIME, so FechaCadena
            ' must be in a format the server reads as a date.
            condicion = condicion & "AND " & auxcampo & " >= CAST('" & Comillas(Fecha1.FechaCadena) & "' AS DATETIME) AND " & auxcampo & " <= CAST('" & Comillas(Fecha2.FechaCadena) & "' AS DATETIME) "
        End If
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena = "" Then
            condicion = condicion & "AND " & auxcampo & " >= CAST('" & Comillas(Fecha1.FechaCadena) & "' AS DATETIME) "
        End If
        If Fecha1.FechaCadena = "" And Fecha2.FechaCadena <> "" Then
            condicion = condicion & "AND " & auxcampo & " <= CAST('" & Comillas(Fecha2.FechaCadena) & "' AS DATETIME) "
        End If

    End Sub

    ''' <summary>
    ''' Runs only when Visible actually changes. Showing the panel clears the tree, hides Consultar
    ''' and Reporte and focuses TextBox1; hiding it brings both buttons back and focuses Consultar.
    ''' </summary>
    Private Sub Panel1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.VisibleChanged
        If Panel1.Visible Then
            Me.TDetalle.Nodes.Clear()
            Me.cmdConsultar.Visible = False
            Me.cmdReporte.Visible = False
            TextBox1.Focus()
        Else
            Me.cmdConsultar.Visible = True
            Me.cmdReporte.Visible = True
            Me.cmdConsultar.Focus()
        End If

    End Sub
End Class

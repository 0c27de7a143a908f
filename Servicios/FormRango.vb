''' <summary>
''' The range screen of a report of the Informes menu, kept as OrdenTrabajoConsulta keeps its report:
''' a desde/hasta pair for each range ('*' opens the search list of its table, leaving the box
''' shows the description), date pairs and choice lists. cmdMostrar refuses a reversed range, builds
''' condicion (an "AND ..." clause for each bound given) and shows the report with its data in
''' VerInformes. A named screen is a subclass that adds its ranges and choices and gives the report
''' class and its data (Datos).
''' </summary>
Public MustInherit Class FormRango
    Inherits Form

    Friend WithEvents cmdMostrar, cmdLimpiar As Button

    ''' <summary>
    ''' A range over Columna: Tabla with its number, description and key columns gives the search
    ''' list and the description of each bound; Numerico ranges compare through Val; a date pair takes
    ''' Columna2 while the choice Opcion stands on its second item; an Unico range has no Hasta and
    ''' no clause (the subclass reads it).
    ''' </summary>
    Protected Class Rango
        Public Titulo, Columna, Columna2, Tabla, CampoNumero, CampoDescripcion, CampoClave As String
        Public Numerico, EsFecha, Unico As Boolean
        Public Opcion As Integer = -1
        Public Desde, Hasta As TextBox
        Public EtiquetaDesde, EtiquetaHasta As Label
    End Class

    Protected Rangos As New List(Of Rango)
    Protected Opciones As New List(Of ComboBox)
    ''' <summary>
    ''' Built by ArmarCondicion when Mostrar is pressed; the data method appends it to its WHERE.
    ''' </summary>
    Protected condicion As String = ""
    Private tipoReporte As Type
    Private alto As Integer = 16

    Protected Sub New(ByVal titulo As String, ByVal tipoReporte As Type)
        Me.tipoReporte = tipoReporte
        Name = Me.GetType().Name
        Text = titulo
        KeyPreview = True
        cmdMostrar = New Button With {.Name = "cmdMostrar", .Text = "&Mostrar", .Size = New Size(96, 23), .Location = New Point(520, 16)}
        cmdLimpiar = New Button With {.Name = "cmdLimpiar", .Text = "&Limpiar", .Size = New Size(96, 23), .Location = New Point(520, 40)}
        Controls.AddRange({cmdMostrar, cmdLimpiar})
    End Sub

    ''' <summary>
    ''' The report's data for the current ranges, captions and choices (condicion is already built).
    ''' </summary>
    Protected MustOverride Function Datos() As DataSet

#Region " Ranges and choices the subclasses add "
    Protected Sub Agregar(ByVal titulo As String, ByVal columna As String, Optional ByVal tabla As String = "", Optional ByVal campoNumero As String = "",
                          Optional ByVal campoDescripcion As String = "", Optional ByVal campoClave As String = "",
                          Optional ByVal numerico As Boolean = False, Optional ByVal unico As Boolean = False)
        Dim r As New Rango With {.Titulo = titulo, .Columna = columna, .Tabla = tabla, .CampoNumero = campoNumero,
                                 .CampoDescripcion = campoDescripcion, .CampoClave = campoClave, .Numerico = numerico, .Unico = unico}
        Rangos.Add(r)
        r.Desde = Caja(r, If(unico, titulo, "Desde " & titulo), r.EtiquetaDesde)
        If Not unico Then r.Hasta = Caja(r, "Hasta " & titulo, r.EtiquetaHasta)
    End Sub

    ''' <summary>
    ''' A date pair over columna; with opcion, the choice of that index picks columna2 on its second item.
    ''' </summary>
    Protected Sub AgregarFecha(ByVal titulo As String, ByVal columna As String, Optional ByVal opcion As Integer = -1, Optional ByVal columna2 As String = "")
        Dim r As New Rango With {.Titulo = titulo, .Columna = columna, .Columna2 = columna2, .Opcion = opcion, .EsFecha = True, .Tabla = ""}
        Rangos.Add(r)
        r.Desde = Caja(r, "Desde " & titulo, r.EtiquetaDesde)
        r.Hasta = Caja(r, "Hasta " & titulo, r.EtiquetaHasta)
    End Sub

    ''' <summary>
    ''' A choice list; its value (Opcion) is the index of the item chosen, the first at start.
    ''' </summary>
    Protected Sub AgregarOpcion(ByVal titulo As String, ByVal ParamArray items() As String)
        Dim lista As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(150, alto), .Size = New Size(180, 21)}
        lista.Items.AddRange(items)
        Controls.Add(New Label With {.Text = titulo, .Location = New Point(12, alto + 3), .Size = New Size(136, 17)})
        Controls.Add(lista)
        Opciones.Add(lista)
        alto += 24
    End Sub

    Protected Sub Sucursal(ByVal columna As String)
        Agregar("Sucursal", columna, "SUCURSAL", "NUMSUCURSAL", "DESSUCURSAL", "CODSUCURSAL")
    End Sub
    Protected Sub Comprobante(ByVal columna As String)
        Agregar("Comprobante", columna, "TIPOCOMPROBANTE", "NUMTIPOCOMPRO", "DESCOMPROBANTE", "CODCOMPROBANTE")
    End Sub
    Protected Sub OrdenTrabajo(ByVal columna As String)
        Agregar("Número", columna, "OTCABECERA", "NUMOT", "CONVERT(VARCHAR(10), FECHAMOVIMIENTO, 103)", "CODOT", True)
    End Sub
    Protected Sub Cliente(ByVal columna As String)
        Agregar("Cliente", columna, "CLIENTES", "NUMCLIENTE", "RTRIM(APELLIDO)+' '+RTRIM(NOMBRE)", "CODCLIENTE")
    End Sub
    Protected Sub Tecnico(ByVal columna As String)
        Agregar("Técnico", columna, "OTTECNICO", "NUMTECNICO", "DESTECNICO", "CODTECNICO")
    End Sub
    Protected Sub Producto(ByVal columna As String)
        Agregar("Producto", columna, "PRODUCTOS", "CODIGOBARRA", "DESPRODUCTO", "CODPRODUCTO")
    End Sub
    Protected Sub AgregarTitulo()
        AgregarOpcion("Título en Todas las Páginas", "No", "Sí")
    End Sub

    ''' <summary>
    ''' A caption, its box (a Fecha for dates) and the label of the description, on a new line.
    ''' </summary>
    Private Function Caja(ByVal r As Rango, ByVal titulo As String, ByRef etiqueta As Label) As TextBox
        Dim texto As TextBox = If(r.EsFecha, New Fecha.Fecha, New TextBox)
        Dim descripcion As New Label With {.Location = New Point(265, alto + 3), .Size = New Size(245, 17)}
        texto.Location = New Point(150, alto) : texto.Size = New Size(110, 20)
        Controls.Add(New Label With {.Text = titulo, .Location = New Point(12, alto + 3), .Size = New Size(136, 17)})
        Controls.AddRange({texto, descripcion})
        alto += 24
        AddHandler texto.KeyPress, Sub(s, e) Tecla(r, texto, descripcion, e)
        AddHandler texto.Validated, Sub(s, e)
                                        If r.EsFecha Then
                                            Mensaje(CType(texto, Fecha.Fecha).Mensaje)
                                        ElseIf r.Tabla <> "" Then
                                            Mensaje(funcion.descripcion_rango(texto, descripcion, r.CampoNumero, r.Tabla, r.CampoDescripcion, EmpCodigo))
                                        End If
                                    End Sub
        etiqueta = descripcion
        Return texto
    End Function

    ''' <summary>
    ''' Enter goes to the next field; '*' opens the search list of the range's table and is not typed.
    ''' </summary>
    Private Sub Tecla(ByVal r As Rango, ByVal texto As TextBox, ByVal descripcion As Label, ByVal e As KeyPressEventArgs)
        If e.KeyChar = ChrW(13) Then
            SelectNextControl(texto, True, True, True, True)
            e.Handled = True
        ElseIf e.KeyChar = "*"c AndAlso r.Tabla <> "" Then
            Buscar_Tabla(r.Tabla, r.CampoDescripcion, r.CampoClave, r.CampoNumero, "Buscar " & r.Titulo, "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                texto.Tag = Campo_clave_tablas
                texto.Text = Campo_numero_tablas
                descripcion.Text = Campo_descripcion_tablas
            End If
            e.Handled = True
        End If
    End Sub
#End Region

#Region " What the subclasses read "
    ''' <summary>
    ''' The choice of index i: the index of its item.
    ''' </summary>
    Protected Function Opcion(ByVal i As Integer) As Byte
        Return CByte(Opciones(i).SelectedIndex)
    End Function

    ''' <summary>
    ''' The captions of the ranges in order (desde, hasta of each) as OrdenTrabajoConsulta passes
    ''' them: the description of a code, the number of a numeric range, the date as dd/mm/yyyy.
    ''' </summary>
    Protected Function Leyendas() As String()
        Dim lista As New List(Of String)
        For Each r As Rango In Rangos
            lista.Add(Leyenda(r, r.Desde, r.EtiquetaDesde))
            If Not r.Unico Then lista.Add(Leyenda(r, r.Hasta, r.EtiquetaHasta))
        Next
        Return lista.ToArray()
    End Function

    Private Function Leyenda(ByVal r As Rango, ByVal texto As TextBox, ByVal etiqueta As Label) As String
        If r.EsFecha Then Return CType(texto, Fecha.Fecha).FechaCadena
        If r.Tabla <> "" AndAlso Not r.Numerico Then Return etiqueta.Text
        Return texto.Text.Trim
    End Function
#End Region

    Private Sub _Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ClientSize = New Size(630, Math.Max(alto + 12, 80))
        Call AsignarEventos(Me)
        Call Limpiar()
    End Sub

    Private Sub _KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = ChrW(27) Then Close()
    End Sub

    ''' <summary>
    ''' The default criteria, as OrdenTrabajoConsulta's: the current branch in both branch bounds,
    ''' today in both dates, the first item of each choice, the rest empty.
    ''' </summary>
    Protected Overridable Sub Limpiar()
        condicion = ""
        For Each r As Rango In Rangos
            LimpiarCaja(r, r.Desde, r.EtiquetaDesde)
            If Not r.Unico Then LimpiarCaja(r, r.Hasta, r.EtiquetaHasta)
        Next
        For Each lista As ComboBox In Opciones
            lista.SelectedIndex = 0
        Next
    End Sub

    Private Sub LimpiarCaja(ByVal r As Rango, ByVal texto As TextBox, ByVal etiqueta As Label)
        texto.Tag = Nothing : etiqueta.Text = ""
        texto.Text = If(r.EsFecha, Today.ToString("dd/MM/yyyy"), "")
        If r.Tabla = "SUCURSAL" Then
            texto.Tag = SucCodigo
            texto.Text = funcion.Descripcion_Tabla("NUMSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
            etiqueta.Text = funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        End If
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdLimpiar.Click
        Call Limpiar()
    End Sub

    ''' <summary>
    ''' The ranges are checked before condicion is built, so a reversed range never reaches the query.
    ''' </summary>
    Private Sub cmdMostrar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdMostrar.Click
        If Not Validaciones() Then Exit Sub
        condicion = ArmarCondicion()
        Ver = New VerInformes
        reporte = CType(Activator.CreateInstance(tipoReporte), CrystalDecisions.CrystalReports.Engine.ReportClass)
        reporte.SetDataSource(Datos())
        Ver.MyCrystalReportViewer1.DisplayGroupTree = False
        Ver.MyCrystalReportViewer1.ReportSource = reporte
        Ver.WindowState = FormWindowState.Maximized
        Ver.Show()
    End Sub

    ''' <summary>
    ''' A range is checked when both bounds are filled: codes as text, as ArmarCondicion quotes them,
    ''' numbers through Val, dates as dates.
    ''' </summary>
    Protected Function Validaciones() As Boolean
        For Each r As Rango In Rangos
            If r.Unico OrElse r.Desde.Text.Trim = "" OrElse r.Hasta.Text.Trim = "" Then Continue For
            If r.EsFecha Then
                Dim desde As Fecha.Fecha = CType(r.Desde, Fecha.Fecha), hasta As Fecha.Fecha = CType(r.Hasta, Fecha.Fecha)
                If desde.FechaCadena <> "" AndAlso hasta.FechaCadena <> "" AndAlso hasta.FechaDate < desde.FechaDate Then
                    Mensaje("La fecha desde debe ser Menor") : hasta.Focus() : Return False
                End If
            ElseIf If(r.Numerico, Val(r.Hasta.Text) < Val(r.Desde.Text), r.Hasta.Text.Trim < r.Desde.Text.Trim) Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique....") : r.Hasta.Focus() : Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' One "AND ..." clause for each bound given: codes quoted, numbers through Val, dates compared
    ''' by day (the column's time of day, as GETDATE leaves it, does not count).
    ''' </summary>
    Protected Overridable Function ArmarCondicion() As String
        Dim texto As String = ""
        For Each r As Rango In Rangos
            If r.Unico Then Continue For
            Dim columna As String = If(r.Opcion >= 0 AndAlso Opcion(r.Opcion) = 1, r.Columna2, r.Columna)
            texto &= Cota(r, columna, r.Desde, ">=") & Cota(r, columna, r.Hasta, "<=")
        Next
        Return texto
    End Function

    Private Function Cota(ByVal r As Rango, ByVal columna As String, ByVal texto As TextBox, ByVal operador As String) As String
        If r.EsFecha Then
            Dim valor As String = CType(texto, Fecha.Fecha).FechaCadena
            If valor = "" Then Return ""
            Return "AND CAST(CONVERT(VARCHAR(10), " & columna & ", 103) AS DATETIME) " & operador & " CAST('" & valor & "' AS DATETIME) "
        End If
        If texto.Text.Trim = "" Then Return ""
        If r.Numerico Then Return "AND " & columna & " " & operador & " " & Val(texto.Text) & " "
        Return "AND " & columna & " " & operador & " '" & Replace(texto.Text.Trim, "'", "''") & "' "
    End Function
End Class

''' <summary>
''' Servicios › Módulos (VerificarModulos) and the plain queries of the screens that have no data part
''' of their own (Presupuesto, ConsultaESN).
''' </summary>
Public Module Modulos

    ''' <summary>
    ''' The module names that the menus check (ModuloCodigo of MDIServicios), "Cambiar Tecnico" included.
    ''' </summary>
    Public ReadOnly ModulosDelMenu() As String = {
        "Madre", "Empresa", "EMPRESA", "Producto", "País", "Departamento", "Cliente", "Ciudad", "Sucursal", "Zona",
        "Tipo de Comprobante", "Técnico - Recepción", "Rango de Monedas y Cotizaciones", "Orden de Trabajo", "Cambiar Tecnico",
        "Rango de Comprobante", "Orden de Trabajo por Fecha", "Orden de Trabajo-Equipos en Taller", "Autorizar Orden de Trabajo",
        "Cerrar Orden de Trabajo", "Orden de Trabajo Cerrada por Fecha", "Orden de Trabajo Autorizada por Fecha",
        "Solución de Orden de Trabajo", "Soluciones de Orden de Trabajo", "Mano de Obra por Técnico",
        "Mano de Obra de Orden de Trabajo", "Moneda", "Cotización de Monedas", "Consultar Orden de Trabajo",
        "Pedido de Materiales", "Control de Carga de Pedido de Materiales", "Movimiento de Productos por Pedido",
        "Devolucion de Materiales", "ControlCargaDevolucionMateriales", "Movimiento de Productos por Devolucion", "Presupuesto",
        "Control de Carga de Presupuestos", "Movimiento de Productos en Presupuesto", "Consultar ESN", "Recepcion de Mercaderias",
        "Resumen de OT", "Orden de Testeo", "Testeo", "Motivo Falla"}

    ''' <summary>
    ''' Makes sure that every module the menus check exists in MODULOS for this system: the missing
    ''' ones are inserted under the next free code, and the result is shown through Mensaje.
    ''' </summary>
    Public Sub VerificarModulos()
        Dim agregados As New List(Of String)
        Try
            For Each modulo As String In ModulosDelMenu
                If LeerTabla("SELECT CODMODULO FROM MODULOS WHERE DESMODULO = @P0 AND NUMSISTEMA = @P1", modulo, NumSistemas).Rows.Count = 0 Then
                    LeerTabla("INSERT INTO MODULOS(CODMODULO, NUMSISTEMA, DESMODULO) SELECT ISNULL(MAX(CODMODULO), 0) + 1, @P1, @P0 FROM MODULOS", modulo, NumSistemas)
                    agregados.Add(modulo)
                End If
            Next
        Catch ex As Exception
            Mensaje("No se pudieron verificar los módulos: " & ex.Message)
            Exit Sub
        End Try
        If agregados.Count = 0 Then
            Mensaje("Los módulos del sistema están completos")
        Else
            Mensaje("Módulos agregados: " & String.Join(", ", agregados))
        End If
    End Sub

    ''' <summary>
    ''' Runs sql with the values as @P0, @P1, ... and gives back the rows it reads.
    ''' </summary>
    Public Function LeerTabla(ByVal sql As String, ByVal ParamArray valores() As Object) As DataTable
        Dim ds As DataSet = funcion.Consultar(sql, valores)
        Return If(ds.Tables.Count = 0, New DataTable, ds.Tables(0))
    End Function
End Module

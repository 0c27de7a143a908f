' The range screens of the Informes menu (FormRango): each gives its ranges over the columns of its
' TalnoTec.Informes method, its choices, and the call that fills its Reportes class.

''' <summary>
''' Work orders by date with their problems; RangoOrdenTrabajoCliente takes the same ranges.
''' </summary>
Public Class RangoOrdenTrabajoFecha
    Inherits FormRango

    Public Sub New()
        ' Chains to the protected constructor, which builds the ranges shared with
        ' RangoOrdenTrabajoCliente.
        Me.New("Orden de Trabajo por Fecha", GetType(Reportes.infOrdenTrabajoFecha))
    End Sub

    ''' <summary>
    ''' The ranges in order are Sucursal, Comprobante, OrdenTrabajo, Recepción, Cliente, Tecnico and
    ''' Fecha. Datos reads the legends by position, so adding or reordering a range here shifts
    ''' every index there, in this class and in RangoOrdenTrabajoCliente.
    ''' </summary>
    Protected Sub New(ByVal titulo As String, ByVal reporte As Type)
        MyBase.New(titulo, reporte)
        Sucursal("SUC.NUMSUCURSAL") : Comprobante("TCO.NUMTIPOCOMPRO") : OrdenTrabajo("OTC.NUMOT")
        Agregar("Recepción", "R.NUMRECEPCION", "OTRECEPCION", "NUMRECEPCION", "CONVERT(VARCHAR(10), FECHARECEPCION, 103)", "CODRECEPCION", True)
        Cliente("CLI.NUMCLIENTE") : Tecnico("OTE.NUMTECNICO")
        ' The 0 matches the index of the Fecha choice added next, and its two entries name the two
        ' columns FECHAMOVIMIENTO and FECHAPROCESO.
        AgregarFecha("Fecha", "OTC.FECHAMOVIMIENTO", 0, "OTC.FECHAPROCESO")
        AgregarOpcion("Fecha", "Movimiento", "Proceso")
        AgregarOpcion("Detalle", "No", "Sí")
        ' This is added after the two choices, so it is read as Opcion(2) in Datos.
        AgregarTitulo()
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        ' Seven ranges give c(0) to c(13), two per range in the order added. Opcion(0) is the
        ' Fecha choice, Opcion(1) Detalle and Opcion(2) the one after AgregarTitulo.
        Return informe.infOrdenTrabajoFecha(c(0), c(1), c(2), c(3), c(4), c(5), c(6), c(7), c(8), c(9), c(10), c(11), c(12), c(13), Opcion(0), Opcion(1), condicion, Opcion(2))
    End Function
End Class

''' <summary>
''' Only the title, the report class and the Informes method differ from RangoOrdenTrabajoFecha; the
''' ranges and choices come from its constructor.
''' </summary>
Public Class RangoOrdenTrabajoCliente
    Inherits RangoOrdenTrabajoFecha

    Public Sub New()
        MyBase.New("Orden de Trabajo por Cliente", GetType(Reportes.infOrdenTrabajoCliente))
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        ' Same positions as RangoOrdenTrabajoFecha.Datos, so both must change together if the
        ' shared constructor changes.
        Return informe.infOrdenTrabajoCliente(c(0), c(1), c(2), c(3), c(4), c(5), c(6), c(7), c(8), c(9), c(10), c(11), c(12), c(13), Opcion(0), Opcion(1), condicion, Opcion(2))
    End Function
End Class

''' <summary>
''' The orders by their state in the workshop; the state goes into condicion by the order's dates.
''' </summary>
Public Class RangoOrdenTrabajoEquiposTaller
    Inherits FormRango

    Public Sub New()
        MyBase.New("Orden de Trabajo - Equipos en Taller", GetType(Reportes.infOrdenTrabajoEquiposTaller))
        Sucursal("SUC.NUMSUCURSAL") : Comprobante("TCO.NUMTIPOCOMPRO") : OrdenTrabajo("OTC.NUMOT")
        Cliente("CLI.NUMCLIENTE") : Tecnico("OTE.NUMTECNICO")
        ' The 1 matches the Fecha choice at index 1, which picks FECHARECEPCION or FECHAPROMETIDO.
        AgregarFecha("Fecha", "OTC.FECHARECEPCION", 1, "OTC.FECHAPROMETIDO")
        AgregarOpcion("Orden", "Fecha Prometido", "Fecha Recepción", "Número")
        AgregarOpcion("Fecha", "Recepción", "Prometido")
        ' The seven choices index the estados array of ArmarCondicion one to one, so a new state
        ' needs an entry there too.
        AgregarOpcion("Estado", "Todos", "Sin Revisar", "Presupuestado", "En Reparación", "Reparación Terminada", "Entregado", "Rechazada")
        AgregarTitulo()
    End Sub

    Protected Overrides Function ArmarCondicion() As String
        ' Each state is a run of order dates: it has a solution and is awaiting authorization,
        ' then authorized, finished, closed, or rejected. For example, Reparación Terminada (index
        ' 4) keeps orders with FECHAFIN set and FECHACIERRE still null.
        Dim estados() As String = {"", "AND OTC.FECHASOLUCION IS NULL ",
            "AND OTC.FECHASOLUCION IS NOT NULL AND OTC.FECHAAUTORI IS NULL AND OTC.FECHARECHAZADO IS NULL ",
            "AND OTC.FECHAAUTORI IS NOT NULL AND OTC.FECHAFIN IS NULL ", "AND OTC.FECHAFIN IS NOT NULL AND OTC.FECHACIERRE IS NULL ",
            "AND OTC.FECHACIERRE IS NOT NULL ", "AND OTC.FECHARECHAZADO IS NOT NULL "}
        Return MyBase.ArmarCondicion() & estados(Opcion(2))
    End Function

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        ' Six ranges give c(0) to c(11). Opcion(0) is the sort, Opcion(1) the date column,
        ' Opcion(2) the state and Opcion(3) the one after AgregarTitulo.
        Return informe.infOrdenTrabajoEquiposTaller(c(0), c(1), c(2), c(3), c(4), c(5), c(6), c(7), c(8), c(9), c(10), c(11), Opcion(0), Opcion(1), Opcion(2), condicion, Opcion(3))
    End Function
End Class

''' <summary>
''' The orders authorized in a date range; RangoOrdenTrabajoCerradaFecha, the orders closed.
''' </summary>
Public Class RangoOrdenTrabajoAutorizadaFecha
    Inherits FormRango

    Public Sub New()
        ' The date column is passed in, so the same ranges serve RangoOrdenTrabajoCerradaFecha
        ' with OT.FECHACIERRE.
        Me.New("Orden de Trabajo Autorizada por Fecha", GetType(Reportes.infOrdenTrabajoAutorizadaFecha), "OT.FECHAAUTORI")
    End Sub

    Protected Sub New(ByVal titulo As String, ByVal reporte As Type, ByVal fecha As String)
        MyBase.New(titulo, reporte)
        Sucursal("S.NUMSUCURSAL") : Comprobante("TC.NUMTIPOCOMPRO") : OrdenTrabajo("OT.NUMOT")
        Cliente("CL.NUMCLIENTE") : Tecnico("T.NUMTECNICO")
        ' A single date range over the column given.
        AgregarFecha("Fecha", fecha)
        AgregarOpcion("Detalle", "No", "Sí")
        AgregarTitulo()
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        ' Six ranges give c(0) to c(11). Opcion(0) is Detalle and Opcion(1) the one after
        ' AgregarTitulo.
        Return informe.infOrdenTrabajoAutorizadaFecha(c(0), c(1), c(2), c(3), c(4), c(5), c(6), c(7), c(8), c(9), c(10), c(11), Opcion(0), condicion, Opcion(1))
    End Function
End Class

Public Class RangoOrdenTrabajoCerradaFecha
    Inherits RangoOrdenTrabajoAutorizadaFecha

    Public Sub New()
        ' Only the filtered date column, the title and the report class differ from the authorized
        ' version.
        MyBase.New("Orden de Trabajo Cerrada por Fecha", GetType(Reportes.infOrdenTrabajoCerradaFecha), "OT.FECHACIERRE")
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        ' Same positions as RangoOrdenTrabajoAutorizadaFecha.Datos.
        Return informe.infOrdenTrabajoCerradaFecha(c(0), c(1), c(2), c(3), c(4), c(5), c(6), c(7), c(8), c(9), c(10), c(11), Opcion(0), condicion, Opcion(1))
    End Function
End Class

''' <summary>
''' Each order of the assigned technicians with its quotation and sale (Resumen de OT).
''' </summary>
Public Class RangoOrdenTrabajoPresupuestoVentas
    Inherits FormRango

    Public Sub New()
        ' No choices are added and AgregarTitulo is not called, so Datos passes no Opcion.
        MyBase.New("Resumen de Orden de Trabajo", GetType(Reportes.infOrdenTrabajoPresupuestoVentas))
        Sucursal("S.NUMSUCURSAL") : Comprobante("TC.NUMTIPOCOMPRO") : OrdenTrabajo("OT.NUMOT")
        Cliente("C.NUMCLIENTE") : Tecnico("T.NUMTECNICO")
        AgregarFecha("Fecha", "OT.FECHAMOVIMIENTO")
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        ' Six ranges give c(0) to c(11).
        Return informe.infOrdenTrabajoPresupuestoVentas(c(0), c(1), c(2), c(3), c(4), c(5), c(6), c(7), c(8), c(9), c(10), c(11), condicion)
    End Function
End Class

''' <summary>
''' The solution lines of the orders, by the date of the solution.
''' </summary>
Public Class RangoSoluciones
    Inherits FormRango

    Public Sub New()
        MyBase.New("Soluciones de Orden de Trabajo", GetType(Reportes.infSoluciones))
        Sucursal("S.NUMSUCURSAL") : Comprobante("TC.NUMTIPOCOMPRO") : OrdenTrabajo("OT.NUMOT")
        Cliente("CL.NUMCLIENTE") : Tecnico("T.NUMTECNICO")
        ' Orders are filtered by the date their solution was recorded.
        AgregarFecha("Fecha", "OT.FECHASOLUCION")
        AgregarTitulo()
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        ' With no AgregarOpcion before AgregarTitulo, its choice is Opcion(0).
        Return informe.infSoluciones(c(0), c(1), c(2), c(3), c(4), c(5), c(6), c(7), c(8), c(9), c(10), c(11), condicion, Opcion(0))
    End Function
End Class

''' <summary>
''' The labour booked on the orders, by the technician who did it.
''' </summary>
Public Class RangoManoObra
    Inherits FormRango

    Public Sub New()
        MyBase.New("Mano de Obra de Orden de Trabajo", GetType(Reportes.infManoObra))
        ' Only three ranges besides the date, so Datos reads c(0) to c(7).
        Sucursal("S.NUMSUCURSAL") : OrdenTrabajo("OT.NUMOT") : Tecnico("T.NUMTECNICO")
        ' The date filtered is that of the labour entry, not of the order.
        AgregarFecha("Fecha", "MO.FECHAMOV")
        AgregarTitulo()
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        ' Four ranges give c(0) to c(7).
        Return informe.infManoObra(c(0), c(1), c(2), c(3), c(4), c(5), c(6), c(7), condicion, Opcion(0))
    End Function
End Class

''' <summary>
''' The testing orders: tested share of the assigned quantities.
''' </summary>
Public Class RangoOrdenTesteo
    Inherits FormRango

    Public Sub New()
        MyBase.New("Resumen de Orden de Testeo", GetType(Reportes.infOrdenTesteo))
        Sucursal("S.NUMSUCURSAL") : Comprobante("TC.NUMTIPOCOMPRO")
        ' The testing number is a lookup range over TESTEO, like the Recepción range of
        ' RangoOrdenTrabajoFecha.
        Agregar("Número", "TE.NUMTESTEO", "TESTEO", "NUMTESTEO", "CONVERT(VARCHAR(10), FECHAASIGNADA, 103)", "CODTESTEO", True)
        Tecnico("T.NUMTECNICO")
        ' The two date ranges, assignment and testing, are added in that order, so they take the
        ' last four legends.
        AgregarFecha("Fecha Asignación", "TE.FECHAASIGNADA")
        AgregarFecha("Fecha Testeo", "TE.FECHATESTEO")
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        ' No AgregarTitulo here, so no Opcion is passed; the company code goes to the method
        ' instead.
        Return informe.infOrdenTesteo(c(0), c(1), c(2), c(3), c(4), c(5), c(6), c(7), c(8), c(9), c(10), c(11), condicion, EmpCodigo)
    End Function
End Class

''' <summary>
''' The products of the active quotations, with their amounts also in the currency chosen (at its
''' rate of the Hasta date, or of today).
''' </summary>
Public Class MovimientoPresupuesto
    Inherits FormRango

    Public Sub New()
        MyBase.New("Movimiento de Productos en Presupuesto", GetType(Reportes.infMovimientoPresupuesto))
        ' The first range is the currency, marked unico, with an empty column. Its value is passed
        ' separately as codMoneda and takes a single legend, c(0).
        Agregar("Moneda", "", "MONEDA", "NUMMONEDA", "DESMONEDA", "CODMONEDA", unico:=True)
        Sucursal("S.NUMSUCURSAL") : Cliente("CL.NUMCLIENTE")
        Agregar("Vendedor", "VE.NUMVENDEDOR", "VENDEDOR", "NUMVENDEDOR", "DESVENDEDOR", "CODVENDEDOR")
        ' Producto matches the product by its bar code.
        Producto("P.CODIGOBARRA")
        AgregarFecha("Fecha", "PV.FECHAPRESUPUESTO")
        AgregarTitulo()
    End Sub

    ''' <summary>
    ''' The report's currency starts as the default one (PRIORIDAD 1).
    ''' </summary>
    Protected Overrides Sub Limpiar()
        ' Rangos(0) is the currency because it was added first. If the company has no default
        ' currency, the box stays blank.
        MyBase.Limpiar()
        Dim moneda As DataTable = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, "PRIORIDAD").Tables(0)
        If moneda.Rows.Count > 0 Then
            Rangos(0).Desde.Text = moneda.Rows(0)("NUMMONEDA").ToString
            Rangos(0).EtiquetaDesde.Text = moneda.Rows(0)("DESMONEDA").ToString
        End If
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        ' n(i) maps the ranges after the currency onto their boxes. Even i gives Desde and odd i
        ' gives Hasta of Rangos(i \ 2 + 1), so n(0) and n(1) are Sucursal and n(6) and n(7) are
        ' Producto.
        Dim n As Func(Of Integer, TextBox) = Function(i) If(i Mod 2 = 0, Rangos(i \ 2 + 1).Desde, Rangos(i \ 2 + 1).Hasta)
        ' The typed currency number is turned into its code within the session company.
        Dim codMoneda As Long = funcion.Validar_Tabla("CODMONEDA", "MONEDA", "NUMMONEDA", Rangos(0).Desde.Text.Trim, EmpCodigo)
        ' c(9) and c(10) are the Fecha range, so the rate is taken at the Hasta date, or at
        ' today's date in the same dd/MM/yyyy form when Hasta is blank.
        Dim cotizacion As DataTable = funcion.Moneda_Cotizacion(EmpCodigo, codMoneda, If(c(10) <> "", c(10), Today.ToString("dd/MM/yyyy"))).Tables(0)
        ' A rate of "1" is used when the currency has none for that date. After it, each box text
        ' is passed beside its legend: n(0).Text with c(1), and so on up to n(7).Text with c(8).
        Return informe.InfMovimientoPresupuesto(codMoneda, c(0), If(cotizacion.Rows.Count > 0, cotizacion.Rows(0)("COTIZACION1VENTA").ToString, "1"), CANDECIMALESIMPORTE,
                                                n(0).Text, c(1), n(1).Text, c(2), n(2).Text, c(3), n(3).Text, c(4), n(4).Text, c(5), n(5).Text, c(6),
                                                n(6).Text, c(7), n(7).Text, c(8), c(9), c(10), condicion, Opcion(0))
    End Function
End Class

''' <summary>
''' The material orders entered (loaded) in a date range; the returns and the quotations likewise.
''' </summary>
Public Class ControlCargaPedidoMateriales
    Inherits FormRango

    Public Sub New()
        ' "P" is the alias whose FECGRA column is filtered. The subclasses pass "D" and "PV" for
        ' returns and quotations.
        Me.New("Control de Carga de Pedido de Materiales", GetType(Reportes.infControlCargaPedidoMateriales), "P")
    End Sub

    Protected Sub New(ByVal titulo As String, ByVal reporte As Type, ByVal documento As String)
        MyBase.New(titulo, reporte)
        Sucursal("S.NUMSUCURSAL")
        ' The alias and the column are joined here, so "P" gives P.FECGRA.
        AgregarFecha("Fecha de Carga", documento & ".FECGRA")
        AgregarTitulo()
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        ' Sucursal and the load date give c(0) to c(3).
        Return informe.infControlCargaPedidoMateriales(c(0), c(1), c(2), c(3), condicion, Opcion(0))
    End Function
End Class

Public Class ControlCargaDevolucionMateriales
    Inherits ControlCargaPedidoMateriales

    Public Sub New()
        ' Filters D.FECGRA with the same ranges as the material orders.
        MyBase.New("Control de Carga de Devolución de Materiales", GetType(Reportes.infControlCargaDevolucionMateriales), "D")
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        Return informe.infControlCargaDevolucionMateriales(c(0), c(1), c(2), c(3), condicion, Opcion(0))
    End Function
End Class

Public Class ControlCargaPresupuesto
    Inherits ControlCargaPedidoMateriales

    Public Sub New()
        ' Filters PV.FECGRA with the same ranges as the material orders.
        MyBase.New("Control de Carga de Presupuestos", GetType(Reportes.infControlCargaPresupuesto), "PV")
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        Return informe.infControlCargaPresupuesto(c(0), c(1), c(2), c(3), condicion, Opcion(0))
    End Function
End Class

''' <summary>
''' The products ordered for the orders; MovimientoDevolucionMateriales, the products returned.
''' </summary>
Public Class MovimientoPedidoMateriales
    Inherits FormRango

    Public Sub New()
        ' The movement date column is passed in, so the returns class reuses these ranges with
        ' D.FECHAMOVIMIENTO.
        Me.New("Movimiento de Productos por Pedido", GetType(Reportes.infMovimientoPedidoMateriales), "P.FECHAMOV")
    End Sub

    Protected Sub New(ByVal titulo As String, ByVal reporte As Type, ByVal fecha As String)
        MyBase.New(titulo, reporte)
        Sucursal("S.NUMSUCURSAL") : Producto("PR.CODIGOBARRA") : Tecnico("T.NUMTECNICO")
        AgregarFecha("Fecha", fecha)
        AgregarTitulo()
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        ' Sucursal, Producto, Tecnico and Fecha give c(0) to c(7).
        Return informe.infMovimientoPedidoMateriales(c(0), c(1), c(2), c(3), c(4), c(5), c(6), c(7), condicion, Opcion(0))
    End Function
End Class

Public Class MovimientoDevolucionMateriales
    Inherits MovimientoPedidoMateriales

    Public Sub New()
        ' Only the date column, the title, the report class and the Informes method differ from
        ' the material orders.
        MyBase.New("Movimiento de Productos por Devolución", GetType(Reportes.infMovimientoDevolucionMateriales), "D.FECHAMOVIMIENTO")
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        Return informe.infMovimientoDevolucionMateriales(c(0), c(1), c(2), c(3), c(4), c(5), c(6), c(7), condicion, Opcion(0))
    End Function
End Class

''' <summary>
''' The currencies and their sale rates by date.
''' </summary>
Public Class RangoMonedaCotizacion
    Inherits FormRango

    Public Sub New()
        MyBase.New("Monedas y Cotizaciones", GetType(Reportes.infMonedaCotizacion))
        Agregar("Moneda", "M.NUMMONEDA", "MONEDA", "NUMMONEDA", "DESMONEDA", "CODMONEDA")
        ' The date filtered is that of each rate, so one currency can appear once per rate in the
        ' range.
        AgregarFecha("Fecha", "C.FECHA")
        AgregarTitulo()
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        ' Moneda and Fecha give c(0) to c(3).
        Return informe.infMonedaCotizacion(c(0), c(1), c(2), c(3), condicion, Opcion(0))
    End Function
End Class

''' <summary>
''' The voucher numbering of each PC (Rango de Comprobantes).
''' </summary>
Public Class RangoComprobante
    Inherits FormRango

    Public Sub New()
        MyBase.New("Rango de Comprobantes", GetType(Reportes.infRangoComprobante))
        Sucursal("S.NUMSUCURSAL") : Comprobante("TC.NUMTIPOCOMPRO")
        ' The PC range is given only a label and the column D.IP.
        Agregar("PC", "D.IP")
        AgregarTitulo()
    End Sub

    Protected Overrides Function Datos() As DataSet
        Dim c() As String = Leyendas()
        ' Sucursal, Comprobante and PC give c(0) to c(5).
        Return informe.infRangoComprobante(c(0), c(1), c(2), c(3), c(4), c(5), condicion, Opcion(0))
    End Function
End Class

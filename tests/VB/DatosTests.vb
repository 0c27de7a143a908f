''' <summary>
''' The data parts' jobs (work orders, testing orders), the lookups and access control of Funcion and
''' the audit of SentAuditoria, through the SQL Server stand-in with db/schema.sql and db/seed.sql.
''' The rows they need beyond the seed (a technician, a client with its price list, a product, a
''' failure reason, a user with limited rights) are added once with the code 901.
''' </summary>
Public Class DatosTests
    ''' <summary>
    ''' Shared, so the extra rows below are inserted at most once per test run, even though a new
    ''' instance is built for each test.
    ''' </summary>
    Private Shared preparado As Boolean
    ''' <summary>
    ''' Company, branch and user 1 come from the seed; technician, client and product 901 are the
    ''' rows the constructor adds.
    ''' </summary>
    Private Const Emp As Long = 1, Suc As Long = 1, Usu As Long = 1, Tec As Long = 901, Cli As Long = 901, Pro As Long = 901
    Private ReadOnly funcion As New Funcion.Funcion

    ''' <summary>
    ''' Runs before every test: the session is started each time, while the row setup below is
    ''' guarded by preparado.
    ''' </summary>
    Public Sub New()
        ' The program's session works in Spanish: dates dd/mm/yyyy and a decimal comma.
        Servicios.Principal.IniciarSesion()
        If preparado Then Return
        ' Only technician 901 is checked. If it already exists in the database from an earlier
        ' run, all of the rows below are taken to exist too and none are inserted again.
        If Escalar("SELECT COUNT(*) FROM OTTECNICO WHERE CODTECNICO = 901") = 0 Then
            Ejecutar("INSERT INTO OTTECNICO(CODTECNICO, NUMTECNICO, DESTECNICO, RECEPCION, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(901, 'T901', 'TECNICO PRUEBA', 1, 1, 1, GETDATE())")
            Ejecutar("INSERT INTO TIPOCLIENTE(CODTIPOCLIENTE, NUMTIPOCLIENTE, DESTIPOCLIENTE, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(901, '901', 'FINAL', 1, 1, GETDATE())")
            Ejecutar("INSERT INTO TIPOLISTA(CODLISTA, NUMLISTA, DESLISTA, CODMONEDA, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(901, '901', 'CONTADO', 1, 1, 1, GETDATE())")
            Ejecutar("INSERT INTO CLIENTES(CODCLIENTE, NUMCLIENTE, APELLIDO, NOMBRE, TELEFONO, MAYORISTA, CLIENTEEXENTO, CODLISTA, CODTIPOCLIENTE, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(901, 'C901', 'PEREZ', 'JUAN', '021 555', 0, 0, 901, 901, 1, 1, GETDATE())")
            Ejecutar("INSERT INTO FAMILIA(CODFAMILIA, NUMFAMILIA, DESFAMILIA, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(901, '901', 'EQUIPOS', 1, 1, GETDATE())")
            ' The product's ULTIMOCOSTO of 1500.5 and PRICE row of 2000 are the values that the
            ' cost and suggested-price tests expect to read back.
            Ejecutar("INSERT INTO PRODUCTOS(CODPRODUCTO, CODIGOBARRA, DESPRODUCTO, CODIVA, CODFAMILIA, CODMONEDA, ACTUALIZARSTOCK, PRODUCTOACTIVO, ULTIMOCOSTO, COSTOPP, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(901, 'P901', 'EQUIPO PRUEBA', 1, 901, 1, 1, 1, 1500.5, 1400, 1, 1, GETDATE())")
            Ejecutar("INSERT INTO PRECIO(CODPRODUCTO, CODLISTA, CODTIPOCLIENTE, CODMONEDA, PRECIOVENTA, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(901, 901, 901, 1, 2000, 1, 1, GETDATE())")
            Ejecutar("INSERT INTO PRODUCTOSUCURSAL(CODPRODUCTO, CODSUCURSAL, CANTIDAD, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(901, 1, 7, 1, 1, GETDATE())")
            Ejecutar("INSERT INTO MOTIVO_FALLA(CODMOTIVO_FALLA, NUMMOTIVO_FALLA, DESMOTIVO_FALLA, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(901, 'F901', 'NO CARGA', 1, 1, GETDATE())")
            ' User 902 may enter Orden de Trabajo without its 3rd and 8th buttons, and nothing else.
            Ejecutar("INSERT INTO USUARIO(CODUSUARIO, NUMUSUARIO, DESUSUARIO, NIVEL, CODEMPRESA) VALUES(902, '902', 'CAJERO', 2, 1)")
            ' Copies one MODULOUSUARIO row for every MODULOS row named 'Orden de Trabajo'. BOTON3
            ' and BOTON8 are 0, which is the pattern of visible buttons the permission test
            ' expects.
            Ejecutar("INSERT INTO MODULOUSUARIO(CODUSUARIO, CODMODULO, CODEMPRESA, BOTON1, BOTON2, BOTON3, BOTON4, BOTON5, BOTON6, BOTON7, BOTON8, BOTON9) SELECT 902, CODMODULO, 1, 1, 1, 0, 1, 1, 1, 1, 0, 1 FROM MODULOS WHERE DESMODULO = 'Orden de Trabajo'")
        End If
        ' Set after the check, so a later instance skips the COUNT query as well.
        preparado = True
    End Sub

#Region "Ayudas"
    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the query returns no rows.
    ''' </summary>
    Private Shared Function Escalar(ByVal sql As String, ByVal ParamArray valores() As Object) As Object
        Dim tabla As DataTable = Consultar(sql, valores)
        Return If(tabla.Rows.Count = 0, Nothing, tabla.Rows(0)(0))
    End Function

    ''' <summary>
    ''' The same call as Escalar, with the result table thrown away; used for INSERT and UPDATE
    ''' statements.
    ''' </summary>
    Private Shared Sub Ejecutar(ByVal sql As String, ByVal ParamArray valores() As Object)
        Consultar(sql, valores)
    End Sub

    ''' <summary>
    ''' Every column is typed String and every row array fills the columns in order. The DAL under
    ''' test therefore receives the same text the form boxes would give. With no rows it gives an
    ''' empty table that still has its columns.
    ''' </summary>
    Private Shared Function Tabla(ByVal columnas As String, ByVal ParamArray filas()() As Object) As DataTable
        Dim t As New DataTable
        For Each c In columnas.Split(","c)
            t.Columns.Add(c.Trim, GetType(String))
        Next
        For Each f In filas
            t.Rows.Add(f)
        Next
        Return t
    End Function

    ''' <summary>
    ''' Reads the last number used for the voucher type at company 1, branch 1 and IP '1'. That is
    ''' the IP the tests pass as "1" when inserting, so this is the row that an insert advances.
    ''' </summary>
    Private Shared Function Ultimo(ByVal codComprobante As Integer) As Long
        Return Escalar("SELECT ULTIMO FROM DETPC WHERE CODEMPRESA = 1 AND CODSUCURSAL = 1 AND IP = '1' AND CODCOMPROBANTE = @P0", codComprobante)
    End Function

    ''' <summary>A new work order of client 901 (voucher type 2), found by its unique ESN; returns CODOT.</summary>
    Private Function NuevaOrden(ByVal ot As SentOrdenTrabajo.OrdenTrabajo, Optional ByVal fechaPrometido As String = "20/12/2026") As Long
        ' Twelve hex digits of a new GUID give each order its own ESN. The lookup after Insertar
        ' then finds exactly the row this call made, whatever other orders exist.
        Dim esn As String = Guid.NewGuid.ToString("N").Substring(0, 12)
        Assert.True(ot.Insertar("10/12/2026", "10/12/2026", Tec, Cli, "SAMSUNG", "A10", esn, 0, "NO ENCIENDE", Tabla("DESCRIPCION", {"NO ENCIENDE"}, {"PANTALLA ROTA"}),
                                "1", Suc, 2, Usu, Emp, "10/12/2026", "09:30:00", fechaPrometido, "18:00:00", Pro, Tec, 0, "0", "MARIA"))
        ' CODOT is found through the ESN because Insertar returns only a Boolean.
        Return Escalar("SELECT CODOT FROM OTCABECERA WHERE ESN = @P0", esn)
    End Function

    Private Shared Function Solucion() As DataTable
        ' Under the session's decimal comma, "1.500,50" is 1500.50. Two units make 3001, the
        ' solution TOTAL and the budget TOTALGRAVADA that the tests check.
        Return Tabla("DESCRIPCION, CODPRODUCTO, CODMONEDA, PRECIO, CANTIDAD, PORCENTAJEIVA", {"CAMBIO DE PANTALLA", "901", "1", "1.500,50", "2", "10"})
    End Function

    Private Function Solucionar(ByVal ot As SentOrdenTrabajo.OrdenTrabajo, ByVal cod As Long) As Boolean
        ' The "3001" text passed here equals 1500.50 × 2, matching the line that Solucion builds.
        Return ot.InsertarSolucion(cod, "1", 2, Solucion(), "10/12/2026", "10/12/2026", Tec, Cli, Suc, Usu, Emp, "3001", "11/12/2026", "SE CAMBIA LA PANTALLA", Tec, 1D, 1D)
    End Function
#End Region

#Region "Orden de trabajo"
    <Fact>
    Public Sub OrdenTrabajo_SeInsertaConNumeroDeDetpcSeLeeModificaYElimina()
        Dim ot As New SentOrdenTrabajo.OrdenTrabajo
        ' Taken before the insert so the test can show that the new number came from DETPC and
        ' pushed it forward.
        Dim antes As Long = Ultimo(2)
        Dim cod As Long = NuevaOrden(ot)
        Dim cabecera As DataTable = ot.DsRecorrerDescripcion(cod)
        Dim numero As Long = cabecera.Rows(0)("NUMERO")
        ' The new number must be above the earlier ULTIMO and must equal the value stored
        ' afterwards. This shows that the read and the advance of DETPC happened together.
        Assert.True(numero > antes)
        Assert.Equal(numero, Ultimo(2))
        Assert.Equal("PEREZ JUAN", cabecera.Rows(0)("DESCLIENTE"))
        Assert.Equal("10/12/2026", cabecera.Rows(0)("FECHAMOVIMIENTO"))
        ' An order that has not been authorised reads back "No" in place of an authorisation date.
        Assert.Equal("No", cabecera.Rows(0)("FECHAAUTORIZACION"))
        Assert.Equal("EQUIPO PRUEBA", cabecera.Rows(0)("DESPRODUCTO"))
        Assert.Equal({"NO ENCIENDE", "PANTALLA ROTA"}, ot.DsRecorrerDetalle(cod).Rows.Cast(Of DataRow).Select(Function(f) f("DESCRIPCION").ToString))
        ' Exactly one audit row marks the insert (ALTA = 1) and records the two problem lines
        ' passed in.
        Assert.Equal(1, CInt(Escalar("SELECT COUNT(*) FROM AUDITORIAMOVIMIENTO WHERE MODULO = 'Orden de Trabajo' AND NUMERO = @P0 AND ALTA = 1 AND CANTIDADLINEAS = 2", CStr(numero))))

        ' Replaces the two problem lines with one, along with the observation and dates. The reads
        ' below confirm that both the header and the lines changed.
        Assert.True(ot.Modificar(cod, numero, 2, "11/12/2026", "11/12/2026", Tec, Cli, "SAMSUNG", "A20", "X", 1, "REVISADO", Tabla("DESCRIPCION", {"NO CARGA"}),
                                 Suc, Usu, Emp, "11/12/2026", "10:00:00", "21/12/2026", "18:00:00", Pro, Tec, 1, "0", "MARIA"))
        cabecera = ot.DsRecorrerDescripcion(cod)
        Assert.Equal("REVISADO", cabecera.Rows(0)("OBSERVACION"))
        Assert.Equal("11/12/2026", cabecera.Rows(0)("FECHAMOVIMIENTO"))
        Assert.Equal({"NO CARGA"}, ot.DsRecorrerDetalle(cod).Rows.Cast(Of DataRow).Select(Function(f) f("DESCRIPCION").ToString))
        ' An order without problem lines is saved and modified as well.
        Assert.True(ot.Modificar(cod, numero, 2, "11/12/2026", "11/12/2026", Tec, Cli, "SAMSUNG", "A20", "X", 1, "REVISADO", Tabla("DESCRIPCION"),
                                 Suc, Usu, Emp, "11/12/2026", "10:00:00", "21/12/2026", "18:00:00", Pro, Tec, 1, "0", "MARIA"))
        ' Modifying with an empty lines table leaves the order with no lines at all.
        Assert.Equal(0, ot.DsRecorrerDetalle(cod).Rows.Count)
        ' Inserting with no problem lines and an empty description must also succeed.
        Assert.True(ot.Insertar("10/12/2026", "10/12/2026", Tec, Cli, "SAMSUNG", "A10", Guid.NewGuid.ToString("N").Substring(0, 12), 0, "", Tabla("DESCRIPCION"),
                                "1", Suc, 2, Usu, Emp, "10/12/2026", "09:30:00", "20/12/2026", "18:00:00", Pro, Tec, 0, "0", "MARIA"))

        ' Deleting with an empty DataTable still removes the header and its lines, and it writes
        ' one BAJA audit row under the order's number.
        Assert.True(ot.Eliminar(cod, numero, 2, "11/12/2026", "11/12/2026", Tec, Cli, New DataTable, Suc, Usu, Emp))
        Assert.Equal(0, ot.DsRecorrerDescripcion(cod).Rows.Count)
        Assert.Equal(0, ot.DsRecorrerDetalle(cod).Rows.Count)
        Assert.Equal(1, CInt(Escalar("SELECT COUNT(*) FROM AUDITORIAMOVIMIENTO WHERE MODULO = 'Orden de Trabajo' AND NUMERO = @P0 AND BAJA = 1", CStr(numero))))
    End Sub

    <Fact>
    Public Sub OrdenTrabajo_SolucionYManoDeObraSeGuardanYEliminan()
        Dim ot As New SentOrdenTrabajo.OrdenTrabajo
        Dim cod As Long = NuevaOrden(ot)
        ' Storing a solution is what makes the order show up in DsRecorrerAutorizacion, as the
        ' next test relies on.
        Assert.True(Solucionar(ot, cod))
        Dim lineas As DataTable = ot.DsRecorrerSolucion(cod)
        Assert.Equal(1500.5D, CDec(lineas.Rows(0)("PRECIO")))
        Assert.Equal(2D, CDec(lineas.Rows(0)("CANTIDAD")))
        Assert.Equal(901L, CLng(lineas.Rows(0)("CODPRODUCTO")))
        Dim cabecera As DataTable = ot.DsRecorrerDescripcion(cod)
        Assert.Equal("11/12/2026", cabecera.Rows(0)("FECHASOLUCION"))
        Assert.Equal(3001D, CDec(cabecera.Rows(0)("TOTAL")))

        ' Under the decimal comma, "1,5" is 1.5 hours and "50.000" is 50000. "Si" and "No" are
        ' stored as ESTADO 1 and 0.
        Dim mano As DataTable = Tabla("DESCRIPCION, HORA, IMPORTE, ESTADO, FECHA", {"DESARME", "1,5", "50.000", "Si", "12/12/2026"}, {"LIMPIEZA", "0,5", "10.000", "No", "12/12/2026"})
        Assert.True(ot.InsertarManoObra(cod, mano, "1", 2, "10/12/2026", "10/12/2026", Tec, Suc, Usu, Emp))
        Dim leida As DataTable = ot.DsRecorrerManoObra(cod)
        Assert.Equal(2, leida.Rows.Count)
        Assert.Equal(1.5D, CDec(leida.Rows(0)("HORA")))
        Assert.Equal(50000D, CDec(leida.Rows(0)("IMPORTE")))
        Assert.Equal({1, 0}, leida.Rows.Cast(Of DataRow).Select(Function(f) CInt(f("ESTADO"))))
        Assert.Equal("12/12/2026", leida.Rows(0)("FECHA"))

        Assert.True(ot.EliminarManoObra(cod, Tec, "1", 2, mano, "10/12/2026", "10/12/2026", Suc, Usu, Emp))
        Assert.Equal(0, ot.DsRecorrerManoObra(cod).Rows.Count)
        Assert.True(ot.EliminarSolucion(cod, "1", 2, Solucion(), "10/12/2026", "10/12/2026", Tec, Cli, Suc, Usu, Emp))
        Assert.Equal(0, ot.DsRecorrerSolucion(cod).Rows.Count)
    End Sub

    <Fact>
    Public Sub OrdenTrabajo_AutorizadaGeneraPresupuestoYSeFinalizaYEntrega()
        Dim ot As New SentOrdenTrabajo.OrdenTrabajo
        Dim cod As Long = NuevaOrden(ot)
        ' A fresh order has no solution yet, so there is nothing to authorise.
        Assert.Equal(0, ot.DsRecorrerAutorizacion(cod).Rows.Count)
        Assert.True(Solucionar(ot, cod))
        Dim autorizar As DataTable = ot.DsRecorrerAutorizacion(cod)
        Assert.Equal(1, autorizar.Rows.Count)
        autorizar.Rows(0)("AUTORIZADO") = 1
        ' Authorising a row that has a solution creates a sales budget for the client, whose
        ' CODPRESUPUESTO is written back to OTCABECERA.
        Assert.True(ot.Autorizacion(autorizar, Cli, Usu, Emp))

        Dim presupuesto As Long = funcion.Numero_Tabla("ISNULL(CODPRESUPUESTO,0)", "OTCABECERA", "CODOT", cod, Emp)
        Assert.True(presupuesto > 0)
        Dim pv As DataTable = Consultar("SELECT CODCLIENTE, TOTALGRAVADA FROM PRESUPUESTOVENTAS WHERE CODPRESUPUESTO = @P0", presupuesto)
        Assert.Equal(Cli, CLng(pv.Rows(0)("CODCLIENTE")))
        Assert.Equal(3001D, CDec(pv.Rows(0)("TOTALGRAVADA")))
        Assert.Equal(1, CInt(Escalar("SELECT COUNT(*) FROM PRESUPUESTOVENTASDETALLE WHERE CODPRESUPUESTO = @P0 AND CODPRODUCTO = 901", presupuesto)))
        ' Once authorised, the order leaves the authorisation list.
        Assert.Equal(0, ot.DsRecorrerAutorizacion(cod).Rows.Count)

        Dim cierre As DataTable = ot.DsRecorrerCierre(cod)
        Assert.Equal(1, cierre.Rows.Count)
        ' The flags are set as the text "True", the way the grid's check boxes leave them.
        cierre.Rows(0)("FINALIZADO") = "True"
        cierre.Rows(0)("ENTREGADO") = "True"
        Assert.True(ot.Cierre(cierre, Cli, Usu, Emp))
        Dim cabecera As DataTable = ot.DsRecorrerDescripcion(cod)
        Assert.NotEqual("No", cabecera.Rows(0)("FECHAAUTORIZACION"))
        Assert.NotEqual("No", cabecera.Rows(0)("FECHAFIN"))
        Assert.NotEqual("No", cabecera.Rows(0)("FECHACIERRE"))
        ' Finalised and delivered, the order no longer appears in the closing list.
        Assert.Equal(0, ot.DsRecorrerCierre(cod).Rows.Count)
    End Sub

    <Fact>
    Public Sub OrdenTrabajo_RechazadaSinPresupuestoSeFinalizaSinEntregar()
        Dim ot As New SentOrdenTrabajo.OrdenTrabajo
        Dim cod As Long = NuevaOrden(ot)
        Assert.True(Solucionar(ot, cod))
        Dim autorizar As DataTable = ot.DsRecorrerAutorizacion(cod)
        ' Marking RECHAZADO instead of AUTORIZADO records a rejection date and creates no budget,
        ' so CODPRESUPUESTO stays 0.
        autorizar.Rows(0)("RECHAZADO") = 1
        Assert.True(ot.Autorizacion(autorizar, Cli, Usu, Emp))
        Assert.Equal(0D, funcion.Numero_Tabla("ISNULL(CODPRESUPUESTO,0)", "OTCABECERA", "CODOT", cod, Emp))
        Assert.NotEqual("No", ot.DsRecorrerDescripcion(cod).Rows(0)("FECHARECHAZADO"))

        Dim cierre As DataTable = ot.DsRecorrerCierre(cod)
        cierre.Rows(0)("FINALIZADO") = "True"
        ' Only FINALIZADO is set here. FECHAFIN is filled, FECHACIERRE stays "No", and the order
        ' remains in the closing list waiting for delivery.
        Assert.True(ot.Cierre(cierre, Cli, Usu, Emp))
        Dim cabecera As DataTable = ot.DsRecorrerDescripcion(cod)
        Assert.NotEqual("No", cabecera.Rows(0)("FECHAFIN"))
        Assert.Equal("No", cabecera.Rows(0)("FECHACIERRE"))
        Assert.Equal(1, ot.DsRecorrerCierre(cod).Rows.Count)
    End Sub

    <Fact>
    Public Sub OrdenTrabajo_ConsultaConCondicionDeRangos()
        Dim ot As New SentOrdenTrabajo.OrdenTrabajo
        Dim cod As Long = NuevaOrden(ot)
        Dim numero As Long = ot.DsRecorrerDescripcion(cod).Rows(0)("NUMERO")
        ' The condition is appended to the consultation query as raw SQL. It narrows the result to
        ' this order's number, client C901 and a movement date at or after the order's date.
        Dim condicion As String = "AND OT.NUMOT >= " & numero & "AND OT.NUMOT <= " & numero & " AND CL.NUMCLIENTE >= 'C901' AND CL.NUMCLIENTE <= 'C901' AND OT.FECHAMOVIMIENTO >= CAST('10/12/2026' AS DATETIME) "
        Dim consulta As DataTable = ot.DsRecorrerConsulta(condicion, Emp)
        Assert.Equal(cod, CLng(consulta.Rows(0)("CODIGO")))
        Assert.Equal("PEREZ JUAN", consulta.Rows(0)("DESCLIENTE"))
        Assert.Equal("No", consulta.Rows(0)("FECHACIERRE"))
        ' Moving the lower date bound one day later excludes the order, because its movement date
        ' falls before that bound.
        Assert.Equal(0, ot.DsRecorrerConsulta(condicion.Replace("10/12/2026", "11/12/2026"), Emp).Rows.Count)
    End Sub

    <Fact>
    Public Sub OrdenTrabajo_PrecioSugeridoProductoDelClienteYOrdenesPrometidas()
        Dim ot As New SentOrdenTrabajo.OrdenTrabajo
        ' The method hands back an open SqlDataReader, so the test reads it and then closes it
        ' itself.
        Dim precio As SqlDataReader = ot.sugerirprecio(901, Pro)
        Assert.True(precio.Read())
        Assert.Equal(2000D, CDec(precio("PRECIO")))
        ' The gross price of 2200 is 2000 plus ten percent.
        Assert.Equal(2200D, CDec(precio("PRECIOBRUTO")))
        precio.Close()

        Dim producto = New SentOrdenTrabajo.OrdenTrabajo().ConsultaProducto(Cli, Pro)
        Assert.Equal(901, CInt(producto.Cliente.Rows(0)("CODLISTA")))
        Assert.Equal("EQUIPO PRUEBA", producto.Producto.Rows(0)("DESPRODUCTO").ToString.Trim)
        Assert.Equal(2000D, CDec(producto.Producto.Rows(0)("PRECIO")))

        ' The promised date is far from every other test's date, so the count below sees only this
        ' order.
        Dim cod As Long = NuevaOrden(New SentOrdenTrabajo.OrdenTrabajo, "03/03/2031")
        Assert.Equal(1, New SentOrdenTrabajo.OrdenTrabajo().OrdenesPrometidas("03/03/2031"))
        ' Setting FECHACIERRE removes the order from the promised count, which includes only
        ' orders without a closing date.
        Ejecutar("UPDATE OTCABECERA SET FECHACIERRE = GETDATE() WHERE CODOT = @P0", cod)
        Assert.Equal(0, New SentOrdenTrabajo.OrdenTrabajo().OrdenesPrometidas("03/03/2031"))
    End Sub

    <Fact>
    Public Sub OrdenTrabajo_UnaSentenciaQueFallaDeshaceTodaLaTransaccion()
        Dim ot As New SentOrdenTrabajo.OrdenTrabajo
        Dim cod As Long = NuevaOrden(ot)
        Dim mano As DataTable = Tabla("DESCRIPCION, HORA, IMPORTE, ESTADO, FECHA", {"DESARME", "1", "100", "Si", "12/12/2026"})
        Assert.True(ot.InsertarManoObra(cod, mano, "1", 2, "10/12/2026", "10/12/2026", Tec, Suc, Usu, Emp))
        ' The second line's date is no date: its INSERT fails after the DELETE and the first INSERT ran.
        Dim mala As DataTable = Tabla("DESCRIPCION, HORA, IMPORTE, ESTADO, FECHA", {"ARMADO", "2", "200", "Si", "13/12/2026"}, {"PRUEBA", "1", "50", "No", "45/13/2026"})
        ' The number argument "R" & cod is unique, so the audit query below can show that no audit
        ' row survived the rollback.
        Assert.False(ot.InsertarManoObra(cod, mala, "R" & cod, 2, "10/12/2026", "10/12/2026", Tec, Suc, Usu, Emp))
        ' The earlier labour line is still the only one. Both the DELETE and the first new INSERT
        ' were undone together with the failing line.
        Assert.Equal({"DESARME"}, ot.DsRecorrerManoObra(cod).Rows.Cast(Of DataRow).Select(Function(f) f("DESCRIPCION").ToString))
        Assert.Equal(0, CInt(Escalar("SELECT COUNT(*) FROM AUDITORIAMOVIMIENTO WHERE NUMERO = @P0", "R" & cod)))
    End Sub
#End Region

#Region "Testeo"
    Private Shared Function Asignados() As DataTable
        ' "2,5" is 2.5 units under the session's decimal comma.
        Return Tabla("CODPRODUCTO, CANTIDAD, OBSERVACION", {"901", "2,5", "CAJA 1"})
    End Function

    Private Function NuevaOrdenTesteo(ByVal st As SentTesteo.SentTesteo) As Long
        Assert.True(st.InsertarOrdenTesteo(Tec, "10/12/2026", "15/12/2026", "1", Suc, 3, Usu, Emp, Asignados()))
        ' Takes the highest CODTESTEO as the order just inserted, because InsertarOrdenTesteo
        ' returns only a Boolean.
        Return Escalar("SELECT MAX(CODTESTEO) FROM TESTEO")
    End Function

    <Fact>
    Public Sub OrdenTesteo_SeInsertaConNumeroDeDetpcSeModificaYElimina()
        Dim st As New SentTesteo.SentTesteo
        Dim antes As Long = Ultimo(3)
        Dim cod As Long = NuevaOrdenTesteo(st)
        Dim cabecera As DataTable = st.DsRecorrerDescripcion(cod)
        Assert.True(CLng(cabecera.Rows(0)("NUMTESTEO")) > antes)
        Assert.Equal(CLng(cabecera.Rows(0)("NUMTESTEO")), Ultimo(3))
        Assert.Equal("15/12/2026", cabecera.Rows(0)("FECHAFIN"))
        ' No test results yet, so FECHATESTEO reads back as an empty string.
        Assert.Equal("", cabecera.Rows(0)("FECHATESTEO"))
        Assert.Equal(2.5D, CDec(st.DsRecorrerDetalleOrdenTesteo(cod).Rows(0)("CANTIDAD")))
        Assert.Contains(cod, st.DsRecorrerCodigo(Emp).Rows.Cast(Of DataRow).Select(Function(f) CLng(f("CODTESTEO"))))

        ' "1.000,25" reads as 1000.25, as the next assertion checks.
        Dim dos As DataTable = Tabla("CODPRODUCTO, CANTIDAD, OBSERVACION", {"901", "1", "CAJA 1"}, {"901", "1.000,25", "CAJA 2"})
        ' With the last argument False, the stored lines are replaced by the two in dos.
        Assert.True(st.ModificarOrdenTesteo(cod, Tec, "11/12/2026", "16/12/2026", Usu, dos, Emp, Suc, "1", 3, False))
        Assert.Equal({1D, 1000.25D}, st.DsRecorrerDetalleOrdenTesteo(cod).Rows.Cast(Of DataRow).Select(Function(f) CDec(f("CANTIDAD"))))
        ' With the last argument True and an empty table, the two stored lines are kept and only
        ' the header dates change, as the reads below show.
        Assert.True(st.ModificarOrdenTesteo(cod, Tec, "11/12/2026", "17/12/2026", Usu, New DataTable, Emp, Suc, "1", 3, True))
        Assert.Equal(2, st.DsRecorrerDetalleOrdenTesteo(cod).Rows.Count)
        Assert.Equal("17/12/2026", st.DsRecorrerDescripcion(cod).Rows(0)("FECHAFIN"))

        Assert.True(st.EliminarOrdenTesteo(cod, Tec, "11/12/2026", dos, Suc, 3, Usu, Emp))
        Assert.Equal(0, st.DsRecorrerDescripcion(cod).Rows.Count)
        Assert.Equal(0, st.DsRecorrerDetalleOrdenTesteo(cod).Rows.Count)
    End Sub

    <Fact>
    Public Sub Testeo_ResultadosSeInsertanAgreganYEliminan()
        Dim st As New SentTesteo.SentTesteo
        Dim cod As Long = NuevaOrdenTesteo(st)
        Dim columnas As String = "CODPRODUCTO, CANTIDAD, OBSERVACION, ESTADO, CODMOTIVO_FALLA, FECGRA"
        ' Line one has an empty failure reason and line two has reason 901. On reading back, the
        ' empty one gives "" for both the code and its description.
        Assert.True(st.InsertarTesteo(cod, "12/12/2026", Tabla(columnas, {"901", "2", "", "0", "", ""}, {"901", "0,5", "NO CARGA", "1", "901", ""}), Suc, Emp, 4, Usu, Tec, "1"))
        Assert.Equal("12/12/2026", st.DsRecorrerDescripcion(cod).Rows(0)("FECHATESTEO"))
        Dim resultados As DataTable = st.DsRecorrerDetalleTesteo(cod)
        Assert.Equal({"", "901"}, resultados.Rows.Cast(Of DataRow).Select(Function(f) f("CODMOTIVO_FALLA").ToString))
        Assert.Equal({"", "NO CARGA"}, resultados.Rows.Cast(Of DataRow).Select(Function(f) f("DESMOTIVO_FALLA").ToString))
        Assert.Equal(0.5D, CDec(resultados.Rows(1)("CANTIDAD")))

        ' Lines read back keep their FECGRA and are not inserted again; the new one is.
        Dim detalle As DataTable = Tabla(columnas, {"901", "2", "", "0", "", resultados.Rows(0)("FECGRA").ToString}, {"901", "0,5", "NO CARGA", "1", "901", resultados.Rows(1)("FECGRA").ToString}, {"901", "1", "", "0", "", ""})
        ' The two lines carrying the FECGRA read back are already stored, so only the third line,
        ' with an empty FECGRA, is inserted, giving three rows.
        Assert.True(st.ModificarTesteo(cod, "13/12/2026", detalle, Suc, Emp, 4, Usu, Tec, "1"))
        Assert.Equal(3, st.DsRecorrerDetalleTesteo(cod).Rows.Count)
        ' The lines as read back, all stored: only the date changes.
        Dim hecho As Boolean
        ' Passing a copy of the lines just read means every line has its FECGRA. The test expects
        ' Responder to return nothing for this call.
        Assert.Empty(Responder(Sub() hecho = st.ModificarTesteo(cod, "14/12/2026", st.DsRecorrerDetalleTesteo(cod).Copy, Suc, Emp, 4, Usu, Tec, "1")))
        Assert.True(hecho)
        Assert.Equal("14/12/2026", st.DsRecorrerDescripcion(cod).Rows(0)("FECHATESTEO"))
        Assert.Equal(3, st.DsRecorrerDetalleTesteo(cod).Rows.Count)

        ' Removing the results clears the test date but leaves the order's assigned product line
        ' in place.
        Assert.True(st.EliminarTesteo(cod, Tec, "10/12/2026", detalle, Suc, 4, Usu, Emp))
        Assert.Equal(0, st.DsRecorrerDetalleTesteo(cod).Rows.Count)
        Assert.Equal("", st.DsRecorrerDescripcion(cod).Rows(0)("FECHATESTEO"))
        Assert.Equal(1, st.DsRecorrerDetalleOrdenTesteo(cod).Rows.Count)
    End Sub
#End Region

#Region "Funcion"
    <Fact>
    Public Sub Funcion_ConsultasDeUnValorConSusFormas()
        ' The column argument may be an expression; here it joins surname and name.
        Assert.Equal("PEREZ JUAN", funcion.Descripcion_Tabla("RTRIM(APELLIDO)+' '+RTRIM(NOMBRE)", "CLIENTES", "CODCLIENTE", Cli, Emp))
        ' Technician 901 belongs to company 1, so asking for it under company 2 gives an empty
        ' string.
        Assert.Equal("", funcion.Descripcion_Tabla("DESTECNICO", "OTTECNICO", "CODTECNICO", Tec, 2))
        ' The key may carry conditions before the compared column, and the value is text.
        Assert.Equal(999999L, funcion.Validar_Tabla("RANGO2", "DETPC", "CODSUCURSAL = 1 AND CODCOMPROBANTE = 1 AND IP", "1", Emp))
        ' Validar_Tabla_cod_string gives True when a row matches the text key and False when none
        ' does.
        Assert.True(funcion.Validar_Tabla_cod_string("ULTIMO", "DETPC", "CODSUCURSAL = 1 AND CODCOMPROBANTE = 1 AND IP", "1", Emp))
        Assert.False(funcion.Validar_Tabla_cod_string("ULTIMO", "DETPC", "CODSUCURSAL = 1 AND CODCOMPROBANTE = 1 AND IP", "99", Emp))
        ' A key with no matching row gives 0.
        Assert.Equal(0L, funcion.Validar_Tabla("CODPRODUCTO", "PRODUCTOS", "CODIGOBARRA", "NO EXISTE", Emp))
        ' "--" cuts the rest of the query for a table without CODEMPRESA.
        Assert.Equal(901L, funcion.Validar_Tabla("CODPRODUCTO", "PRODUCTOSUCURSAL", "CANTIDAD > 0 AND CODSUCURSAL = 1 AND CODPRODUCTO = 901--", 1, Emp))
        ' "''), (" reads a number without RTRIM.
        Assert.Equal(1500.5D, CDec(funcion.Descripcion_Tabla("''), (ULTIMOCOSTO", "PRODUCTOS", "CODPRODUCTO", Pro, Emp)))
        ' Descripcion_Tabla2 takes no company. Its text comes with a point as the decimal mark, so
        ' the point is swapped for a comma before CDec parses it under the session culture.
        Assert.Equal(7D, CDec(funcion.Descripcion_Tabla2("CANTIDAD", "PRODUCTOSUCURSAL", "CODSUCURSAL = 1 AND CODPRODUCTO", Pro).Replace(".", ",")))
        ' Numero_Tabla without the company argument; here it counts the product's branch rows.
        Assert.Equal(1D, funcion.Numero_Tabla("COUNT(1)", "PRODUCTOSUCURSAL", "CODPRODUCTO", Pro))
    End Sub

    <Fact>
    Public Sub Funcion_ValidaLosCodigosTecleados()
        Dim grabar As New Button With {.Enabled = True}
        Dim texto As New TextBox With {.Text = "C901"}
        Dim etiqueta As New Label
        ' "0" means the typed number exists. Tag then receives the record's code and the label
        ' receives its description.
        Assert.Equal("0", funcion.validacion_codigo_tabla_dependiente(grabar, texto, etiqueta, "CODCLIENTE", "CLIENTES", "RTRIM(APELLIDO)+' '+RTRIM(NOMBRE)", "NUMCLIENTE", Emp))
        Assert.Equal(901, CInt(texto.Tag))
        Assert.Equal("PEREZ JUAN", etiqueta.Text)
        texto.Text = "X901"
        ' An unknown number gives a non-"0" result and clears the text, the label and the Tag back
        ' to 0.
        Assert.NotEqual("0", funcion.validacion_codigo_tabla_dependiente(grabar, texto, etiqueta, "CODCLIENTE", "CLIENTES", "NOMBRE", "NUMCLIENTE", Emp))
        Assert.Equal(0, CInt(texto.Tag))
        Assert.Equal("", texto.Text & etiqueta.Text)
        ' txt_new carries its own label in lbl, so this overload takes no separate label.
        Dim motivo As New Funcion.Funcion.txt_new With {.Text = "F901"}
        Assert.Equal("0", funcion.validacion_codigo_tabla_dependiente(grabar, motivo, "CODMOTIVO_FALLA", "MOTIVO_FALLA", "DESMOTIVO_FALLA", "NUMMOTIVO_FALLA", Emp))
        Assert.Equal("NO CARGA", motivo.lbl.Text)
        ' Outside editing (Grabar disabled) nothing is checked or changed.
        grabar.Enabled = False
        texto.Text = "X901"
        Assert.Equal("0", funcion.validacion_codigo_tabla_dependiente(grabar, texto, etiqueta, "CODCLIENTE", "CLIENTES", "NOMBRE", "NUMCLIENTE", Emp))
        ' The text is left exactly as typed.
        Assert.Equal("X901", texto.Text)

        ' descripcion_rango fills the label for an existing number and returns a non-"0" result
        ' for an unknown one, with no button involved.
        Assert.Equal("0", funcion.descripcion_rango(New TextBox With {.Text = "T901"}, etiqueta, "NUMTECNICO", "OTTECNICO", "DESTECNICO", Emp))
        Assert.Equal("TECNICO PRUEBA", etiqueta.Text)
        Assert.NotEqual("0", funcion.descripcion_rango(New TextBox With {.Text = "T999"}, etiqueta, "NUMTECNICO", "OTTECNICO", "DESTECNICO", Emp))

        grabar.Enabled = True
        ' Tag 0 means a new record. Number "1" is already used by branch 1, so the call refuses it
        ' and empties the box.
        Dim nuevo As New TextBox With {.Text = "1", .Tag = 0}
        Assert.NotEqual("0", funcion.crear_validated_codigo(grabar, nuevo, New TextBox, "CODSUCURSAL", "SUCURSAL", "NUMSUCURSAL", Emp))
        Assert.Equal("", nuevo.Text)
        ' When Tag holds the code of the branch that owns number "1", the number is the record's
        ' own and is accepted.
        Dim mismo As New TextBox With {.Text = "1", .Tag = 1}
        Assert.Equal("0", funcion.crear_validated_codigo(grabar, mismo, New TextBox, "CODSUCURSAL", "SUCURSAL", "NUMSUCURSAL", Emp))
    End Sub

    <Fact>
    Public Sub Funcion_MonedaPredeterminadaYCotizacion()
        ' The default currency is chosen by the PRIORIDAD column. The seed's first choice is
        ' expected to be GUARANIES.
        Dim moneda As DataTable = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", Emp, "PRIORIDAD").Tables("Table")
        Assert.Equal("GUARANIES", moneda.Rows(0)("DESMONEDA"))
        Assert.False(funcion.DecimalPrincipal(Emp))
        ' The rate row is inserted only once, so repeated runs against the same database do not
        ' duplicate it.
        If Escalar("SELECT COUNT(*) FROM COTIZACION WHERE CODMONEDA = 1 AND CODEMPRESA = 1 AND FECHA = CAST('01/02/2030' AS DATETIME)") = 0 Then
            Ejecutar("INSERT INTO COTIZACION(FECHA, CODMONEDA, COTIZACION1VENTA, COTIZACION2VENTA, MONEDA1, MONEDA2, CODEMPRESA, CODUSUARIO, FECGRA) VALUES(@P0, 1, 7300.5, 1, 1, 1, 1, 1, GETDATE())", "01/02/2030")
        End If
        Dim cotizacion As DataTable = funcion.Moneda_Cotizacion(Emp, 1, "01/02/2030").Tables("Table")
        Assert.Equal(7300.5D, CDec(cotizacion.Rows(0)("COTIZACION1VENTA")))
        Assert.Equal(7300.5D, CDec(funcion.Moneda_Cotizacion2(Emp, "01/02/2030").Tables("Table").Rows(0)("Cotizacion1Venta")))
        ' A rate is found only for its exact date; the day after gives no rows.
        Assert.Equal(0, funcion.Moneda_Cotizacion(Emp, 1, "02/02/2030").Tables("Table").Rows.Count)
    End Sub

    <Fact>
    Public Sub Funcion_AccesoAlModuloYBotonesPermitidos()
        ' A non-zero result allows entry. User 1 and user 902 may both enter this module with 5 as
        ' the fourth argument.
        Assert.NotEqual(0, funcion.Entrar_OpciondeMenu(Usu, "Orden de Trabajo", Emp, 5))
        Assert.NotEqual(0, funcion.Entrar_OpciondeMenu(902, "Orden de Trabajo", Emp, 5))
        ' User 902 has permission rows only for 'Orden de Trabajo', so any other module gives 0.
        Assert.Equal(0, funcion.Entrar_OpciondeMenu(902, "Sucursal", Emp, 5))
        ' With 6 in place of 5, even user 1 is refused.
        Assert.Equal(0, funcion.Entrar_OpciondeMenu(Usu, "Orden de Trabajo", Emp, 6))

        Dim b = Enumerable.Range(0, 8).Select(Function(x) New Button).ToArray
        ' The eight buttons follow BOTON1 to BOTON8 of user 902's row. Buttons 3 and 8 are hidden
        ' because their flags were stored as 0.
        Assert.True(funcion.Otorgarpermisos_sin_reporte("Orden de Trabajo", 5, 902, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", b(0), b(1), b(2), b(3), b(4), b(5), b(6), b(7), Emp))
        Assert.Equal({True, True, False, True, True, True, True, False}, b.Select(Function(x) x.Visible))
        Dim mostrar As New Button
        ' With no row for the module, the report button is hidden and the call returns False.
        Assert.False(funcion.Otorgarpermisos_reportes("Sucursal", 5, 902, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", mostrar, Emp))
        Assert.False(mostrar.Visible)
        ' Only user 1 is granted this option; the limited user 902 is refused.
        Assert.True(funcion.Otorgarpermisos_("Cambiar Tecnico", 5, Usu, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Emp))
        Assert.False(funcion.Otorgarpermisos_("Cambiar Tecnico", 5, 902, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Emp))
    End Sub
#End Region

#Region "Auditoria"
    <Fact>
    Public Sub Auditoria_EntraEnLaTransaccionDelLlamadorYLeDevuelveSuComando()
        Dim codigo As String = Guid.NewGuid.ToString("N").Substring(0, 10)
        Dim sqlc As New SqlConnection
        Dim ser As New BD.ABD
        ser.Abrir(sqlc)
        Try
            Dim trans As SqlTransaction = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "Prueba")
            ' The command already holds its own query and parameter before the audit call, so the
            ' test can check that the audit leaves both usable.
            Dim cmd As New SqlCommand("SELECT COUNT(*) FROM AUDITORIATABLA WHERE CODIGO = @CODIGO", sqlc, trans)
            cmd.Parameters.AddWithValue("@CODIGO", codigo)
            ' The audit runs on the caller's command, and so inside its transaction.
            Call New SentAuditoria.Auditoria().InsertarTabla("Prueba", codigo, "DENTRO", 1, 0, 0, Usu, Emp, cmd)
            ' After writing its row, the audit gives the command back with the caller's
            ' CommandText.
            Assert.Equal("SELECT COUNT(*) FROM AUDITORIATABLA WHERE CODIGO = @CODIGO", cmd.CommandText)
            ' Inside the transaction, the audit row is already visible to the caller's own query.
            Assert.Equal(1, CInt(cmd.ExecuteScalar()))
            trans.Rollback("Prueba")
        Finally
            ser.Cerrar(sqlc)
        End Try
        ' After the rollback, a query on a separate connection finds no audit row. The audit was
        ' part of the rolled-back transaction.
        Assert.Equal(0, CInt(Escalar("SELECT COUNT(*) FROM AUDITORIATABLA WHERE CODIGO = @P0", codigo)))
    End Sub
#End Region
End Class

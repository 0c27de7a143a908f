Imports Servicios
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' The screens of the first commit doing their jobs, each worked through the form as its user works
''' it (Dialogos), against the SQL Server stand-in. The rows they need beyond the seed (codes 950 and
''' up) are added once; work orders go in through SentOrdenTrabajo.
''' </summary>
Public Class PantallasTests
    Private Shared preparado As Boolean

    Public Sub New()
        Principal.IniciarSesion()
        If preparado Then Return
        ' The technician 950 acts as the marker for the whole seed: when a previous run already
        ' left it in the database, none of the rows below are inserted again, so their fixed codes
        ' are never duplicated.
        If Consultar("SELECT COUNT(*) FROM OTTECNICO WHERE CODTECNICO = 950").Rows(0)(0) = 0 Then
            ' Each row comes after the rows whose codes it names: the client type, list and family
            ' before the client and products, and the country, department, city and zones in that
            ' order. Product 950 gets no PRECIO row, 951 and 952 get list prices of 1000 and 500,
            ' and only those two get stock (9) at branch 1. Zones 950 and 951 share the city 950.
            For Each sql As String In {
                "INSERT INTO OTTECNICO(CODTECNICO, NUMTECNICO, DESTECNICO, RECEPCION, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(950, 'R950', 'RECEPCIONISTA', 1, 1, 1, GETDATE())",
                "INSERT INTO OTTECNICO(CODTECNICO, NUMTECNICO, DESTECNICO, RECEPCION, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(951, 'T951', 'TECNICO TALLER', 0, 1, 1, GETDATE())",
                "INSERT INTO TIPOCLIENTE(CODTIPOCLIENTE, NUMTIPOCLIENTE, DESTIPOCLIENTE, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(950, '950', 'MOSTRADOR', 1, 1, GETDATE())",
                "INSERT INTO TIPOLISTA(CODLISTA, NUMLISTA, DESLISTA, CODMONEDA, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(950, '950', 'TALLER', 1, 1, 1, GETDATE())",
                "INSERT INTO FAMILIA(CODFAMILIA, NUMFAMILIA, DESFAMILIA, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(950, '950', 'REPUESTOS', 1, 1, GETDATE())",
                "INSERT INTO CLIENTES(CODCLIENTE, NUMCLIENTE, APELLIDO, NOMBRE, TELEFONO, MAYORISTA, CLIENTEEXENTO, CODLISTA, CODTIPOCLIENTE, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(950, 'C950', 'GOMEZ', 'ANA', '021 600', 0, 0, 950, 950, 1, 1, GETDATE())",
                "INSERT INTO PRODUCTOS(CODPRODUCTO, CODIGOBARRA, DESPRODUCTO, CODIVA, CODFAMILIA, CODMONEDA, ACTUALIZARSTOCK, PRODUCTOACTIVO, ULTIMOCOSTO, COSTOPP, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(950, 'P950', 'TELEVISOR', 1, 950, 1, 1, 1, 1000, 900, 1, 1, GETDATE())",
                "INSERT INTO PRODUCTOS(CODPRODUCTO, CODIGOBARRA, DESPRODUCTO, CODIVA, CODFAMILIA, CODMONEDA, ACTUALIZARSTOCK, PRODUCTOACTIVO, ULTIMOCOSTO, COSTOPP, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(951, 'P951', 'CONTROL REMOTO', 1, 950, 1, 1, 1, 50, 45, 1, 1, GETDATE())",
                "INSERT INTO PRECIO(CODPRODUCTO, CODLISTA, CODTIPOCLIENTE, CODMONEDA, PRECIOVENTA, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(951, 950, 950, 1, 1000, 1, 1, GETDATE())",
                "INSERT INTO PRODUCTOS(CODPRODUCTO, CODIGOBARRA, DESPRODUCTO, CODIVA, CODFAMILIA, CODMONEDA, ACTUALIZARSTOCK, PRODUCTOACTIVO, ULTIMOCOSTO, COSTOPP, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(952, 'P952', 'FUENTE', 1, 950, 1, 0, 1, 400, 380, 1, 1, GETDATE())",
                "INSERT INTO PRECIO(CODPRODUCTO, CODLISTA, CODTIPOCLIENTE, CODMONEDA, PRECIOVENTA, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(952, 950, 950, 1, 500, 1, 1, GETDATE())",
                "INSERT INTO PRODUCTOSUCURSAL(CODPRODUCTO, CODSUCURSAL, CANTIDAD, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(952, 1, 9, 1, 1, GETDATE())",
                "INSERT INTO PRODUCTOSUCURSAL(CODPRODUCTO, CODSUCURSAL, CANTIDAD, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(951, 1, 9, 1, 1, GETDATE())",
                "INSERT INTO MOTIVO_FALLA(CODMOTIVO_FALLA, NUMMOTIVO_FALLA, DESMOTIVO_FALLA, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(950, 'F950', 'SIN IMAGEN', 1, 1, GETDATE())",
                "INSERT INTO PAIS(CODPAIS, NUMPAIS, DESPAIS, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(950, '950', 'PARAGUAY', 1, 1, GETDATE())",
                "INSERT INTO DEPARTAMENTO(CODDEPARTAMENTO, NUMDEPARTAMENTO, CODPAIS, DESDEPARTAMENTO, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(950, '950', 950, 'CENTRAL', 1, 1, GETDATE())",
                "INSERT INTO CIUDAD(CODCIUDAD, NUMCIUDAD, CODDEPARTAMENTO, DESCIUDAD, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(950, '950', 950, 'LUQUE', 1, 1, GETDATE())",
                "INSERT INTO ZONA(CODZONA, NUMZONA, DESZONA, CODCIUDAD, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(950, '950', 'ESTE', 950, 1, 1, GETDATE())",
                "INSERT INTO ZONA(CODZONA, NUMZONA, DESZONA, CODCIUDAD, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(951, '951', 'OESTE', 950, 1, 1, GETDATE())"}
                Consultar(sql)
            Next
            ' The rate of the day, which a return of materials takes.
            Consultar("INSERT INTO COTIZACION(FECHA, CODMONEDA, COTIZACION1VENTA, COTIZACION2VENTA, MONEDA1, MONEDA2, CODEMPRESA, CODUSUARIO, FECGRA) VALUES(@P0, 1, 1, 1, 1, 1, 1, 1, GETDATE())", Hoy)
        End If
        ' The flag is set only once the seeding block has run, so a throwing insert leaves it
        ' False.
        preparado = True
    End Sub

    ''' <summary>
    ''' The string form follows the current culture, and the same text is used both as order dates
    ''' and as the rate date seeded above, so a rate exists for every order made today.
    ''' </summary>
    Private Shared Function Hoy() As String
        Return Now.ToShortDateString
    End Function

    ''' <summary>
    ''' A new work order of the client (950) for the product (950) (its number, then its key), solved
    ''' with two units of P951 at 1.100 when asked.
    ''' </summary>
    Private Shared Function NuevaOrden(ByVal solucionada As Boolean, Optional ByVal cliente As Long = 950, Optional ByVal producto As Long = 950) As Long()
        ' The order's number and key are assigned inside Insertar, so a 12-character hex piece of
        ' a new GUID is used as the ESN; the order is then found again by that ESN alone.
        Dim ot As New SentOrdenTrabajo.OrdenTrabajo, esn As String = Guid.NewGuid.ToString("N").Substring(0, 12)
        Dim problemas As New DataTable, solucion As New DataTable
        problemas.Columns.Add("DESCRIPCION") : problemas.Rows.Add("NO ENCIENDE")
        ' The cliente and producto parameters go in the 4th and 20th arguments. Every other
        ' argument is fixed, and Assert.True requires Insertar to report success.
        Assert.True(ot.Insertar(Hoy, Hoy, 951, cliente, "SONY", "X1", esn, 0, "", problemas, "1", 1, 2, 1, 1, Hoy, "09:00:00", Hoy, "18:00:00", producto, 951, 0, "0", ""))
        Dim orden As DataRow = Consultar("SELECT NUMOT, CODOT FROM OTCABECERA WHERE ESN = @P0", esn).Rows(0)
        If solucionada Then
            ' Columns added without a type hold text, so every value below is given as a string.
            ' The tree test later reads "1.100" back as "Precio 1100,00", so the dot is taken as a
            ' group separator.
            For Each c As String In {"DESCRIPCION", "CODPRODUCTO", "CODMONEDA", "PRECIO", "CANTIDAD", "PORCENTAJEIVA"}
                solucion.Columns.Add(c)
            Next
            ' Two units at 1.100 make 2.200, which is the "2200" passed as the total to
            ' InsertarSolucion.
            solucion.Rows.Add("CAMBIO DE CONTROL", "951", "1", "1.100", "2", "10")
            Assert.True(ot.InsertarSolucion(orden("CODOT"), "1", 2, solucion, Hoy, Hoy, 951, 950, 1, 1, 1, "2200", Hoy, "SE CAMBIA EL CONTROL", 951, 1D, 1D))
        End If
        ' Index 0 is the number a user types on the screens; index 1 is the key the SQL checks
        ' use. Both come out of the DataRow as Object and are narrowed to Long by the Long()
        ' return type.
        Return {orden("NUMOT"), orden("CODOT")}
    End Function

    ''' <summary>
    ''' Only the columns that the authorization and closing tests check for DBNull are read.
    ''' </summary>
    Private Shared Function Orden(ByVal cod As Long) As DataRow
        Return Consultar("SELECT CODPRESUPUESTO, FECHAAUTORI, FECHARECHAZADO, FECHAFIN, FECHACIERRE FROM OTCABECERA WHERE CODOT = @P0", cod).Rows(0)
    End Function

    <Fact>
    Public Sub Recepcion_GrabaDosLineasLasImprimeYSinClienteNoGraba()
        Dim f As Recepcion = Abrir(New Recepcion)
        Escribir(f.txtTipoComprobante, "REC")
        ' The number is read right after the voucher type is typed, before anything is saved, so
        ' the refused save can be checked against it.
        Dim numero As String = f.lblNumero.Text
        Escribir(f.txtTecnico, "R950")
        f.txtContacto.Text = "MARIA"
        For Each linea In {({"P950", "NO ENCIENDE"}), ({"P951", "TECLAS ROTAS"})}
            Escribir(f.txtProducto, linea(0))
            f.txtCantidad.Text = "2"
            f.txtFalla.Text = linea(1)
            f.txtObservacion.Text = "CAJA"
            Intro(f.txtObservacion)
        Next
        ' A product typed and not picked in the grid deletes no line.
        Escribir(f.txtProducto, "P950")
        ' An empty result means Borrar2 asked no question at all, even with Yes ready as the
        ' answer.
        Assert.Empty(Responder(Sub() Disparar(f.Borrar2, "Click"), DialogResult.Yes))
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese un Cliente", Aviso())
        ' No header under the number shown proves that the refused save stored nothing.
        Assert.Equal(0, Consultar("SELECT * FROM OTRECEPCION WHERE NUMRECEPCION = @P0", numero).Rows.Count)

        Escribir(f.txtCliente, "C950")
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", Aviso())
        ' The header is joined to its lines and their products, and the lines are ordered by LINEA
        ' so the order of entry is checked too. The filter on client 950 and contact MARIA
        ' confirms that the second save took both.
        Dim lineas As DataTable = Consultar("SELECT P.DESPRODUCTO, D.CANTIDAD, D.FALLA FROM OTRECEPCION R INNER JOIN OTRECEPCIONDETALLE D ON D.CODRECEPCION = R.CODRECEPCION INNER JOIN PRODUCTOS P ON P.CODPRODUCTO = D.CODPRODUCTO WHERE R.NUMRECEPCION = @P0 AND R.CODCLIENTE = 950 AND R.CONTACTO = 'MARIA' ORDER BY D.LINEA", numero)
        ' CInt drops the decimals the quantity column may carry, so each line reads as, for
        ' example, "TELEVISOR 2 NO ENCIENDE".
        Assert.Equal({"TELEVISOR 2 NO ENCIENDE", "CONTROL REMOTO 2 TECLAS ROTAS"}, lineas.Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & CInt(r(1)) & " " & r(2)))

        f.cmdReporte.PerformClick()
        ' The report's data is taken from the viewer form Ver; in its Detalle table, Campo2
        ' carries the product description.
        Dim impreso As DataSet = CType(Ver.MyCrystalReportViewer1.ReportSource, ReportDocument).DataSource
        Assert.Equal({"TELEVISOR", "CONTROL REMOTO"}, impreso.Tables("Detalle").Rows.Cast(Of DataRow).Select(Function(r) r("Campo2").ToString))
        Ver.Close()
        ' Modified with a line picked and saved, the reception is read again with its lines.
        Responder(AddressOf f.cmdModificar.PerformClick, DialogResult.Yes)
        ' Row 0 is left picked in the grid when Grabar runs; the check below shows the save still
        ' keeps both lines.
        ClicCelda(f.dgDetalle, 0, 0)
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", Aviso())
        ' After the save, moving to the last record asks nothing and reloads the grid, which still
        ' has both lines.
        Assert.Empty(Responder(AddressOf f.cmdUltimo.PerformClick))
        Assert.Equal(2, CType(f.dgDetalle.DataSource, DataTable).Rows.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub OrdenTrabajoSolucion_GrabaLaSolucionDeUnaOrdenYSuTotal()
        Dim o As Long() = NuevaOrden(False)
        ' The order key is set in the initializer, before the form is opened, so the screen opens
        ' on that order.
        Dim f As OrdenTrabajoSolucion = Abrir(New OrdenTrabajoSolucion With {.codOrdenTrabajo = o(1)})
        f.cmdModificar.PerformClick()
        f.Fecha5.Text = Hoy()
        ' No quantity is typed for P952, yet it is saved with quantity 1. Its list price of 500
        ' with 10% IVA shows as 550.
        Escribir(f.TxtProducto, "P952")
        Intro(f.TxtMoneda1)
        ' The product brings its description, currency, IVA and the client's price with IVA (1.100);
        ' added again, it replaces its own line.
        For Each cantidad In {"1", "2"}
            Escribir(f.TxtProducto, "P951")
            f.TxtMoneda4.Text = cantidad
            Intro(f.TxtMoneda1)
        Next
        ' Once P951 is added a second time with quantity 2, only its replacing line is saved.
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", f.WinPopup1.WinPopupMensaje)
        f.Close()
        Dim solucion As DataTable = New SentOrdenTrabajo.OrdenTrabajo().DsRecorrerSolucion(o(1))
        Assert.Equal({"FUENTE 550 1", "CONTROL REMOTO 1100 2"}, solucion.Rows.Cast(Of DataRow).Select(Function(r) r("DESCRIPCION").ToString.Trim & " " & CInt(r("PRECIO")) & " " & CInt(r("CANTIDAD"))))
        ' The total is 550 × 1 + 1100 × 2 = 2750.
        Assert.Equal(2750D, CDec(Consultar("SELECT TOTALOT FROM OTCABECERA WHERE CODOT = @P0", o(1)).Rows(0)(0)))
    End Sub

    ' An emptied quantity lets the product's line go on to its price (the comparison with the stock
    ' passes the empty box), where adding the line answers "Ingrese una cantidad"; the lines stay.
    <Fact>
    Public Sub OrdenTrabajoSolucion_CantidadVaciaPideUnaCantidadYConservaLasLineas()
        ' A solved order starts with one line (CAMBIO DE CONTROL), the line that has to survive
        ' the refused add.
        Dim o As Long() = NuevaOrden(True)
        Dim f As OrdenTrabajoSolucion = Abrir(New OrdenTrabajoSolucion With {.codOrdenTrabajo = o(1)})
        Responder(AddressOf f.cmdModificar.PerformClick, DialogResult.Yes)
        Escribir(f.TxtProducto, "P951")
        f.TxtMoneda4.Text = ""
        Intro(f.TxtMoneda4)
        ' Validated is raised directly so that the quantity box's check on the empty text runs
        ' before the add.
        Disparar(f.TxtMoneda4, "Validated")
        Intro(f.TxtMoneda1)
        Assert.Equal("Ingrese una cantidad", f.WinPopup1.WinPopupMensaje)
        ' Only the order's existing solution line remains; nothing was added.
        Assert.Equal(1, CType(f.dgDetalle.DataSource, DataTable).Rows.Count)
        f.Close()
    End Sub

    ' On a date with no rate Grabar asks for one, saves nothing and keeps the lines; once the date
    ' has its rate, Grabar saves them.
    <Fact>
    Public Sub OrdenTrabajoSolucion_SinCotizacionDeLaFechaNoGrabaHastaQueSeCargue()
        Dim o As Long() = NuevaOrden(False), fecha As New Date(2021, 2, 1)
        Consultar("UPDATE OTCABECERA SET FECHAMOVIMIENTO = @P0 WHERE CODOT = @P1", fecha, o(1))
        Dim f As OrdenTrabajoSolucion = Abrir(New OrdenTrabajoSolucion With {.codOrdenTrabajo = o(1)})
        f.cmdModificar.PerformClick()
        f.Fecha5.Text = Hoy()
        Escribir(f.TxtProducto, "P951")
        f.TxtMoneda4.Text = "2"
        Intro(f.TxtMoneda1)
        f.cmdGrabar.PerformClick()
        Assert.Equal("No existe una cotización cargada para la fecha 01/02/2021 , por favor ingrese una", f.WinPopup1.WinPopupMensaje)
        ' The button still reads "&Grabar Mod.", the grid still holds its line and the database
        ' holds no solution line: the screen stays in modification mode.
        Assert.Equal({"&Grabar Mod.", "1", "0"}, {f.cmdGrabar.Text, CStr(CType(f.dgDetalle.DataSource, DataTable).Rows.Count), CStr(New SentOrdenTrabajo.OrdenTrabajo().DsRecorrerSolucion(o(1)).Rows.Count)})
        Consultar("INSERT INTO COTIZACION(FECHA, CODMONEDA, COTIZACION1VENTA, COTIZACION2VENTA, MONEDA1, MONEDA2, CODEMPRESA, CODUSUARIO, FECGRA) VALUES(@P0, 1, 1, 1, 1, 1, 1, 1, GETDATE())", fecha)
        ' The second Grabar belongs to the same modification and needs no new Modificar.
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", f.WinPopup1.WinPopupMensaje)
        f.Close()
        Assert.Equal(1, New SentOrdenTrabajo.OrdenTrabajo().DsRecorrerSolucion(o(1)).Rows.Count)
    End Sub

    ' On the seed's price list, client type, family and brand: a client and a product made in their
    ' screens as the menu opens them go into a solution line with the list's price (1.000 with IVA),
    ' and the order is listed by Informes › OT › Por Fecha.
    <Fact>
    Public Sub ClienteYProductoNuevos_SolucionConElPrecioDeLaListaEInformePorFecha()
        ' The default instance of the MDI form is used so that its menu items open their screens
        ' as its children.
        Dim m As MDIServicios = Global.Servicios.My.MyProject.Forms.MDIServicios
        m.Show()
        ' DoEvents lets the opened child show and become active before ActiveMdiChild is read.
        ' Each call site narrows the returned Form to the screen it expects.
        Dim menu = Function(item As ToolStripMenuItem) As Form
                       item.PerformClick()
                       Application.DoEvents()
                       Return m.ActiveMdiChild
                   End Function
        Dim cli As Cliente = menu(m.ClienteToolStripMenuItem)
        cli.cmdNuevo.PerformClick()
        ' Fields are reached by control name, so renaming a control breaks these lines.
        cli.Controls("NUMCLIENTE").Text = "C940" : cli.Controls("APELLIDO").Text = "ROJAS"
        cli.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese una Lista de Precios", Aviso())
        ' List 1 and client type 1 are the seed's, not the 950 rows added above.
        Escribir(cli.Controls("CODLISTA"), "1")
        Escribir(cli.Controls("CODTIPOCLIENTE"), "1")
        cli.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", Aviso())
        Dim pro As Producto = menu(m.ProductoToolStripMenuItem)
        pro.cmdNuevo.PerformClick()
        pro.Controls("CODIGOBARRA").Text = "P940" : pro.Controls("DESPRODUCTO").Text = "PARLANTE"
        For Each campo In {"CODMARCA", "CODFAMILIA", "CODMONEDA", "CODLISTA", "CODIVA"}
            Escribir(pro.Controls(campo), If(campo = "CODIVA", "10", "1"))
        Next
        ' A price of 1000 with IVA 10 is the 1.100 the solution screen shows for P940.
        pro.Controls("PRECIOVENTA").Text = "1000"
        pro.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", Aviso())
        ' Each table is filtered to a single row, so the cross join gives exactly one row holding
        ' both new keys.
        Dim codigos As DataRow = Consultar("SELECT C.CODCLIENTE, P.CODPRODUCTO FROM CLIENTES C, PRODUCTOS P WHERE C.NUMCLIENTE = 'C940' AND P.CODIGOBARRA = 'P940'").Rows(0)
        Dim o As Long() = NuevaOrden(False, codigos(0), codigos(1))

        Dim f As OrdenTrabajoSolucion = menu(m.SoluciónDeOrdenDeTrabajoToolStripMenuItem)
        ' The order made just before is the last one, so Ultimo opens it.
        f.cmdUltimo.PerformClick()
        f.cmdModificar.PerformClick()
        f.Fecha5.Text = Hoy()
        Escribir(f.TxtProducto, "P940")
        Assert.Equal({"PARLANTE", "1.100"}, {f.TextBox6.Text, f.TxtMoneda1.Text})
        f.TxtMoneda4.Text = "1"
        Intro(f.TxtMoneda1)
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", f.WinPopup1.WinPopupMensaje)
        ' One unit at 1.100 gives a total of 1100.
        Assert.Equal(1100D, CDec(Consultar("SELECT TOTALOT FROM OTCABECERA WHERE CODOT = @P0", o(1)).Rows(0)(0)))

        Dim r As RangoOrdenTrabajoFecha = menu(m.PorFechaToolStripMenuItem)
        ' The boxes are taken by their position in the form's Controls order, so reordering that
        ' form's controls changes which boxes receive C940.
        Dim cajas As List(Of TextBox) = r.Controls.OfType(Of TextBox)().ToList()
        Escribir(cajas(8), "C940") : Escribir(cajas(9), "C940")
        Disparar(r.cmdMostrar, "Click")
        ' Last picks the viewer opened most recently by Mostrar.
        Dim visor As VerInformes = Application.OpenForms.OfType(Of VerInformes)().Last()
        ' The viewer's first inner control exposes the report text, in which each order appears
        ' with its number after "Campo6: ".
        Assert.Contains("Campo6: " & o(0), visor.MyCrystalReportViewer1.Controls(0).Text)
        visor.Close()
        For Each hija As Form In m.MdiChildren
            hija.Close()
        Next
        ' The window goes with the test, so that the start (StartTests) runs its own.
        Global.Servicios.My.MyProject.Forms.MDIServicios = Nothing
    End Sub

    <Fact>
    Public Sub AutorizacionOrdenTrabajo_AutorizaUnaOrdenYRechazaOtra()
        ' Both orders are solved, so each of them has a budget line the authorization screen can
        ' act on.
        Dim autorizada As Long() = NuevaOrden(True), rechazada As Long() = NuevaOrden(True)
        Dim f As AutorizacionOrdenTrabajo = Abrir(New AutorizacionOrdenTrabajo)
        ' The 5th column of the grid is Autorizar, the 6th Rechazar.
        For Each paso In {({autorizada(0), 4L}), ({rechazada(0), 5L})}
            ' Typing the order's number makes row 0 of the grid that order, which is the row the
            ' click below marks.
            Escribir(f.TextBox4, paso(0))
            ClicCelda(f.dgDetalle, 0, paso(1))
            Assert.Equal({"Está seguro de realizar este proceso?"}, Responder(AddressOf f.cmdProcesar.PerformClick, DialogResult.Yes))
            Assert.Equal("Proceso realizado correctamente", Aviso())
        Next
        f.Close()
        Dim a As DataRow = Orden(autorizada(1)), r As DataRow = Orden(rechazada(1))
        ' An authorized order gets both an authorization date and a CODPRESUPUESTO, and no
        ' rejection date.
        Assert.False(IsDBNull(a("FECHAAUTORI")) OrElse IsDBNull(a("CODPRESUPUESTO")))
        Assert.True(IsDBNull(a("FECHARECHAZADO")))
        Assert.False(IsDBNull(r("FECHARECHAZADO")))
        ' The rejected order gets only the rejection date.
        Assert.True(IsDBNull(r("FECHAAUTORI")) AndAlso IsDBNull(r("CODPRESUPUESTO")))
    End Sub

    <Fact>
    Public Sub CierreOrdenTrabajo_FinalizaYEntrega()
        Dim o As Long() = NuevaOrden(True), ot As New SentOrdenTrabajo.OrdenTrabajo
        ' Here the authorization goes through the class rather than its screen: the first row of
        ' its authorization table is marked and passed to Autorizacion, because closing acts on an
        ' authorized order.
        Dim autorizar As DataTable = ot.DsRecorrerAutorizacion(o(1))
        autorizar.Rows(0)("AUTORIZADO") = 1
        Assert.True(ot.Autorizacion(autorizar, 950, 1, 1))
        Dim f As CierreOrdenTrabajo = Abrir(New CierreOrdenTrabajo)
        Escribir(f.TextBox4, o(0))
        ' Entregado (6th column) marks the order finished too.
        ClicCelda(f.dgDetalle, 0, 5)
        Assert.Equal({"Está seguro de realizar este proceso?"}, Responder(AddressOf f.cmdProcesar.PerformClick, DialogResult.Yes))
        Assert.Equal("Proceso realizado correctamente", Aviso())
        f.Close()
        ' A single Entregado click fills both FECHAFIN and FECHACIERRE.
        Assert.False(IsDBNull(Orden(o(1))("FECHAFIN")) OrElse IsDBNull(Orden(o(1))("FECHACIERRE")))
    End Sub

    <Fact>
    Public Sub OrdenTrabajoConsulta_ArmaElArbolDelRangoYRechazaUnRangoInvertido()
        ' A solved order makes the tree show a Soluciones branch with its line.
        Dim o As Long() = NuevaOrden(True)
        Dim f As OrdenTrabajoConsulta = Abrir(New OrdenTrabajoConsulta)
        ' Consultar opens the panel of ranges (branch and date default to the session's and today).
        f.cmdConsultar.PerformClick()
        ' The range from o+1 to o is inverted, for example 12 to 11, which the screen refuses
        ' before building any node.
        f.TextBox5.Text = o(0) + 1 : f.TextBox6.Text = o(0)
        f.cmdMostrar.PerformClick()
        Assert.Equal("El Hasta no puede ser menor al desde. Favor Verifique....", Aviso())
        Assert.Equal(0, f.TDetalle.Nodes.Count)

        f.TextBox5.Text = o(0)
        f.cmdMostrar.PerformClick()
        Dim textos As New List(Of String)
        ' The lambda is declared before it is assigned so that it can call itself. It walks
        ' depth-first with each parent before its children, so textos(0) is the order's root node
        ' and the rest follow in tree order.
        Dim recorrer As Action(Of TreeNodeCollection) = Sub(nodos)
                                                            For Each n As TreeNode In nodos
                                                                textos.Add(n.Text) : recorrer(n.Nodes)
                                                            Next
                                                        End Sub
        recorrer(f.TDetalle.Nodes)
        ' The range from o to o holds a single order, hence a single root node.
        Assert.Equal(1, f.TDetalle.Nodes.Count)
        f.Close()
        Assert.Contains("/" & o(0) & " - Técnico TECNICO TALLER - Cliente GOMEZ ANA", textos(0))
        ' The price 1100 shows with a decimal comma and no group separator, and an order with no
        ' labour lines says so in its own node.
        Assert.Equal({"- Problemas -", "NO ENCIENDE", "- Soluciones -", "Moneda 1 - IVA 10,00 - Precio 1100,00 - CAMBIO DE CONTROL", "- Mano de obra no cargada -"}, textos.Skip(1))
    End Sub

    <Fact>
    Public Sub DevolucionMateriales_DevuelveParteDelPedidoYNoMasDeLoPedido()
        Dim o As Long() = NuevaOrden(False)
        ' The next free key is taken as MAX + 1, or 1 on an empty table, and it is used as both
        ' key and number of the request.
        Dim pedido As Long = Consultar("SELECT ISNULL(MAX(CODOTPEDIDO), 0) + 1 FROM OTPEDIDOCABECERA").Rows(0)(0)
        Consultar("INSERT INTO OTPEDIDOCABECERA(CODOTPEDIDO, NUMOTPEDIDO, CODOT, CODCOMPROBANTE, CODSUCURSAL, CODTECNICO, FECHAMOV, CODMONEDA, COTIZACION1, COTIZACION2, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(@P0, @P0, @P1, 5, 1, 951, GETDATE(), 1, 1, 1, 1, 1, GETDATE())", pedido, o(1))
        ' The request asks for 5 units of P951 and 1 of P950; the 5 is the ceiling for the return
        ' tested below.
        Consultar("INSERT INTO OTPEDIDODETALLE(CODOTPEDIDO, LINEA, CODPRODUCTO, CANTIDAD, COSTOULTIMO, COSTOPP, PORCENTAJEIVA, CODMONEDA, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(@P0, 1, 951, 5, 50, 45, 10, 1, 1, 1, GETDATE())", pedido)
        Consultar("INSERT INTO OTPEDIDODETALLE(CODOTPEDIDO, LINEA, CODPRODUCTO, CANTIDAD, COSTOULTIMO, COSTOPP, PORCENTAJEIVA, CODMONEDA, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(@P0, 2, 950, 1, 1000, 900, 10, 1, 1, 1, GETDATE())", pedido)
        Dim f As DevolucionMateriales = Abrir(New DevolucionMateriales)
        f.cmdNuevo.PerformClick()
        Escribir(f.TextBox2, "DM")
        Escribir(f.TextBox4, pedido)
        Escribir(f.TextBox6, "P951")
        ' Picking P951 fills the quantity with the 5,00 requested.
        Assert.Equal("5,00", f.TxtMoneda3.Text)
        ' The add button checks the quantity as Enter does.
        f.TxtMoneda3.Text = "6,00"
        Disparar(f.Volcar2, "Click")
        Assert.Equal("La cantidad devuelta excede a la pedida", Aviso())
        ' The refused line never reaches the grid, which is still without a data source.
        Assert.Null(f.dgDetalle.DataSource)
        Intro(f.TxtMoneda3)
        Assert.Equal("La cantidad devuelta excede a la pedida", Aviso())
        Assert.Null(f.dgDetalle.DataSource)

        f.TxtMoneda3.Text = "2"
        Intro(f.TxtMoneda3)
        ' A return of 2 out of 5 is accepted; Grabar then offers to print, and No is the answer.
        Assert.Equal({"Desea imprimir este Comprobante"}, Responder(AddressOf f.cmdGrabar.PerformClick, DialogResult.No))

        ' Modified with a line picked and saved: the next record read shows its lines.
        Dim lineas As DataTable = f.dgDetalle.DataSource
        Responder(AddressOf f.cmdModificar.PerformClick, DialogResult.Yes)
        ClicCelda(f.dgDetalle, 0, 0)
        Assert.Equal({"Desea imprimir este Comprobante"}, Responder(AddressOf f.cmdGrabar.PerformClick, DialogResult.No))
        Assert.Empty(Responder(AddressOf f.cmdUltimo.PerformClick))
        ' The picked line was saved and is shown again as one line.
        Assert.Equal(1, lineas.Rows.Count)
        ' A material typed and not picked in the grid deletes no line; a line changed and then
        ' cancelled shows as saved again.
        Responder(AddressOf f.cmdModificar.PerformClick, DialogResult.Yes)
        Escribir(f.TextBox6, "P950")
        Assert.Empty(Responder(Sub() Disparar(f.Borrar2, "Click"), DialogResult.Yes))
        Assert.Equal(1, lineas.Rows.Count)
        ClicCelda(f.dgDetalle, 0, 0)
        f.TxtMoneda3.Text = "1"
        Intro(f.TxtMoneda3)
        ' Changing the picked line writes into the grid's table at once.
        Assert.Equal(1D, CDec(lineas.Rows(0)("CANTIDAD")))
        f.cmdCancelar.PerformClick()
        ' Cancelar restores the saved quantity of 2 in that same table.
        Assert.Equal(2D, CDec(lineas.Rows(0)("CANTIDAD")))
        f.Close()
        Dim devuelto As DataTable = Consultar("SELECT D.CODPRODUCTO, D.CANTIDAD FROM OTDEVOLUCIONCABECERA C INNER JOIN OTDEVOLUCIONDETALLE D ON D.CODOTDEVOLUCION = C.CODOTDEVOLUCION WHERE C.CODOTPEDIDO = @P0", pedido)
        Assert.Equal(1, devuelto.Rows.Count)
        ' Only one return line was stored: P951 with 2 units, not the 1 typed before Cancelar.
        Assert.Equal({951D, 2D}, {CDec(devuelto.Rows(0)(0)), CDec(devuelto.Rows(0)(1))})
    End Sub

    <Fact>
    Public Sub OrdenDeTesteoYTesteo_GrabanUnaOrdenYSusResultados()
        Dim o As OrdenDeTesteo = Abrir(New OrdenDeTesteo)
        Escribir(o.txtTipoComprobante, "OTE")
        Dim numero As String = o.lblNumero.Text
        Escribir(o.txtTecnico, "T951")
        ' The end date is set 20 days ahead of today, in the culture's short format.
        o.txt_fechaFin.Text = Now.AddDays(20).ToShortDateString
        Escribir(o.txtProducto, "P950")
        o.txtCantidad.Text = "3"
        o.txtObservacion.Text = "LOTE A"
        Intro(o.txtObservacion)
        ' A product typed and not picked in the grid deletes no line.
        Escribir(o.txtProducto, "P951")
        Assert.Empty(Responder(Sub() Disparar(o.Borrar2, "Click"), DialogResult.Yes))
        Escribir(o.txtProducto, "P951")
        o.txtCantidad.Text = "1"
        ' Enter in the observation box adds the line, as it did for P950 above.
        Intro(o.txtObservacion)
        o.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", Aviso())
        o.Close()
        ' The number read before saving, together with voucher 3, picks out this order.
        Dim cod As Long = Consultar("SELECT CODTESTEO FROM TESTEO WHERE NUMTESTEO = @P0 AND CODCOMPROBANTE = 3", numero).Rows(0)(0)
        ' Lines come back in entry order: 3 units of P950, then 1 of P951.
        Assert.Equal({3D, 1D}, Consultar("SELECT CANTIDADASIGNADA FROM TESTEODETALLE WHERE CODTESTEO = @P0 ORDER BY LINEA", cod).Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))))

        ' Testeo: the last order, which has no results yet; two units pass and one fails.
        Dim t As Testeo = Abrir(New Testeo)
        t.cmdUltimo.PerformClick()
        Assert.Equal(numero, t.lblNumero.Text)
        For Each resultado In {({"9", "OK", "", ""}), ({"2", "OK", "", ""}), ({"1", "FALLA", "F950", "NO ENCIENDE"})}
            Escribir(t.txtProducto, "P950")
            Escribir(t.txtCantidad, resultado(0))
            t.cb_estado.SelectedItem = resultado(1)
            If resultado(2) <> "" Then Escribir(t.txt_motivo, resultado(2))
            t.txtObservacion.Text = resultado(3)
            Intro(t.txtObservacion)
        Next
        ' A line picked in the grid shows in the entry and is deleted.
        ClicCelda(t.dgDetalle, 0, 0)
        ' Picking row 0 loads its quantity, 9, back into the entry boxes.
        Assert.Equal("9", t.txtCantidad.Text)
        Assert.Equal({"Desea eliminar este detalle?"}, Responder(Sub() Disparar(t.Borrar2, "Click"), DialogResult.Yes))
        t.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", Aviso())
        t.Close()
        Dim resultados As DataTable = Consultar("SELECT CANTIDAD, ESTADO, ISNULL(CODMOTIVO_FALLA, 0) FROM TESTEODETALLE_OBS WHERE CODTESTEO = @P0 ORDER BY LINEA", cod)
        ' Each row reads as quantity, ESTADO and failure code, with ISNULL turning a missing
        ' failure into 0.
        Assert.Equal({"2 0 0", "1 1 950"}, resultados.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0)) & " " & r(1) & " " & r(2)))
        Assert.False(IsDBNull(Consultar("SELECT FECHATESTEO FROM TESTEO WHERE CODTESTEO = @P0", cod).Rows(0)(0)))
        ' Reopened, the failed line still shows its ESTADO 1.
        t = Abrir(New Testeo)
        t.cmdUltimo.PerformClick()
        ' Column 4 of the grid holds ESTADO, read back for each line.
        Assert.Equal({"0", "1"}, {t.dgDetalle(0, 4).ToString, t.dgDetalle(1, 4).ToString})
        t.Close()

        ' The order, once tested, keeps its lines when modified; a line picked and saved leaves none
        ' picked, so the order is shown again with its lines.
        o = Abrir(New OrdenDeTesteo)
        o.cmdCancelar.PerformClick()
        o.cmdUltimo.PerformClick()
        Assert.Equal(numero, o.lblNumero.Text)
        Responder(AddressOf o.cmdModificar.PerformClick, DialogResult.Yes)
        ' The line is picked, its quantity changed to 5 and added again, then picked once more
        ' before saving.
        ClicCelda(o.dgDetalle, 0, 0)
        o.txtCantidad.Text = "5"
        Intro(o.txtObservacion)
        ClicCelda(o.dgDetalle, 0, 0)
        o.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", Aviso())
        Assert.Equal(3D, CDec(Consultar("SELECT CANTIDADASIGNADA FROM TESTEODETALLE WHERE CODTESTEO = @P0 AND LINEA = 1", cod).Rows(0)(0)))
        Assert.Empty(Responder(AddressOf o.cmdUltimo.PerformClick))
        Assert.Equal(2, CType(o.dgDetalle.DataSource, DataTable).Rows.Count)
        o.Close()
    End Sub

    ' Tab in the product goes on to the quantity, not into the detail grid (under Mono an empty grid
    ' keeps Tab and Enter and throws when it loses the focus).
    <Fact>
    Public Sub RecepcionOrdenDeTesteoYTesteo_TabDelProductoPasaALaCantidad()
        Dim o As OrdenDeTesteo = Abrir(New OrdenDeTesteo), t As Testeo = Abrir(New Testeo), r As Recepcion = Abrir(New Recepcion)
        ' The arguments step forward through tab stops, into nested containers and without
        ' wrapping, as Tab does.
        o.SelectNextControl(o.txtProducto, True, True, True, False)
        t.SelectNextControl(t.txtProducto, True, True, True, False)
        r.SelectNextControl(r.txtProducto, True, True, True, False)
        Assert.Equal({"txtCantidad", "txtCantidad", "txtCantidad"}, {o.ActiveControl.Name, t.ActiveControl.Name, r.ActiveControl.Name})
        o.Close() : t.Close() : r.Close()
    End Sub

    <Fact>
    Public Sub Sucursal_GrabaNavegaYNoPerteneceASiMisma()
        Dim f As Sucursal = Abrir(New Sucursal)
        ' The screen opens on branch 1.
        Assert.Equal("1", f.TextBox1.Text)
        f.cmdNuevo.PerformClick()
        Escribir(f.TextBox1, "95")
        f.TextBox2.Text = "SUCURSAL NORTE"
        f.TextBox3.Text = "95"
        f.cmdGrabar.PerformClick()
        Assert.Equal("No puede pertenecer a la misma Sucursal", Aviso())
        ' A branch naming its own number (95) as its parent is refused, and nothing is stored
        ' under that number.
        Assert.Equal(0, Consultar("SELECT * FROM SUCURSAL WHERE NUMSUCURSAL = '95'").Rows.Count)

        Escribir(f.TextBox3, "1")
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", Aviso())
        ' After saving, Label7 shows the parent's description.
        Assert.Equal({"95", "SUCURSAL NORTE", "1", "CASA CENTRAL"}, {f.TextBox1.Text, f.TextBox2.Text, f.TextBox3.Text, f.Label7.Text})
        f.cmdPrimero.PerformClick()
        Assert.Equal("1", f.TextBox1.Text)
        f.cmdUltimo.PerformClick()
        Assert.Equal("95", f.TextBox1.Text)

        ' Casa Central cannot belong to the branch that belongs to it.
        f.cmdPrimero.PerformClick()
        f.cmdModificar.PerformClick()
        Escribir(f.TextBox3, "95")
        Assert.Equal("No puede pertenecer a la misma Sucursal", Aviso())
        ' Branch 95 belongs to 1, so typing 95 as the parent of 1 is refused as it is entered and
        ' the box is emptied.
        Assert.Equal("", f.TextBox3.Text)
        ' Nor to itself; a refused parent is not saved, nor, after Nuevo, the parent shown before.
        Escribir(f.TextBox3, "1")
        Assert.Equal("No puede pertenecer a la misma Sucursal", Aviso())
        f.cmdGrabar.PerformClick()
        ' The modification goes through without a parent once both refused values are gone.
        Assert.Equal("Registro Modificado", Aviso())
        f.cmdUltimo.PerformClick()
        f.cmdNuevo.PerformClick()
        Escribir(f.TextBox1, "96")
        f.TextBox2.Text = "SUCURSAL SUR"
        ' Branch 96 is saved without typing a parent, after the last record (95, whose parent is
        ' 1) was on screen.
        f.cmdGrabar.PerformClick()
        f.Close()
        ' ISNULL maps a missing parent to 0; ordering by text puts '1' before '96'.
        Assert.Equal({0, 0}, Consultar("SELECT ISNULL(CODSUCURSALPERTENECE, 0) FROM SUCURSAL WHERE NUMSUCURSAL IN ('1', '96') ORDER BY NUMSUCURSAL").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
    End Sub

    ' A branch saved with a zone (not the first of the list) shows that zone, and Modificar + Grabar
    ' Mod. keeps it; the branch without zone shown after it shows none, and keeps none.
    <Fact>
    Public Sub Sucursal_MuestraSuZonaYModificadaLaConserva()
        Dim f As Sucursal = Abrir(New Sucursal)
        f.cmdNuevo.PerformClick()
        Escribir(f.TextBox1, "97")
        f.TextBox2.Text = "SUCURSAL OESTE"
        ' Zone 951 is picked by value; it is the second of the two zones seeded for city 950.
        f.FlatComboBox1.SelectedValue = 951
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", Aviso())
        Assert.Equal({"97", "951"}, {f.TextBox1.Text, CStr(f.FlatComboBox1.SelectedValue)})
        f.cmdPrimero.PerformClick()
        ' Branch 1 has no zone, so no item is selected.
        Assert.Equal(-1, f.FlatComboBox1.SelectedIndex)
        f.cmdModificar.PerformClick()
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", Aviso())
        f.cmdUltimo.PerformClick()
        f.cmdModificar.PerformClick()
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", Aviso())
        f.Close()
        Assert.Equal(951, CInt(Consultar("SELECT CODZONA FROM SUCURSAL WHERE NUMSUCURSAL = '97'").Rows(0)(0)))
        ' Saving branch 1 again without touching the combo leaves its zone NULL.
        Assert.True(IsDBNull(Consultar("SELECT CODZONA FROM SUCURSAL WHERE NUMSUCURSAL = '1'").Rows(0)(0)))
    End Sub
End Class

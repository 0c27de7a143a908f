Imports Servicios
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Pedido de Materiales, Presupuesto, Consultar ESN, the dialogs Configuración and Acerca de and
''' Servicios › Módulos, worked through their screens (Dialogos) against the SQL Server stand-in.
''' The rows they need beyond the seed (codes 960 and up) are added once.
''' </summary>
Public Class MaterialesPresupuestoTests
    Private Shared preparado As Boolean

    Public Sub New()
        Principal.IniciarSesion()
        If preparado Then Return
        If Consultar("SELECT COUNT(*) FROM OTTECNICO WHERE CODTECNICO = 960").Rows(0)(0) = 0 Then
            For Each sql As String In {
                "INSERT INTO OTTECNICO(CODTECNICO, NUMTECNICO, DESTECNICO, RECEPCION, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(960, 'T960', 'TECNICO MATERIALES', 0, 1, 1, GETDATE())",
                "INSERT INTO CLIENTES(CODCLIENTE, NUMCLIENTE, APELLIDO, NOMBRE, TELEFONO, MAYORISTA, CLIENTEEXENTO, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(960, 'C960', 'BENITEZ', 'LUIS', '021 700', 0, 0, 1, 1, GETDATE())",
                "INSERT INTO PRODUCTOS(CODPRODUCTO, CODIGOBARRA, DESPRODUCTO, CODIVA, CODMONEDA, ACTUALIZARSTOCK, PRODUCTOACTIVO, ULTIMOCOSTO, COSTOPP, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(960, 'M960', 'CABLE FLEX', 1, 1, 1, 1, 1500, 1400, 1, 1, GETDATE())"}
                Consultar(sql)
            Next
        End If
        preparado = True
    End Sub

    Private Shared Function Hoy() As String
        Return Now.ToString("dd/MM/yyyy")
    End Function

    Private Shared Function Ultimo(ByVal codComprobante As Integer) As Long
        Return Consultar("SELECT ULTIMO FROM DETPC WHERE CODEMPRESA = 1 AND CODSUCURSAL = 1 AND IP = '1' AND CODCOMPROBANTE = @P0", codComprobante).Rows(0)(0)
    End Function

    ''' <summary>
    ''' A new work order of client 960 with the given ESN (its number, then its key), solved with two
    ''' units of M960 at 1.100 on the given rate of the day and authorized (which makes its
    ''' quotation) when asked.
    ''' </summary>
    Private Shared Function NuevaOrden(ByVal autorizada As Boolean, Optional ByVal esn As String = Nothing, Optional ByVal cotizacion As Decimal = 1D) As Long()
        Dim ot As New SentOrdenTrabajo.OrdenTrabajo, problemas As New DataTable, solucion As New DataTable
        esn = If(esn, Guid.NewGuid.ToString("N").Substring(0, 12))
        problemas.Columns.Add("DESCRIPCION") : problemas.Rows.Add("NO CARGA")
        Assert.True(ot.Insertar(Hoy, Hoy, 960, 960, "LG", "K8", esn, 0, "", problemas, "1", 1, 2, 1, 1, Hoy, "09:00:00", Hoy, "18:00:00", 960, 960, 0, "0", ""))
        Dim orden As DataRow = Consultar("SELECT NUMOT, CODOT FROM OTCABECERA WHERE ESN = @P0", esn).Rows(0)
        If autorizada Then
            For Each c As String In {"DESCRIPCION", "CODPRODUCTO", "CODMONEDA", "PRECIO", "CANTIDAD", "PORCENTAJEIVA"}
                solucion.Columns.Add(c)
            Next
            solucion.Rows.Add("CAMBIO DE CABLE", "960", "1", "1.100", "2", "10")
            Assert.True(ot.InsertarSolucion(orden("CODOT"), "1", 2, solucion, Hoy, Hoy, 960, 960, 1, 1, 1, "2200", Hoy, "SE CAMBIA EL CABLE", 960, cotizacion, 1D))
            Dim autorizar As DataTable = ot.DsRecorrerAutorizacion(orden("CODOT"))
            autorizar.Rows(0)("AUTORIZADO") = 1
            Assert.True(ot.Autorizacion(autorizar, 960, 1, 1))
        End If
        Return {orden("NUMOT"), orden("CODOT")}
    End Function

    ' A material order of a work order takes its number from DETPC and keeps its lines with the
    ' material's costs; modified, it keeps its number. A return through DevolucionMateriales' data
    ' class is made against it, and an order with returns is not deleted.
    <Fact>
    Public Sub PedidoMateriales_SeGuardaModificaYSeDevuelveContraEl()
        Dim orden() As Long = NuevaOrden(False)
        Dim numero As Long = Ultimo(5) + 1
        Dim f As PedidoMateriales = Abrir(New PedidoMateriales)
        f.cmdNuevo.PerformClick()
        Assert.Equal({"1", "CASA CENTRAL", "1"}, {f.TextBox1.Text, f.Label13.Text, f.TextBox3.Text})
        Escribir(f.TextBox2, "PM")
        Assert.Equal(CStr(numero), f.Label16.Text)
        Escribir(f.TextBox4, CStr(orden(0)))
        Assert.Equal(orden(1), CLng(f.TextBox4.Tag))
        Assert.StartsWith("BENITEZ LUIS", f.Label17.Text)
        f.TxtMoneda1.TextoSQL(1D) : f.TxtMoneda2.TextoSQL(7500D)
        Escribir(f.TextBox6, "M960")
        Assert.Equal("CABLE FLEX", f.TextBox5.Text)
        Escribir(f.TxtMoneda3, "5")
        Intro(f.TxtMoneda3)
        Assert.Equal(1, f.dgDetalle.Rows.Count)
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", Aviso())
        Assert.Equal(numero, Ultimo(5))
        Assert.Equal(CStr(numero), f.Label16.Text)
        Dim pedido As Long = CLng(f.Tag)
        Dim linea As DataRow = Consultar("SELECT CANTIDAD, COSTOULTIMO, PORCENTAJEIVA FROM OTPEDIDODETALLE WHERE CODOTPEDIDO = @P0", pedido).Rows(0)
        Assert.Equal({5D, 1500D, 10D}, {CDec(linea("CANTIDAD")), CDec(linea("COSTOULTIMO")), CDec(linea("PORCENTAJEIVA"))})

        Assert.Equal({"Desea modificar el Comprobante"}, Responder(Sub() f.cmdModificar.PerformClick(), DialogResult.Yes))
        Escribir(f.TextBox6, "M960")
        Assert.Equal("5,00", f.TxtMoneda3.Text)
        Escribir(f.TxtMoneda3, "4")
        Intro(f.TxtMoneda3)
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", Aviso())
        Assert.Equal(4D, CDec(Consultar("SELECT SUM(CANTIDAD) FROM OTPEDIDODETALLE WHERE CODOTPEDIDO = @P0", pedido).Rows(0)(0)))
        Assert.Equal(numero, CLng(Consultar("SELECT NUMOTPEDIDO FROM OTPEDIDOCABECERA WHERE CODOTPEDIDO = @P0", pedido).Rows(0)(0)))
        Dim auditoria As DataRow = Consultar("SELECT SUM(ALTA) AS A, SUM(MODIFICACION) AS M FROM AUDITORIAMOVIMIENTO WHERE MODULO = 'Pedido de Materiales' AND NUMERO = @P0", CStr(numero)).Rows(0)
        Assert.Equal({1, 1}, {CInt(auditoria("A")), CInt(auditoria("M"))})

        Dim devolucion As New sentDevolucionMateriales.DevolucionMateriales, lineas As New DataTable("dtDetalle")
        For Each columna As String In {"LIN", "CODPRODUCTO", "CODIGOBARRA", "DESCRIPCION", "CODMONEDA", "COSTOULTIMO", "COSTOPP", "CANTIDAD", "PORCENTAJEIVA", "ESTADO"}
            lineas.Columns.Add(columna)
        Next
        lineas.Rows.Add(1, 960, "M960", "CABLE FLEX", 1, "1.500,00", "1.400,00", "2,00", "10,00")
        Assert.True(devolucion.Insertar(Hoy, pedido, 1, "1", "7500", lineas, "1", 1, 6, 1, 1, ""))
        Dim codigo As Long = devolucion.DsRecorrerCodigo(1).Rows.Cast(Of DataRow).Last()("CODOTDEVOLUCION")
        Assert.Equal(numero, CLng(devolucion.DsRecorrerDescripcion(codigo).Rows(0)("NUMOTPEDIDO")))

        Assert.Empty(Responder(Sub() f.cmdEliminar.PerformClick()))
        Assert.Equal("Este registro no puede ser eliminado por que tiene devoluciones", Aviso())
        Assert.Equal(1, Consultar("SELECT CODOTPEDIDO FROM OTPEDIDOCABECERA WHERE CODOTPEDIDO = @P0", pedido).Rows.Count)
        f.Close()
    End Sub

    ' A material order carries the technician of its work order, by whom Informes › Materiales ›
    ' Pedido Movimiento selects and shows it.
    <Fact>
    Public Sub PedidoMateriales_LlevaElTecnicoDeSuOrdenAlInforme()
        Dim orden() As Long = NuevaOrden(False)
        Dim f As PedidoMateriales = Abrir(New PedidoMateriales)
        f.cmdNuevo.PerformClick()
        Escribir(f.TextBox2, "PM")
        Dim numero As String = f.Label16.Text
        Escribir(f.TextBox4, CStr(orden(0)))
        f.TxtMoneda1.TextoSQL(1D) : f.TxtMoneda2.TextoSQL(1D)
        Escribir(f.TextBox6, "M960")
        Escribir(f.TxtMoneda3, "1")
        Intro(f.TxtMoneda3)
        f.cmdGrabar.PerformClick()
        f.Close()
        Dim r As MovimientoPedidoMateriales = Abrir(New MovimientoPedidoMateriales)
        Dim cajas As List(Of TextBox) = r.Controls.OfType(Of TextBox)().ToList()
        Escribir(cajas(4), "T960") : Escribir(cajas(5), "T960")
        Disparar(r.cmdMostrar, "Click")
        Dim visor As VerInformes = Application.OpenForms.OfType(Of VerInformes)().Last()
        Dim datos As DataSet = CType(visor.MyCrystalReportViewer1.ReportSource, ReportDocument).DataSource
        visor.Close() : r.Close()
        Assert.Equal({"TECNICO MATERIALES"}, datos.Tables("Detalle").Rows.Cast(Of DataRow).Where(Function(d) CStr(d("Campo7")) = numero).Select(Function(d) CStr(d("Campo9"))))
    End Sub

    ' A quotation in guaraníes (2.200) of an order whose rate of the day is the dollar's 7.350:
    ' Presupuestos › Movimiento in dollars shows it as 2.200 / 7.350 = 0,30.
    <Fact>
    Public Sub Presupuesto_EnGuaraniesSeInformaEnDolaresConLaCotizacionDelDolar()
        Consultar("DELETE FROM COTIZACION WHERE CODMONEDA = 9803 DELETE FROM MONEDA WHERE CODMONEDA = 9803")
        Consultar("INSERT INTO MONEDA (CODMONEDA, NUMMONEDA, DESMONEDA, DECIMALES, PRIORIDAD, CODEMPRESA) VALUES (9803, 'U8', 'DOLAR', 2, 0, 1)")
        Consultar("INSERT INTO COTIZACION (FECHA, CODMONEDA, COTIZACION1VENTA, COTIZACION2VENTA, MONEDA1, MONEDA2, CODEMPRESA) VALUES (@P0, 9803, 7350, 1, 1, 9803, 1)", Hoy)
        Dim orden() As Long = NuevaOrden(True, cotizacion:=7350D)
        Dim numero As String = CStr(Consultar("SELECT PV.NUMPRESUPUESTO FROM PRESUPUESTOVENTAS PV INNER JOIN OTCABECERA OT ON OT.CODPRESUPUESTO = PV.CODPRESUPUESTO WHERE OT.CODOT = @P0", orden(1)).Rows(0)(0))
        Dim r As MovimientoPresupuesto = Abrir(New MovimientoPresupuesto)
        Escribir(r.Controls.OfType(Of TextBox)().First(), "U8")
        Disparar(r.cmdMostrar, "Click")
        Dim visor As VerInformes = Application.OpenForms.OfType(Of VerInformes)().Last()
        Dim datos As DataSet = CType(visor.MyCrystalReportViewer1.ReportSource, ReportDocument).DataSource
        visor.Close() : r.Close()
        Assert.Equal({0.3D}, datos.Tables("Detalle").Rows.Cast(Of DataRow).Where(Function(d) CStr(d("Campo4")) = numero).Select(Function(d) CDec(d("Numero6"))))
    End Sub

    ' The quotation that authorizing an order makes is shown with its order, client, lines and
    ' totals, printed in impPresupuesto with that data, and cancelled (ESTADO 1).
    <Fact>
    Public Sub Presupuesto_DeOrdenAutorizadaSeMuestraImprimeYAnula()
        Dim orden() As Long = NuevaOrden(True)
        Dim f As Presupuesto = Abrir(New Presupuesto)
        Assert.Equal(CStr(orden(0)), f.TextBox1.Text)
        Assert.Equal("C960 BENITEZ LUIS", f.Label5.Text)
        Assert.Equal(1, f.dgDetalle.Rows.Count)
        Assert.EndsWith("Total 2.200,00", f.Label7.Text)

        f.cmdImprimir.PerformClick()
        Dim datos As DataSet = CType(Ver.MyCrystalReportViewer1.ReportSource, ReportDocument).DataSource
        Assert.Equal("impPresupuesto", Ver.MyCrystalReportViewer1.ReportSource.GetType.Name)
        Assert.Equal(CDec(f.Label16.Text), CDec(datos.Tables("Cabecera").Rows(0)("Numero1")))
        Assert.Equal({"CAMBIO DE CABLE", "2200"}, {datos.Tables("Detalle").Rows(0)("Campo2"), CDec(datos.Tables("Detalle").Rows(0)("Numero5")).ToString("0")})
        Ver.Close()

        Assert.Equal({"¿Está seguro de anular este Presupuesto?"}, Responder(Sub() f.cmdAnular.PerformClick(), DialogResult.Yes))
        Assert.Equal(1, CInt(Consultar("SELECT PV.ESTADO FROM PRESUPUESTOVENTAS PV INNER JOIN OTCABECERA OT ON OT.CODPRESUPUESTO = PV.CODPRESUPUESTO WHERE OT.CODOT = @P0", orden(1)).Rows(0)(0)))
        Assert.Equal("ANULADO", f.lblEstado.Text)
        f.cmdAnular.PerformClick()
        Assert.Equal("El Presupuesto ya está anulado", Aviso())
        f.Close()
    End Sub

    ' Opened from the menu of the shown main window, each of these screens keeps its enabled buttons
    ' and input boxes inside its client area as the window shows it, as does the list of its Buscar,
    ' and an annulled quotation shows ANULADO above the labels of its data.
    <Fact>
    Public Sub Pantallas_MuestranSusBotonesYCamposEnLaVentana()
        Consultar("UPDATE PRESUPUESTOVENTAS SET ESTADO = 1 WHERE CODPRESUPUESTO = (SELECT CODPRESUPUESTO FROM OTCABECERA WHERE CODOT = @P0)", NuevaOrden(True)(1))
        Global.Servicios.My.MyProject.Forms.MDIServicios = Nothing
        Dim m As MDIServicios = Global.Servicios.My.MyProject.Forms.MDIServicios, nombres As New List(Of String)
        m.Show()
        Application.DoEvents()
        Try
            For Each item In {m.PedidoDeMaterialesToolStripMenuItem, m.PresupuestoToolStripMenuItem, m.RecepciónDeMercaderíasToolStripMenuItem,
                              m.CerrarOrdenDeTrabajoToolStripMenuItem, m.ManoDeObraPorTécnicoToolStripMenuItem}
                item.PerformClick()
                Application.DoEvents()
                Dim f As Form = m.ActiveMdiChild
                nombres.AddRange(Fuera(f))
                If TypeOf f Is Presupuesto Then
                    Dim p As Presupuesto = f
                    Responder(AddressOf p.cmdBuscar.PerformClick, New Action(Of Form)(Sub(lista)
                                                                                       nombres.AddRange(Fuera(lista))
                                                                                       lista.DialogResult = DialogResult.Cancel
                                                                                   End Sub))
                    Assert.Equal("ANULADO", p.lblEstado.Text)
                    Assert.Same(p.lblEstado, p.GetChildAtPoint(p.lblEstado.Location + New Size(10, 10)))
                End If
                f.Close()
            Next
            Assert.Empty(nombres)
        Finally
            m.CerrarTodasToolStripMenuItem.PerformClick()
            Global.Servicios.My.MyProject.Forms.MDIServicios = Nothing
        End Try
    End Sub

    ''' <summary>The enabled buttons and input boxes of f that lie outside its client area as the main window shows it.</summary>
    Private Shared Function Fuera(ByVal f As Form) As List(Of String)
        Dim area As Rectangle = f.ClientRectangle, nombres As New List(Of String), pendientes As New Queue(Of Control)(f.Controls.Cast(Of Control))
        If f.IsMdiChild Then area.Intersect(f.RectangleToClient(f.Parent.RectangleToScreen(f.Parent.ClientRectangle)))
        Do While pendientes.Count > 0
            Dim c As Control = pendientes.Dequeue()
            For Each hijo As Control In c.Controls
                pendientes.Enqueue(hijo)
            Next
            If (TypeOf c Is ButtonBase OrElse TypeOf c Is TextBoxBase) AndAlso c.Visible AndAlso c.Enabled AndAlso
               Not area.Contains(f.RectangleToClient(c.Parent.RectangleToScreen(c.Bounds))) Then nombres.Add(f.Name & "." & c.Name)
        Loop
        Return nombres
    End Function

    ' Deleting a quotation frees its order, and Nuevo makes it again from that authorized order; an
    ' order that is not authorized gets none.
    <Fact>
    Public Sub Presupuesto_EliminadoLiberaSuOrdenYNuevoLoRehace()
        Dim orden() As Long = NuevaOrden(True), sinAutorizar() As Long = NuevaOrden(False)
        Dim f As Presupuesto = Abrir(New Presupuesto)
        Dim anterior As Long = CLng(f.Tag)
        Responder(Sub() f.cmdEliminar.PerformClick(), DialogResult.Yes)
        Assert.Equal("Registro Eliminado", Aviso())
        Assert.True(IsDBNull(Consultar("SELECT CODPRESUPUESTO FROM OTCABECERA WHERE CODOT = @P0", orden(1)).Rows(0)(0)))
        Assert.Equal(0, Consultar("SELECT CODPRESUPUESTO FROM PRESUPUESTOVENTASDETALLE WHERE CODPRESUPUESTO = @P0", anterior).Rows.Count)

        f.cmdNuevo.PerformClick()
        Escribir(f.TextBox1, CStr(sinAutorizar(0)))
        Assert.Equal("La Orden no está autorizada", Aviso())
        Assert.Equal("", f.TextBox1.Text)
        Escribir(f.TextBox1, CStr(orden(0)))
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", Aviso())
        Assert.Equal(CLng(f.Tag), CLng(Consultar("SELECT CODPRESUPUESTO FROM OTCABECERA WHERE CODOT = @P0", orden(1)).Rows(0)(0)))
        Assert.Equal(CStr(orden(0)), f.TextBox1.Text)
        Assert.Equal(1, f.dgDetalle.Rows.Count)
        f.Close()
    End Sub

    ' A serial number finds the work orders of its equipment and its warranty sales; an unknown one
    ' finds nothing and says so.
    <Fact>
    Public Sub ConsultaESN_EncuentraOrdenesYVentasConGarantia()
        Dim esn As String = "ESN" & Guid.NewGuid.ToString("N").Substring(0, 9)
        Dim orden() As Long = NuevaOrden(False, esn)
        Consultar("INSERT INTO VENTAS(CODVENTA, NUMVENTA, FECHAVENTA, CODCLIENTE, CODEMPRESA) SELECT ISNULL(MAX(CODVENTA), 0) + 1, '001-960', GETDATE(), 960, 1 FROM VENTAS")
        Consultar("INSERT INTO VENTASGARANTIA(SERIE, CODPRODUCTO, CODVENTA, CODCLIENTEFINAL, CODEMPRESA) SELECT @P0, 960, MAX(CODVENTA), 960, 1 FROM VENTAS", esn)
        Dim f As ConsultaESN = Abrir(New ConsultaESN)
        f.TextBox1.Text = esn
        f.cmdConsultar.PerformClick()
        Assert.Equal(1, f.dgOrdenes.Rows.Count)
        Assert.Equal({CStr(orden(0)), "En Taller"}, {CStr(f.dgOrdenes.Rows(0).Cells("Orden Nº").Value), CStr(f.dgOrdenes.Rows(0).Cells("Estado").Value)})
        Assert.Equal(1, f.dgGarantias.Rows.Count)
        Assert.Equal({"001-960", "BENITEZ LUIS"}, {CStr(f.dgGarantias.Rows(0).Cells("Venta Nº").Value), CStr(f.dgGarantias.Rows(0).Cells("Cliente").Value)})

        f.TextBox1.Text = "NO" & esn
        f.cmdConsultar.PerformClick()
        Assert.Equal({0, 0}, {f.dgOrdenes.Rows.Count, f.dgGarantias.Rows.Count})
        Assert.Equal("No existen Órdenes ni Ventas con el ESN NO" & esn, Aviso())
        f.Close()
    End Sub

    ' Acerca de shows the program and its version; Configuración shows the settings of ElriVo.xml
    ' and writes a changed one back, leaving the others as they were.
    <Fact>
    Public Sub Dialogos_AcercaDeYConfiguracionSeAbrenYGuardan()
        Dim version As String = ""
        Assert.Equal({"Acerca de Servicios"}, Responder(Sub() Call New AcercaDe().ShowDialog(),
                                                        CType(Sub(d As Form)
                                                                  version = CType(d, AcercaDe).lblVersion.Text
                                                                  CType(d, AcercaDe).OK.PerformClick()
                                                              End Sub, Action(Of Form))))
        Assert.Equal("Versión " & GetType(AcercaDe).Assembly.GetName.Version.ToString & vbNewLine & "EMPRESA", version)

        Dim archivo As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Configuracion).Assembly.Location), "ElriVo.xml")
        Dim original As String = IO.File.ReadAllText(archivo), leidos As String() = Nothing
        Try
            Responder(Sub() Call New Configuracion().ShowDialog(),
                      CType(Sub(d As Form)
                                Dim c As Configuracion = d
                                leidos = {c.Cajas("Servidor").Text, c.Cajas("BaseDatos").Text, c.Cajas("IpMaquina").Text}
                                c.Cajas("IpMaquina").Text = "7"
                                c.cmdAceptar.PerformClick()
                            End Sub, Action(Of Form)))
            Assert.Equal({"127.0.0.1", "Servicios", "1"}, leidos)
            Dim antes As New Xml.XmlDocument, despues As New Xml.XmlDocument
            antes.LoadXml(original)
            despues.Load(archivo)
            antes.SelectSingleNode("//add[@key='IpMaquina']/@value").Value = "7"
            Assert.Equal(antes.DocumentElement.OuterXml, despues.DocumentElement.OuterXml)
        Finally
            IO.File.WriteAllText(archivo, original)
        End Try
    End Sub

    ' Servicios › Módulos gives a system every module the menus check, once.
    <Fact>
    Public Sub VerificarModulos_AgregaLosQueFaltanUnaSolaVez()
        Dim sistema As Integer = NumSistemas
        Try
            NumSistemas = 98
            Modulos.VerificarModulos()
            Assert.StartsWith("Módulos agregados: Madre, Empresa", Aviso())
            Assert.All(ModulosDelMenu, Sub(m) Assert.Equal(1, Consultar("SELECT CODMODULO FROM MODULOS WHERE NUMSISTEMA = 98 AND DESMODULO = @P0", m).Rows.Count))
            Dim cantidad As Integer = Consultar("SELECT CODMODULO FROM MODULOS WHERE NUMSISTEMA = 98").Rows.Count
            Modulos.VerificarModulos()
            Assert.Equal("Los módulos del sistema están completos", Aviso())
            Assert.Equal(cantidad, Consultar("SELECT CODMODULO FROM MODULOS WHERE NUMSISTEMA = 98").Rows.Count)
        Finally
            NumSistemas = sistema
            Consultar("DELETE FROM MODULOS WHERE NUMSISTEMA = 98")
        End Try
    End Sub
End Class

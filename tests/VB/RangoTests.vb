Imports Servicios

''' <summary>
''' A range screen of the Informes menu (FormRango) as its user works it, on the session of
''' ElriVo.xml: the report of the ranges given opens in the viewer, a reversed range is refused.
''' </summary>
Public Class RangoTests

    Public Sub New()
        Principal.IniciarSesion()
    End Sub

    ' A currency with a rate in January and one in February: the report of January shows the first
    ' only; a reversed date range and a reversed currency range show their notice and no report.
    <Fact>
    Public Sub MonedaCotizacionShowsTheReportOfItsRangesAndRefusesAReversedRange()
        Const borrar As String = "DELETE FROM COTIZACION WHERE CODMONEDA = 9801 DELETE FROM MONEDA WHERE CODMONEDA = 9801"
        Consultar(borrar)
        Consultar("INSERT INTO MONEDA (CODMONEDA, NUMMONEDA, DESMONEDA, DECIMALES, PRIORIDAD, CODEMPRESA) VALUES (9801, 'R9', 'REAL', 2, 0, 1)")
        For Each fila In {New Object() {"10/01/2025", 1400D}, New Object() {"10/02/2025", 1450D}}
            Consultar("INSERT INTO COTIZACION (FECHA, CODMONEDA, COTIZACION1VENTA, COTIZACION2VENTA, MONEDA1, MONEDA2, CODEMPRESA) VALUES (@P0, 9801, @P1, 1, 1, 9801, 1)", fila)
        Next
        Dim pantalla As RangoMonedaCotizacion = Abrir(New RangoMonedaCotizacion)
        Dim cajas As List(Of TextBox) = pantalla.Controls.OfType(Of TextBox)().ToList()
        Dim visores As Func(Of Integer) = Function() Application.OpenForms.OfType(Of VerInformes)().Count()
        Try
            Escribir(cajas(0), "R9") : Escribir(cajas(1), "R9") : Escribir(cajas(2), "01/01/2025") : Escribir(cajas(3), "31/01/2025")
            Dim antes As Integer = visores()
            Assert.Empty(Responder(Sub() Disparar(pantalla.cmdMostrar, "Click")))
            Assert.Equal(antes + 1, visores())
            Dim visor As VerInformes = Application.OpenForms.OfType(Of VerInformes)().Last()
            Assert.IsType(Of Reportes.infMonedaCotizacion)(visor.MyCrystalReportViewer1.ReportSource)
            Dim texto As String = visor.MyCrystalReportViewer1.Controls(0).Text
            Assert.Contains("Campo2: REAL | Campo3: REAL | Campo4: 01/01/2025 | Campo5: 31/01/2025", texto)
            Assert.Contains("Campo1: R9 | Campo2: REAL | Campo3: 10/01/2025 | Campo4: GUARANIES | Campo5: REAL", texto)
            Assert.DoesNotContain("10/02/2025", texto)
            visor.Close()

            Escribir(cajas(3), "31/12/2024")
            Disparar(pantalla.cmdMostrar, "Click")
            Assert.Equal("La fecha desde debe ser Menor", Aviso())
            Escribir(cajas(3), "31/01/2025") : Escribir(cajas(1), "1")
            Disparar(pantalla.cmdMostrar, "Click")
            Assert.Equal("El Hasta no puede ser menor al desde. Favor Verifique....", Aviso())
            Assert.Equal(antes, visores())
        Finally
            pantalla.Close()
            Consultar(borrar)
        End Try
    End Sub

    ' Presupuestos › Movimiento in a currency whose rate of the day is 8000 (held as 8000,000000):
    ' its header shows 8000.
    <Fact>
    Public Sub MovimientoPresupuestoShowsTheRateOfTheDayInItsHeader()
        Consultar("DELETE FROM COTIZACION WHERE CODMONEDA = 9802 DELETE FROM MONEDA WHERE CODMONEDA = 9802")
        Consultar("INSERT INTO MONEDA (CODMONEDA, NUMMONEDA, DESMONEDA, DECIMALES, PRIORIDAD, CODEMPRESA) VALUES (9802, 'U9', 'DOLAR', 2, 0, 1)")
        Consultar("INSERT INTO COTIZACION (FECHA, CODMONEDA, COTIZACION1VENTA, COTIZACION2VENTA, MONEDA1, MONEDA2, CODEMPRESA) VALUES (@P0, 9802, 8000, 1, 1, 9802, 1)", Today.ToString("dd/MM/yyyy"))
        Dim pantalla As MovimientoPresupuesto = Abrir(New MovimientoPresupuesto)
        Escribir(pantalla.Controls.OfType(Of TextBox)().First(), "U9")
        Disparar(pantalla.cmdMostrar, "Click")
        Dim visor As VerInformes = Application.OpenForms.OfType(Of VerInformes)().Last()
        Dim datos As DataSet = CType(visor.MyCrystalReportViewer1.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument).DataSource
        visor.Close() : pantalla.Close()
        Assert.Equal(8000D, CDec(datos.Tables("Cabecera").Rows(0)("Numero2")))
    End Sub
End Class

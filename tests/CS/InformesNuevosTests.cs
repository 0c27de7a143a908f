// The data methods of the range screens that had none (InformesRangos.cs), on rows of company 77
// written by these tests on top of those of DatosInformes, filtered by the condicion the screens build.
using System;
using System.Data;
using System.Linq;
using TalnoTec;
using Xunit;

namespace ServiciosTestsCS
{
    /// <summary>
    /// Class fixture that adds the rows this file needs for company 77. It uses the same { table,
    /// key column, key value, column, value, ... } layout as DatosInformes and points at its keys:
    /// work order 9701 is number 601, technician 9701 is PEREZ, branch 9701 is number 2 (ZETA) and
    /// document type 9701 is OT.
    /// </summary>
    public class DatosInformesNuevos
    {
        public DatosInformesNuevos()
        {
            // COTIZACION and DETPC rows are keyed by CODEMPRESA, so the delete step of Cargar
            // clears every company-77 rate and PC numbering row before all three of each are
            // inserted again.
            DatosInformes.Cargar(new[]
            {
                new object[] { "USUARIO", "CODUSUARIO", 9701, "NUMUSUARIO", "OP", "DESUSUARIO", "OPERADOR", "NIVEL", 3, "CODEMPRESA", 77 },
                new object[] { "OTMANOOBRA", "CODOT", 9701, "CODDETALLE", 1, "CODTECNICO", 9701, "DESCRIPCION", "DESARME", "HORASTRAB", 2m, "IMPORTE", 50000m, "FECHAMOV", "06/02/2024", "ESTADO", 1, "CODEMPRESA", 77 },
                new object[] { "OTMANOOBRA", "CODOT", 9702, "CODDETALLE", 1, "CODTECNICO", 9701, "DESCRIPCION", "LIMPIEZA", "HORASTRAB", 1m, "IMPORTE", 20000m, "FECHAMOV", "10/02/2024", "ESTADO", 0, "CODEMPRESA", 77 },
                new object[] { "OTPEDIDOCABECERA", "CODOTPEDIDO", 9701, "NUMOTPEDIDO", 301, "CODOT", 9701, "CODCOMPROBANTE", 9701, "CODSUCURSAL", 9701, "CODTECNICO", 9701,
                    "FECHAMOV", "06/02/2024", "OBSERVACION", "FUENTE", "CODUSUARIO", 9701, "CODEMPRESA", 77, "FECGRA", "06/02/2024 10:30" },
                new object[] { "OTPEDIDOCABECERA", "CODOTPEDIDO", 9702, "NUMOTPEDIDO", 302, "CODOT", 9702, "CODCOMPROBANTE", 9701, "CODSUCURSAL", 9701, "CODTECNICO", 9701,
                    "FECHAMOV", "12/02/2024", "OBSERVACION", "", "CODUSUARIO", 9701, "CODEMPRESA", 77, "FECGRA", "12/02/2024 09:00" },
                new object[] { "OTPEDIDODETALLE", "CODOTPEDIDO", 9701, "LINEA", 1, "CODPRODUCTO", 9701, "CANTIDAD", 2m, "COSTOULTIMO", 1500m },
                new object[] { "OTPEDIDODETALLE", "CODOTPEDIDO", 9701, "LINEA", 2, "CODPRODUCTO", 9701, "CANTIDAD", 1m, "COSTOULTIMO", 500m },
                new object[] { "OTPEDIDODETALLE", "CODOTPEDIDO", 9702, "LINEA", 1, "CODPRODUCTO", 9701, "CANTIDAD", 1m, "COSTOULTIMO", 700m },
                new object[] { "OTDEVOLUCIONCABECERA", "CODOTDEVOLUCION", 9701, "NUMOTDEVOLUCION", 401, "CODCOMPROBANTE", 9701, "CODSUCURSAL", 9701, "CODOTPEDIDO", 9701,
                    "FECHAMOVIMIENTO", "07/02/2024", "FECHAPROCESO", "07/02/2024", "OBSERVACION", "SOBRANTE", "CODUSUARIO", 9701, "CODEMPRESA", 77, "FECGRA", "07/02/2024 18:00" },
                new object[] { "OTDEVOLUCIONDETALLE", "CODOTDEVOLUCION", 9701, "LINEA", 1, "CODPRODUCTO", 9701, "CANTIDAD", 1m, "COSTOULTIMO", 1500m },
                new object[] { "PRESUPUESTOVENTAS", "CODPRESUPUESTO", 9711, "NUMPRESUPUESTO", 811, "FECHAPRESUPUESTO", "03/02/2024", "CODCLIENTE", 9701, "CODMONEDA", 9702, "CODCOMPROBANTE", 9701,
                    "CODSUCURSAL", 9701, "CODVENDEDOR", 9701, "COTIZACION1", 7000m, "TOTALGRAVADA", 30m, "TOTALEXENTA", 5m, "ESTADO", 1, "CODUSUARIO", 9701, "CODEMPRESA", 77, "FECGRA", "04/02/2024 11:00" },
                new object[] { "COTIZACION", "CODEMPRESA", 77, "FECHA", "02/02/2024", "CODMONEDA", 9702, "COTIZACION1VENTA", 7100m, "COTIZACION2VENTA", 1m, "MONEDA1", 9701, "MONEDA2", 9702 },
                new object[] { "COTIZACION", "CODEMPRESA", 77, "FECHA", "01/02/2024", "CODMONEDA", 9702, "COTIZACION1VENTA", 7000m, "COTIZACION2VENTA", 1m, "MONEDA1", 9701, "MONEDA2", 9702 },
                new object[] { "COTIZACION", "CODEMPRESA", 77, "FECHA", "01/03/2024", "CODMONEDA", 9702, "COTIZACION1VENTA", 7200m, "COTIZACION2VENTA", 1m, "MONEDA1", 9701, "MONEDA2", 9702 },
                new object[] { "DETPC", "CODEMPRESA", 77, "CODSUCURSAL", 9702, "CODCOMPROBANTE", 9701, "IP", "1", "ULTIMO", 12, "RANGO2", 100, "IMPRESORA", "EPSON" },
                new object[] { "DETPC", "CODEMPRESA", 77, "CODSUCURSAL", 9701, "CODCOMPROBANTE", 9701, "IP", "2", "ULTIMO", 5, "RANGO2", 500 },
                new object[] { "DETPC", "CODEMPRESA", 77, "CODSUCURSAL", 9701, "CODCOMPROBANTE", 9701, "IP", "1", "ULTIMO", 601, "RANGO2", 1000, "IMPRESORA", "LASER" },
            });
        }
    }

    /// <summary>
    /// Uses the rows of both fixtures, since the new rows refer to clients, branches, currencies,
    /// products and technicians written by DatosInformes.
    /// </summary>
    public class InformesNuevosTests : IClassFixture<DatosInformes>, IClassFixture<DatosInformesNuevos>
    {
        /// <summary>
        /// Every call is scoped to company 77; the name is what the reports put in Cabecera.Campo1.
        /// </summary>
        private readonly Informes informe = new Informes(77, "EMPRESA PRUEBA");

        private static DataRow[] Detalle(DataSet ds) { return ds.Tables["Detalle"].Rows.Cast<DataRow>().ToArray(); }
        /// <summary>
        /// Returns the named fields in the order given, so each assertion compares one positional
        /// array.
        /// </summary>
        private static object[] Campos(DataRow r, params string[] campos) { return campos.Select(k => r[k]).ToArray(); }

        // The date clause the range screens build (FormRango): by day, whatever the time of the column.
        private static string Dias(string columna, string desde, string hasta)
        {
            // Style 103 renders the column as dd/mm/yyyy, which drops the time. An FECGRA of
            // 06/02/2024 10:30 therefore becomes 06/02/2024 and falls inside a range from
            // 06/02/2024 to 06/02/2024. The clause starts with AND and ends with a space so it can
            // be appended to other conditions.
            return "AND CAST(CONVERT(VARCHAR(10), " + columna + ", 103) AS DATETIME) >= CAST('" + desde + "' AS DATETIME) AND CAST(CONVERT(VARCHAR(10), " + columna +
                   ", 103) AS DATETIME) <= CAST('" + hasta + "' AS DATETIME) ";
        }

        [Fact]
        public void InfControlCargaPedidoMateriales_OrdersEnteredThatDay_WithTheirQuantitiesAndCost()
        {
            // Only order 301 was entered on 06/02; 302 was entered on 12/02.
            DataSet ds = informe.infControlCargaPedidoMateriales("ZETA", "ZETA", "06/02/2024", "06/02/2024", Dias("P.FECGRA", "06/02/2024", "06/02/2024"), 1);
            DataRow d = Detalle(ds).Single();
            // The two lines of order 301 give Numero1 = 2 + 1 = 3 and Numero2 = 2 × 1500 + 1 × 500
            // = 3500. The values 601 and PEREZ come from the linked work order and its technician.
            Assert.Equal(new object[] { "2", "ORDEN DE TRABAJO", "301", "06/02/2024", "06/02/2024", "OPERADOR", "601", "PEREZ", "FUENTE", 3m, 3500m },
                         Campos(d, "Campo1", "Campo3", "Campo4", "Campo5", "Campo6", "Campo7", "Campo8", "Campo9", "Campo10", "Numero1", "Numero2"));
            Assert.Equal(new object[] { "EMPRESA PRUEBA", "ZETA", "06/02/2024", 1m }, Campos(ds.Tables["Cabecera"].Rows[0], "Campo1", "Campo2", "Campo5", "Numero1"));
            // With empty ranges and no condition, both orders of company 77 are listed.
            Assert.Equal(2, Detalle(informe.infControlCargaPedidoMateriales("", "", "", "", "", 0)).Length);
        }

        [Fact]
        public void InfControlCargaDevolucionMateriales_ReturnsEnteredInTheRange()
        {
            // Return 401 was entered at 07/02 18:00 and is linked to order 301 of work order 601.
            DataSet ds = informe.infControlCargaDevolucionMateriales("", "", "01/02/2024", "29/02/2024", Dias("D.FECGRA", "01/02/2024", "29/02/2024"), 0);
            // The single return line gives Numero1 = 1 and Numero2 = 1 × 1500.
            Assert.Equal(new object[] { "401", "07/02/2024", "OPERADOR", "301", "601", "SOBRANTE", 1m, 1500m },
                         Campos(Detalle(ds).Single(), "Campo4", "Campo5", "Campo7", "Campo8", "Campo9", "Campo10", "Numero1", "Numero2"));
            // A range starting 08/02 leaves out the 07/02 entry.
            Assert.Empty(Detalle(informe.infControlCargaDevolucionMateriales("", "", "", "", Dias("D.FECGRA", "08/02/2024", "29/02/2024"), 0)));
        }

        [Fact]
        public void InfControlCargaPresupuesto_QuotationsEnteredInTheRange_WithStateAndTotal()
        {
            // The single row is quotation 811, entered 04/02 11:00.
            DataSet ds = informe.infControlCargaPresupuesto("", "", "04/02/2024", "04/02/2024", Dias("PV.FECGRA", "04/02/2024", "04/02/2024"), 0);
            // State 1 is shown as Anulado, the currency is DOLARES, and Numero2 = TOTALGRAVADA 30
            // + TOTALEXENTA 5 = 35.
            Assert.Equal(new object[] { "811", "03/02/2024", "04/02/2024", "OPERADOR", "GOMEZ ANA", "DOLARES", "Anulado", 35m },
                         Campos(Detalle(ds).Single(), "Campo4", "Campo5", "Campo6", "Campo7", "Campo8", "Campo9", "Campo10", "Numero2"));
        }

        [Fact]
        public void InfMonedaCotizacion_RatesOfEachCurrencyByDate()
        {
            // The US condition and the February range keep the rates of 01/02 and 02/02 and drop
            // the one of 01/03.
            DataSet ds = informe.infMonedaCotizacion("DOLARES", "DOLARES", "01/02/2024", "29/02/2024",
                                                     "AND M.NUMMONEDA >= 'US' AND M.NUMMONEDA <= 'US' " + Dias("C.FECHA", "01/02/2024", "29/02/2024"), 0);
            // The rows come back in date order although 02/02 was inserted first.
            Assert.Equal(new[] { "01/02/2024", "02/02/2024" }, Detalle(ds).Select(r => r["Campo3"]));
            // The first row pairs GUARANIES with DOLARES at 7000 against 1.
            Assert.Equal(new object[] { "US", "DOLARES", "GUARANIES", "DOLARES", 7000m, 1m }, Campos(Detalle(ds)[0], "Campo1", "Campo2", "Campo4", "Campo5", "Numero1", "Numero2"));
        }

        [Fact]
        public void InfRangoComprobante_NumberingOfEachPc()
        {
            // IP 1 matches two PCs, belonging to branches 10 and 2.
            DataSet ds = informe.infRangoComprobante("", "", "", "", "1", "1", "AND D.IP >= '1' AND D.IP <= '1' ", 0);
            // Campo1 is text, so "10" sorts before "2".
            Assert.Equal(new[] { "10", "2" }, Detalle(ds).Select(r => r["Campo1"]));
            // The second row is branch 2 with the LASER printer, last number 601 and upper limit
            // 1000.
            Assert.Equal(new object[] { "2", "ZETA", "1", "OT", "ORDEN DE TRABAJO", "LASER", 601m, 1000m },
                         Campos(Detalle(ds)[1], "Campo1", "Campo2", "Campo3", "Campo4", "Campo5", "Campo6", "Numero1", "Numero2"));
            // Without a condition, all three PC rows of company 77 are listed.
            Assert.Equal(3, Detalle(informe.infRangoComprobante("", "", "", "", "", "", "", 0)).Length);
        }

        [Fact]
        public void InfSoluciones_SolutionLinesOfTheOrders()
        {
            // Only work order 601 has a solution line: 1.5 units at 100 with 10 % IVA give Numero4
            // = 1.5 × 100 = 150.
            DataSet ds = informe.infSoluciones("", "", "", "", "601", "602", "", "", "", "", "", "", "AND OT.NUMOT >= 601 AND OT.NUMOT <= 602 ", 0);
            Assert.Equal(new object[] { "2", "OT", "601", "GOMEZ ANA", "PEREZ", "7790001", "FUENTE NUEVA", "GS", 1.5m, 100m, 10m, 150m },
                         Campos(Detalle(ds).Single(), "Campo1", "Campo3", "Campo4", "Campo6", "Campo7", "Campo8", "Campo9", "Campo10", "Numero1", "Numero2", "Numero3", "Numero4"));
            // The fifth argument, 601, is echoed in the header.
            Assert.Equal("601", ds.Tables["Cabecera"].Rows[0]["Campo6"]);
        }

        [Fact]
        public void InfManoObra_LabourOfTheOrdersInTheDateRange()
        {
            // Of the two labour lines of technician T1, only the one of 06/02 falls in 01/02 to
            // 08/02; its state 1 is shown as Si.
            DataSet ds = informe.infManoObra("", "", "", "", "T1", "T1", "01/02/2024", "08/02/2024",
                                             "AND T.NUMTECNICO >= 'T1' AND T.NUMTECNICO <= 'T1' " + Dias("MO.FECHAMOV", "01/02/2024", "08/02/2024"), 0);
            Assert.Equal(new object[] { "T1", "PEREZ", "601", "06/02/2024", "DESARME", "Si", 2m, 50000m },
                         Campos(Detalle(ds).Single(), "Campo3", "Campo4", "Campo5", "Campo6", "Campo7", "Campo8", "Numero1", "Numero2"));
            // Unfiltered, both labour lines come back, ordered by work order number.
            Assert.Equal(new[] { "601", "602" }, Detalle(informe.infManoObra("", "", "", "", "", "", "", "", "", 0)).Select(r => r["Campo5"]));
        }

        [Fact]
        public void InfMovimientoPedidoMateriales_ProductsOrderedInTheRange()
        {
            DataSet ds = informe.infMovimientoPedidoMateriales("", "", "7790001", "7790001", "", "", "01/02/2024", "10/02/2024",
                                                               "AND PR.CODIGOBARRA >= '7790001' AND PR.CODIGOBARRA <= '7790001' " + Dias("P.FECHAMOV", "01/02/2024", "10/02/2024"), 0);
            // Order 302 of 12/02 is outside the range, so only the two lines of order 301 remain:
            // 2 × 1500 = 3000 and 1 × 500 = 500. Their order is not fixed, hence the sort; the
            // text fields checked next are the same on both rows.
            Assert.Equal(new[] { 3000m, 500m }, Detalle(ds).Select(r => (decimal)r["Numero3"]).OrderByDescending(x => x));
            Assert.Equal(new object[] { "7790001", "TELEVISOR", "06/02/2024", "OT", "301", "601", "PEREZ" },
                         Campos(Detalle(ds)[0], "Campo3", "Campo4", "Campo5", "Campo6", "Campo7", "Campo8", "Campo9"));
        }

        [Fact]
        public void InfMovimientoDevolucionMateriales_ProductsReturnedWithTheirOrder()
        {
            // The return is reached through technician T1 of the linked order 301.
            DataSet ds = informe.infMovimientoDevolucionMateriales("", "", "", "", "T1", "T1", "", "", "AND T.NUMTECNICO >= 'T1' AND T.NUMTECNICO <= 'T1' ", 0);
            // Numero3 = 1 × 1500.
            Assert.Equal(new object[] { "7790001", "07/02/2024", "401", "301", "PEREZ", 1m, 1500m, 1500m },
                         Campos(Detalle(ds).Single(), "Campo3", "Campo5", "Campo7", "Campo8", "Campo9", "Numero1", "Numero2", "Numero3"));
        }
    }
}

// The reports: each TalnoTec.Informes method reads rows that these tests write for company 77
// (keys 9701..9703) through the SQL Server stand-in, and a Reportes class shows its DataSet in the
// viewer.
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using CrystalDecisions.Windows.Forms;
using TalnoTec;
using Xunit;

namespace ServiciosTestsCS
{
    /// <summary>
    /// Class fixture holding the base rows of company 77 for the report tests. It writes zones, two
    /// branches, a document type, a technician, a client, a product, currencies, quotations,
    /// receptions, two work orders with problem and solution lines, tests and suppliers. Columns a
    /// row does not list are left to the database, which is how order 602 ends up with no
    /// reception, quotation, authorization or closing date.
    /// </summary>
    public class DatosInformes
    {
        public DatosInformes()
        {
            // Rows that share a key value, such as the two OTPROBLEMADETALLE lines of order 9701
            // or the two TESTEODETALLE_OBS lines of test 9701, both survive because Cargar
            // finishes every delete before the first insert. Branch ALFA has no zone and belongs
            // to ZETA, and client 9701 carries the second contact MARIA.
            object[][] filas =
            {
                new object[] { "ZONA", "CODZONA", 9701, "NUMZONA", "2", "DESZONA", "CENTRO", "CODEMPRESA", 77 },
                new object[] { "ZONA", "CODZONA", 9702, "NUMZONA", "10", "DESZONA", "NORTE", "CODEMPRESA", 77 },
                new object[] { "SUCURSAL", "CODSUCURSAL", 9701, "NUMSUCURSAL", "2", "DESSUCURSAL", "ZETA", "DIRECCION", "CALLE 1", "TELEFONO", "444", "HORARIO", "8 A 18", "CODZONA", 9701, "CODEMPRESA", 77 },
                new object[] { "SUCURSAL", "CODSUCURSAL", 9702, "NUMSUCURSAL", "10", "DESSUCURSAL", "ALFA", "DIRECCION", "CALLE 2", "TELEFONO", "333", "HORARIO", "", "CODSUCURSALPERTENECE", 9701, "CODEMPRESA", 77 },
                new object[] { "TIPOCOMPROBANTE", "CODCOMPROBANTE", 9701, "NUMTIPOCOMPRO", "OT", "DESCOMPROBANTE", "ORDEN DE TRABAJO", "CODEMPRESA", 77 },
                new object[] { "OTTECNICO", "CODTECNICO", 9701, "NUMTECNICO", "T1", "DESTECNICO", "PEREZ", "RECEPCION", 0, "CODEMPRESA", 77 },
                new object[] { "CLIENTES", "CODCLIENTE", 9701, "NUMCLIENTE", "C1", "APELLIDO", "GOMEZ", "NOMBRE", "ANA", "TELEFONO", "555", "CODEMPRESA", 77 },
                new object[] { "NOMBRECONTACTO2", "CODCLIENTE", 9701, "DESNOMBRECONTACTO2", "MARIA" },
                new object[] { "MARCA", "CODMARCA", 9701, "DESMARCA", "SONY", "CODEMPRESA", 77 },
                new object[] { "PRODUCTOS", "CODPRODUCTO", 9701, "CODIGOBARRA", "7790001", "DESPRODUCTO", "TELEVISOR", "CODMARCA", 9701, "punto_producto", 5m, "CODEMPRESA", 77 },
                new object[] { "MONEDA", "CODMONEDA", 9701, "NUMMONEDA", "GS", "DESMONEDA", "GUARANIES", "CODEMPRESA", 77 },
                new object[] { "MONEDA", "CODMONEDA", 9702, "NUMMONEDA", "US", "DESMONEDA", "DOLARES", "CODEMPRESA", 77 },
                new object[] { "VENDEDOR", "CODVENDEDOR", 9701, "DESVENDEDOR", "LOPEZ", "CODEMPRESA", 77 },
                new object[] { "VENTAS", "CODVENTA", 9701, "NUMVENTA", "901", "TOTALGRAVADA", 100m, "TOTALEXENTA", 50m, "TOTALIVA", 10m, "CODEMPRESA", 77 },
                new object[] { "PRESUPUESTOVENTAS", "CODPRESUPUESTO", 9701, "NUMPRESUPUESTO", 801, "FECHAPRESUPUESTO", "04/02/2024", "CODVENTA", 9701, "CODCLIENTE", 9701, "CODMONEDA", 9701, "CODCOMPROBANTE", 9701, "CODSUCURSAL", 9701, "CODVENDEDOR", 9701, "COTIZACION1", 1m, "TOTALGRAVADA", 100m, "TOTALEXENTA", 50m, "ESTADO", 0, "CODEMPRESA", 77 },
                new object[] { "PRESUPUESTOVENTAS", "CODPRESUPUESTO", 9702, "NUMPRESUPUESTO", 802, "FECHAPRESUPUESTO", "04/02/2024", "CODCLIENTE", 9701, "CODMONEDA", 9702, "CODCOMPROBANTE", 9701, "CODSUCURSAL", 9701, "CODVENDEDOR", 9701, "COTIZACION1", 7000m, "TOTALGRAVADA", 10m, "TOTALEXENTA", 0m, "ESTADO", 0, "CODEMPRESA", 77 },
                new object[] { "PRESUPUESTOVENTAS", "CODPRESUPUESTO", 9703, "NUMPRESUPUESTO", 803, "FECHAPRESUPUESTO", "04/02/2024", "CODCLIENTE", 9701, "CODMONEDA", 9701, "CODCOMPROBANTE", 9701, "CODSUCURSAL", 9701, "CODVENDEDOR", 9701, "COTIZACION1", 1m, "TOTALGRAVADA", 5m, "TOTALEXENTA", 0m, "ESTADO", 1, "CODEMPRESA", 77 },
                new object[] { "PRESUPUESTOVENTASDETALLE", "CODPRESUPUESTO", 9701, "CODPRODUCTO", 9701, "CANTIDAD", 2m, "PRECIOVENTABRUTO", 100m, "PRECIOVENTANETO", 90m, "DESCUENTO", 10m },
                new object[] { "PRESUPUESTOVENTASDETALLE", "CODPRESUPUESTO", 9702, "CODPRODUCTO", 9701, "CANTIDAD", 1m, "PRECIOVENTABRUTO", 10m, "PRECIOVENTANETO", 10m, "DESCUENTO", 0m },
                new object[] { "PRESUPUESTOVENTASDETALLE", "CODPRESUPUESTO", 9703, "CODPRODUCTO", 9701, "CANTIDAD", 1m, "PRECIOVENTABRUTO", 5m, "PRECIOVENTANETO", 5m, "DESCUENTO", 0m },
                new object[] { "OTRECEPCION", "CODRECEPCION", 9701, "NUMRECEPCION", 501, "CODCOMPROBANTE", 9701, "CODCLIENTE", 9701, "CODSUCURSAL", 9701, "CODTECNICO", 9701, "FECHARECEPCION", "01/02/2024", "CONTACTO", "", "CODEMPRESA", 77 },
                new object[] { "OTRECEPCION", "CODRECEPCION", 9702, "NUMRECEPCION", 502, "CODCOMPROBANTE", 9701, "CODCLIENTE", 9701, "CODSUCURSAL", 9701, "CODTECNICO", 9701, "FECHARECEPCION", "02/02/2024", "CONTACTO", "JUAN", "CODEMPRESA", 77 },
                new object[] { "OTRECEPCIONDETALLE", "CODRECEPCION", 9701, "LINEA", 1, "CODPRODUCTO", 9701, "CANTIDAD", 2m, "FALLA", "NO ENCIENDE", "OBSERVACION", "SIN CONTROL" },
                new object[] { "OTRECEPCIONDETALLE", "CODRECEPCION", 9702, "LINEA", 1, "CODPRODUCTO", 9701, "CANTIDAD", 1m, "FALLA", "RUIDO", "OBSERVACION", "" },
                new object[] { "OTCABECERA", "CODOT", 9701, "NUMOT", 601, "CODSUCURSAL", 9701, "CODCOMPROBANTE", 9701, "CODTECNICO", 9701, "CODTECNICOASIGNADO", 9701, "CODCLIENTE", 9701,
                    "CODPRODUCTO", 9701, "CODRECEPCION", 9701, "CODPRESUPUESTO", 9701, "FECHAMOVIMIENTO", "05/02/2024", "FECHAPROCESO", "06/02/2024", "FECHARECEPCION", "01/02/2024",
                    "HORARECEPCION", "10:00:00", "FECHAPROMETIDO", "10/02/2024", "HORAPROMETIDO", "12:00:00", "MARCA", "SONY", "MODELO", "KDL", "ESN", "ESN1", "OBSERVACION", "URGENTE",
                    "INFORMECLIENTE", "CAMBIO DE FUENTE", "CONTACTO2", "", "ESTADO", 1, "TOTALOT", 150m, "FECHAAUTORI", "07/02/2024", "FECHACIERRE", "08/02/2024", "CODEMPRESA", 77 },
                new object[] { "OTCABECERA", "CODOT", 9702, "NUMOT", 602, "CODSUCURSAL", 9701, "CODCOMPROBANTE", 9701, "CODTECNICO", 9701, "CODTECNICOASIGNADO", 9701, "CODCLIENTE", 9701,
                    "CODPRODUCTO", 9701, "FECHAMOVIMIENTO", "03/02/2024", "FECHAPROCESO", "09/02/2024", "FECHARECEPCION", "31/01/2024", "HORARECEPCION", "09:00:00",
                    "FECHAPROMETIDO", "12/02/2024", "HORAPROMETIDO", "11:00:00", "MARCA", "LG", "MODELO", "M2", "ESN", "ESN2", "OBSERVACION", "", "INFORMECLIENTE", "", "CONTACTO2", "",
                    "ESTADO", 0, "TOTALOT", 80m, "CODEMPRESA", 77 },
                new object[] { "OTPROBLEMADETALLE", "CODOT", 9701, "CODDETALLE", 1, "DESCRIPCION", "NO ENCIENDE" },
                new object[] { "OTPROBLEMADETALLE", "CODOT", 9701, "CODDETALLE", 2, "DESCRIPCION", "PANTALLA" },
                new object[] { "OTPROBLEMADETALLE", "CODOT", 9702, "CODDETALLE", 1, "DESCRIPCION", "RUIDO" },
                new object[] { "OTPROBLEMASOLUCION", "CODOT", 9701, "CODDETALLE", 1, "DESCRIPCION", "FUENTE NUEVA", "PRECIO", 100m, "PORCENTAJEIVA", 10m, "CANTIDAD", 1.5m, "CODMONEDA", 9701, "CODPRODUCTO", 9701 },
                new object[] { "MOTIVO_FALLA", "CODMOTIVO_FALLA", 9701, "NUMMOTIVO_FALLA", "F1", "DESMOTIVO_FALLA", "NO PRENDE", "CODEMPRESA", 77 },
                new object[] { "TESTEO", "CODTESTEO", 9701, "NUMTESTEO", 701, "CODCOMPROBANTE", 9701, "CODSUCURSAL", 9701, "CODTECNICO", 9701, "FECHAASIGNADA", "01/03/2024", "FECHAFIN", "05/03/2024", "FECHATESTEO", "03/03/2024", "CODEMPRESA", 77 },
                new object[] { "TESTEO", "CODTESTEO", 9702, "NUMTESTEO", 702, "CODCOMPROBANTE", 9701, "CODSUCURSAL", 9701, "CODTECNICO", 9701, "FECHAASIGNADA", "02/03/2024", "FECHAFIN", "06/03/2024", "FECHATESTEO", "04/03/2024", "CODEMPRESA", 77 },
                new object[] { "TESTEODETALLE", "CODTESTEO", 9701, "LINEA", 1, "CODPRODUCTO", 9701, "CANTIDADASIGNADA", 4m, "OBSERVACION", "REVISAR" },
                new object[] { "TESTEODETALLE", "CODTESTEO", 9702, "LINEA", 1, "CODPRODUCTO", 9701, "CANTIDADASIGNADA", 2m, "OBSERVACION", "" },
                new object[] { "TESTEODETALLE_OBS", "CODTESTEO", 9701, "LINEA", 1, "CODPRODUCTO", 9701, "CANTIDAD", 1m, "OBSERVACION", "BIEN", "ESTADO", 0, "CODMOTIVO_FALLA", 0 },
                new object[] { "TESTEODETALLE_OBS", "CODTESTEO", 9701, "LINEA", 2, "CODPRODUCTO", 9701, "CANTIDAD", 2m, "OBSERVACION", "MAL", "ESTADO", 1, "CODMOTIVO_FALLA", 9701 },
                new object[] { "PROVEEDOR", "CODPROVEEDOR", 9701, "NUMPROVEEDOR", "P1", "APELLIDO", "RUIZ", "NOMBRE", "JOSE", "NUMCEDULA", "111", "RUC", "111-1", "DIRECCION", "AV 1",
                    "TELEFONO", "1", "CELULAR", "2", "FAX", "3", "EMAIL", "a@b", "WEB", "", "CODZONA", 9701, "OBSERVACION", "", "FECGRA", "15/01/2024", "CODEMPRESA", 77 },
                new object[] { "PROVEEDOR", "CODPROVEEDOR", 9702, "NUMPROVEEDOR", "P2", "APELLIDO", "DIAZ", "NOMBRE", "LUIS", "NUMCEDULA", "222", "RUC", "222-2", "DIRECCION", "AV 2",
                    "TELEFONO", "1", "CELULAR", "2", "FAX", "3", "EMAIL", "", "WEB", "", "CODZONA", 9702, "OBSERVACION", "", "FECGRA", "16/01/2024", "CODEMPRESA", 77 },
            };
            Cargar(filas);
        }

        /// <summary>
        /// Writes the rows { table, key column, key value, column, value, ... } afresh: each key's old rows go first.
        /// </summary>
        internal static void Cargar(object[][] filas)
        {
            // Abrir receives the variable by reference, and the commands below use whatever
            // connection it leaves there.
            SqlConnection sqlc = null;
            BD.ABD ser = new BD.ABD();
            ser.Abrir(ref sqlc);
            try
            {
                // Deletes walk the rows backwards, so detail rows listed after their headers are
                // removed before them. Each delete binds all of the row's values but refers only
                // to @P2, the key value.
                foreach (object[] f in filas.Reverse())
                    Ejecutar(sqlc, "DELETE FROM " + f[0] + " WHERE " + f[1] + " = @P2", f);
                foreach (object[] f in filas)
                {
                    // Odd indices hold column names, and each value sits at the next even index,
                    // bound as @P plus that index. For { "ZONA", "CODZONA", 9701, "NUMZONA", "2",
                    // "DESZONA", "CENTRO", "CODEMPRESA", 77 }, a length of 9 gives four pairs at
                    // 1, 3, 5 and 7. The statement inserts CODZONA, NUMZONA, DESZONA and
                    // CODEMPRESA from @P2, @P4, @P6 and @P8, key column included.
                    var pares = Enumerable.Range(0, f.Length / 2).Select(i => 2 * i + 1);
                    Ejecutar(sqlc, "INSERT INTO " + f[0] + " (" + string.Join(", ", pares.Select(i => f[i])) + ") VALUES (" +
                                   string.Join(", ", pares.Select(i => "@P" + (i + 1))) + ")", f);
                }
            }
            finally
            {
                // Runs in the finally, so the connection is closed even when a statement throws.
                ser.Cerrar(ref sqlc);
            }
        }

        private static void Ejecutar(SqlConnection sqlc, string sql, object[] f)
        {
            SqlCommand cmd = new SqlCommand(sql, sqlc);
            // Parameter names equal the array index of the value, which both the DELETE's @P2 and
            // the INSERT's @P(i+1) rely on.
            for (int i = 2; i < f.Length; i += 2) cmd.Parameters.AddWithValue("@P" + i, f[i]);
            cmd.ExecuteNonQuery();
        }
    }

    /// <summary>
    /// Each test calls one Informes method and checks fields of the Cabecera row and of the Detalle
    /// rows it returns.
    /// </summary>
    public class ReportesTests : IClassFixture<DatosInformes>
    {
        private readonly Informes informe = new Informes(77, "EMPRESA PRUEBA");

        /// <summary>
        /// Single throws unless the header table holds exactly one row, so every test also checks
        /// that.
        /// </summary>
        private static DataRow Cabecera(DataSet ds) { return ds.Tables["Cabecera"].Rows.Cast<DataRow>().Single(); }
        private static DataRow[] Detalle(DataSet ds) { return ds.Tables["Detalle"].Rows.Cast<DataRow>().ToArray(); }
        /// <summary>
        /// Values are turned into strings, so a database null shows as an empty string in the
        /// arrays compared below.
        /// </summary>
        private static string[] Columna(DataSet ds, string campo) { return Detalle(ds).Select(r => r[campo].ToString()).ToArray(); }

        [Fact]
        public void ImpRecepcion_HeaderAndLines_ContactFallsBackToTheClientsContact()
        {
            // Reception 501 has an empty CONTACTO, so Campo25 falls back to the client's second
            // contact MARIA.
            DataSet ds = informe.ImpRecepcion(9701);
            DataRow c = Cabecera(ds);
            // Campo6 joins the client's surname and name, Campo21 and Campo22 repeat the branch
            // address and phone, and Numero1 is the reception number as a decimal.
            Assert.Equal(new object[] { "EMPRESA PRUEBA", "01/02/2024", "2", "ZETA", "C1", "GOMEZ ANA", "555", "8 A 18", "OT", "PEREZ", "CALLE 1", "444", "MARIA", 501m },
                         new[] { "Campo1", "Campo2", "Campo3", "Campo4", "Campo5", "Campo6", "Campo7", "Campo8", "Campo12", "Campo15", "Campo21", "Campo22", "Campo25", "Numero1" }.Select(k => c[k]));
            DataRow d = Detalle(ds).Single();
            Assert.Equal(new object[] { "7790001", "TELEVISOR", "NO ENCIENDE", "SIN CONTROL", 1m, 2m }, new[] { "Campo1", "Campo2", "Campo3", "Campo4", "Numero1", "Numero2" }.Select(k => d[k]));

            // Reception 502 has its own contact JUAN and keeps it.
            Assert.Equal("JUAN", Cabecera(informe.ImpRecepcion(9702))["Campo25"]);
        }

        [Fact]
        public void ImpOrdenTrabajo_HeaderAndProblemLines_Warranty()
        {
            // The header repeats the reception number 501 as text in Campo26 and the process date
            // in Campo28, and the contact falls back to MARIA because CONTACTO2 is empty.
            DataSet ds = informe.ImpOrdenTrabajo(9701);
            DataRow c = Cabecera(ds);
            Assert.Equal(new object[] { "05/02/2024", "GOMEZ ANA", "SONY", "Si", "OT", "01/02/2024", "10:00:00", "10/02/2024", "PEREZ", "7790001", "MARIA", "501", "06/02/2024", 601m },
                         new[] { "Campo2", "Campo6", "Campo8", "Campo11", "Campo12", "Campo16", "Campo17", "Campo18", "Campo20", "Campo23", "Campo25", "Campo26", "Campo28", "Numero1" }.Select(k => c[k]));
            // The detail rows are the order's problem lines, paired with their CODDETALLE 1 and 2.
            Assert.Equal(new object[] { "NO ENCIENDE", 1m, "PANTALLA", 2m }, Detalle(ds).SelectMany(r => new[] { r["Campo1"], r["Numero1"] }));

            // Order 602 yields No in Campo11 where 601 yields Si.
            Assert.Equal("No", Cabecera(informe.ImpOrdenTrabajo(9702))["Campo11"]);
        }

        [Fact]
        public void ImpOrdenTrabajoSolucion_HeaderAndSolutionLines()
        {
            DataSet ds = informe.ImpOrdenTrabajoSolucion(9701);
            DataRow c = Cabecera(ds);
            // The header adds the customer report text and the product code and name.
            Assert.Equal(new object[] { "GOMEZ ANA", "Si", "CAMBIO DE FUENTE", "7790001", "TELEVISOR", 601m }, new[] { "Campo6", "Campo11", "Campo14", "Campo15", "Campo16", "Numero1" }.Select(k => c[k]));
            DataRow d = Detalle(ds).Single();
            // Numero5 = quantity 1.5 × price 100 = 150, with the 10 % IVA rate in Numero2.
            Assert.Equal(new object[] { "FUENTE NUEVA", "GS", 1m, 10m, 100m, 1.5m, 150m }, new[] { "Campo1", "Campo2", "Numero1", "Numero2", "Numero3", "Numero4", "Numero5" }.Select(k => d[k]));
        }

        [Fact]
        public void ImpOrdenTesteo_HeaderAndAssignedProducts()
        {
            DataSet ds = informe.ImpOrdenTesteo(9701);
            DataRow c = Cabecera(ds);
            // Campo2 is the assigned date, Campo5 the end date and Numero1 the test number 701.
            Assert.Equal(new object[] { "EMPRESA PRUEBA", "01/03/2024", "2", "05/03/2024", "OT", "PEREZ", 701m }, new[] { "Campo1", "Campo2", "Campo3", "Campo5", "Campo12", "Campo15", "Numero1" }.Select(k => c[k]));
            DataRow d = Detalle(ds).Single();
            // Numero2 is the 4 units assigned to test 701.
            Assert.Equal(new object[] { "7790001", "TELEVISOR", "REVISAR", 4m }, new[] { "Campo1", "Campo2", "Campo4", "Numero2" }.Select(k => d[k]));
        }

        [Fact]
        public void ImpTesteo_ResultLines_OkOrFaultWithItsReason()
        {
            DataSet ds = informe.ImpTesteo(9701);
            // This header puts the test date in Campo6 and the end date in Campo5.
            Assert.Equal(new object[] { "03/03/2024", "05/03/2024", 701m }, new[] { "Campo6", "Campo5", "Numero1" }.Select(k => Cabecera(ds)[k]));
            // Row order is not fixed, so the lines are sorted by quantity.
            var lineas = Detalle(ds).OrderBy(r => r["Numero2"]).SelectMany(r => new[] { r["Campo4"], r["Campo5"], r["Campo6"], r["Numero2"] });
            // Result state 0 gives OK with an empty reason; state 1 gives FALLA with the
            // description of failure reason 9701.
            Assert.Equal(new object[] { "BIEN", "OK", "", 1m, "MAL", "FALLA", "NO PRENDE", 2m }, lineas);
        }

        [Fact]
        public void InfOrdenTrabajoFecha_TipoChoosesTheDateAndTheOrder_ConditionFilters()
        {
            // The range texts S1 to T2 match no real numbers yet all rows come back, so filtering
            // here comes only from the condition argument and the texts are only echoed in the
            // header. With 0 in the first flag the movement date is used, so 602 (03/02) precedes
            // 601 (05/02). There is one row per problem line: two for 601 and one for 602.
            DataSet ds = informe.infOrdenTrabajoFecha("S1", "S2", "C1", "C2", "1", "9", "R1", "R2", "CL1", "CL2", "T1", "T2", "01/01/2024", "31/12/2024", 0, 1, "", 1);
            Assert.Equal(new[] { "602", "601", "601" }, Columna(ds, "Campo6"));
            Assert.Equal(new[] { "03/02/2024", "05/02/2024", "05/02/2024" }, Columna(ds, "Campo3"));
            DataRow d = Detalle(ds).Single(r => (decimal)r["Numero1"] == 2);
            Assert.Equal(new object[] { "2", "ZETA", "C1", "GOMEZ ANA", "PANTALLA", "SONY", "SI", "7790001", "01/02/2024", "10:00:00", "PEREZ", "501" },
                         new[] { "Campo1", "Campo2", "Campo7", "Campo8", "Campo12", "Campo13", "Campo16", "Campo17", "Campo19", "Campo20", "Campo23", "Campo24" }.Select(k => d[k]));
            // Campo16 is upper case in this report, SI or NO, and 602 yields NO.
            Assert.Equal("NO", Detalle(ds)[0]["Campo16"]);
            DataRow c = Cabecera(ds);
            // Campo2 and Campo15 echo range arguments and Campo13 the end date.
            Assert.Equal(new object[] { "EMPRESA PRUEBA", "S1", "31/12/2024", "Movimiento", "R1", 1m, 1m }, new[] { "Campo1", "Campo2", "Campo13", "Campo14", "Campo15", "Numero1", "Numero2" }.Select(k => c[k]));

            // Flag 1 switches to the process date, 601 (06/02) before 602 (09/02), and labels it
            // Proceso.
            ds = informe.infOrdenTrabajoFecha("", "", "", "", "", "", "", "", "", "", "", "", "", "", 1, 0, "", 0);
            Assert.Equal(new[] { "601", "601", "602" }, Columna(ds, "Campo6"));
            Assert.Equal("06/02/2024", Detalle(ds)[0]["Campo3"]);
            Assert.Equal("Proceso", Cabecera(ds)["Campo14"]);

            // The condition is appended to the query, here leaving only order 602.
            ds = informe.infOrdenTrabajoFecha("", "", "", "", "", "", "", "", "", "", "", "", "", "", 0, 0, "AND OTC.NUMOT >= 602 ", 0);
            Assert.Equal(new[] { "602" }, Columna(ds, "Campo6"));
        }

        [Fact]
        public void InfOrdenTrabajoCliente_OrdersByProcessDate()
        {
            // Rows follow the process date.
            DataSet ds = informe.infOrdenTrabajoCliente("S1", "S2", "C1", "C2", "1", "9", "R1", "R2", "CL1", "CL2", "T1", "T2", "01/01/2024", "31/12/2024", 1, 1, "", 1);
            Assert.Equal(new[] { "601", "601", "602" }, Columna(ds, "Campo6"));
            Assert.Equal(new[] { "06/02/2024", "06/02/2024", "09/02/2024" }, Columna(ds, "Campo3"));
            // Order 602 has no reception, so its Campo19 is empty.
            Assert.Equal(new[] { "501", "501", "" }, Columna(ds, "Campo19"));
            // Problem lines within an order have no fixed order, hence the sort.
            Assert.Equal(new[] { "NO ENCIENDE", "PANTALLA", "RUIDO" }, Columna(ds, "Campo12").OrderBy(x => x));
            // The header echoes the CL1 and R2 range arguments.
            Assert.Equal(new object[] { "Proceso", "CL1", "R2" }, new[] { "Campo14", "Campo8", "Campo16" }.Select(k => Cabecera(ds)[k]));
        }

        [Fact]
        public void InfOrdenTrabajoEquiposTaller_OrdenTipoAndEstadoLabels()
        {
            // With flags 0 and 0, the header labels read Fecha Recepción then Fecha Prometido.
            DataSet ds = informe.infOrdenTrabajoEquiposTaller("S1", "S2", "C1", "C2", "1", "9", "CL1", "CL2", "T1", "T2", "01/01/2024", "31/12/2024", 0, 0, 0, "", 1);
            Assert.Equal(new[] { "601", "602" }, Columna(ds, "Campo6"));
            // Campo19 carries the promised dates 10/02 and 12/02.
            Assert.Equal(new[] { "10/02/2024", "12/02/2024" }, Columna(ds, "Campo19"));
            Assert.Equal(new[] { "T1", "T1" }, Columna(ds, "Campo9"));
            Assert.Equal(new object[] { "Fecha Recepción", "Fecha Prometido", "Todos" }, new[] { "Campo14", "Campo15", "Campo16" }.Select(k => Cabecera(ds)[k]));

            // Flags 1 and 1 swap the two labels and list 602 before 601. Estado 3 labels the
            // header En Reparación while both orders, of states 1 and 0, still come back.
            ds = informe.infOrdenTrabajoEquiposTaller("", "", "", "", "", "", "", "", "", "", "", "", 1, 1, 3, "", 0);
            Assert.Equal(new[] { "602", "601" }, Columna(ds, "Campo6"));
            Assert.Equal(new object[] { "Fecha Prometido", "Fecha Recepción" }, new[] { "Campo14", "Campo15" }.Select(k => Cabecera(ds)[k]));

            string[] estados = { "Todos", "Sin Revisar", "Presupuestado", "En Reparación", "Reparación Terminada", "Entregado", "Rechazada" };
            // Each estado value from 0 to 6 maps to its label in Campo16.
            for (byte e = 0; e < estados.Length; e++)
                Assert.Equal(estados[e], Cabecera(informe.infOrdenTrabajoEquiposTaller("", "", "", "", "", "", "", "", "", "", "", "", 2, 0, e, "", 0))["Campo16"]);
        }

        [Fact]
        public void InfOrdenTrabajoCerradaFecha_OnlyClosedOrders()
        {
            // Only 601 has a closing date, and its two problem lines make the two rows.
            DataSet ds = informe.infOrdenTrabajoCerradaFecha("S1", "S2", "C1", "C2", "1", "9", "CL1", "CL2", "T1", "T2", "01/01/2024", "31/12/2024", 1, "", 1);
            Assert.Equal(new[] { "601", "601" }, Columna(ds, "Campo6"));
            DataRow d = Detalle(ds)[0];
            // Campo3 carries the closing date 08/02, while the movement and process dates move to
            // Campo5 and Campo9.
            Assert.Equal(new object[] { "08/02/2024", "OT", "05/02/2024", "06/02/2024", "Si", "NO ENCIENDE", 1m }, new[] { "Campo3", "Campo4", "Campo5", "Campo9", "Campo16", "Campo12", "Numero1" }.Select(k => d[k]));
            Assert.Equal(new object[] { "S1", 1m, 1m }, new[] { "Campo2", "Numero1", "Numero2" }.Select(k => Cabecera(ds)[k]));
        }

        [Fact]
        public void InfOrdenTrabajoAutorizadaFecha_OnlyAuthorizedOrders()
        {
            // 601 is the only order with an authorization date, 07/02, so 602 is absent.
            DataSet ds = informe.infOrdenTrabajoAutorizadaFecha("S1", "S2", "C1", "C2", "1", "9", "CL1", "CL2", "T1", "T2", "01/01/2024", "31/12/2024", 0, "", 1);
            Assert.Equal(new[] { "601", "601" }, Columna(ds, "Campo6"));
            Assert.Equal(new[] { "07/02/2024", "07/02/2024" }, Columna(ds, "Campo3"));
            // The second problem line, PANTALLA, appears once.
            Assert.Equal(new[] { "PANTALLA" }, Detalle(ds).Where(r => (decimal)r["Numero1"] == 2).Select(r => r["Campo12"]));
        }

        [Fact]
        public void InfOrdenTrabajoConsulta_TipoChoosesTheDateAndTheOrder()
        {
            // As in infOrdenTrabajoFecha, flag 0 orders by movement date and 1 by process date.
            DataSet ds = informe.infOrdenTrabajoConsulta("S1", "S2", "C1", "C2", "1", "9", "CL1", "CL2", "T1", "T2", "01/01/2024", "31/12/2024", 0, 0, "", 1);
            Assert.Equal(new[] { "602", "601", "601" }, Columna(ds, "Campo6"));
            Assert.Equal(new[] { "03/02/2024", "05/02/2024", "05/02/2024" }, Columna(ds, "Campo3"));
            // Campo16 is mixed case in this report.
            Assert.Equal(new[] { "No", "Si", "Si" }, Columna(ds, "Campo16"));
            Assert.Equal(new object[] { "Movimiento", 0m, 1m }, new[] { "Campo14", "Numero1", "Numero2" }.Select(k => Cabecera(ds)[k]));

            ds = informe.infOrdenTrabajoConsulta("", "", "", "", "", "", "", "", "", "", "", "", 1, 0, "", 0);
            Assert.Equal(new[] { "601", "601", "602" }, Columna(ds, "Campo6"));
            Assert.Equal(new[] { "06/02/2024", "06/02/2024", "09/02/2024" }, Columna(ds, "Campo3"));
            Assert.Equal("Proceso", Cabecera(ds)["Campo14"]);
        }

        [Fact]
        public void InfOrdenTrabajoPresupuestoVentas_QuotationAndSaleOrBlank()
        {
            // Order 602 has no quotation or sale, so its fields are empty and its amounts 0.
            DataSet ds = informe.infOrdenTrabajoPresupuestoVentas("S1", "S2", "C1", "C2", "1", "9", "CL1", "CL2", "T1", "T2", "01/01/2024", "31/12/2024", "");
            string[] campos = { "Campo3", "Campo7", "Campo8", "Numero1", "Campo9", "Numero2", "Campo10", "Numero3" };
            Assert.Equal(new object[] { "T1 PEREZ", "602", "03/02/2024", 80m, "", 0m, "", 0m }, campos.Select(k => Detalle(ds)[0][k]));
            // For 601, quotation 801 totals 100 + 50 = 150 and sale 901 totals 100 + 50 + 10 =
            // 160, IVA included; Campo3 joins the technician's number and name.
            Assert.Equal(new object[] { "T1 PEREZ", "601", "05/02/2024", 150m, "801", 150m, "901", 160m }, campos.Select(k => Detalle(ds)[1][k]));
            Assert.Equal("S1", Cabecera(ds)["Campo2"]);
        }

        [Fact]
        public void InfMovimientoPresupuesto_ActiveQuotations_OtherCurrenciesConverted()
        {
            // Only quotations in state 0 are listed, so 803 is left out. Quotation 801 is in
            // guaraníes: 2 units at gross 100 and net 90 give 180 and a discount of 2 × 10 = 20.
            // At rate 1, the converted columns Numero6 and Numero7 repeat those amounts.
            DataSet ds = informe.InfMovimientoPresupuesto(9701, "GUARANIES", "2", 0, "2", "ZETA", "2", "ZETA", "C1", "GOMEZ", "C1", "GOMEZ", "V1", "LOPEZ", "V1", "LOPEZ",
                                                          "7790001", "TELEVISOR", "7790001", "TELEVISOR", "01/02/2024", "29/02/2024", "", 1);
            Assert.Equal(new[] { "801", "802" }, Columna(ds, "Campo4"));
            DataRow d = Detalle(ds)[0];
            Assert.Equal(new object[] { "2", "ZETA", "04/02/2024", "ORDEN DE TRABAJO", "GOMEZ ANA", "TELEVISOR", "LOPEZ", "GS", 2m, 100m, 90m, 180m, 20m, 180m, 20m },
                         new[] { "Campo1", "Campo11", "Campo2", "Campo3", "Campo5", "Campo6", "Campo7", "Campo8", "Numero1", "Numero2", "Numero3", "Numero4", "Numero5", "Numero6", "Numero7" }.Select(k => d[k]));
            // Quotation 802 is in dollars at 7000: Numero4 keeps its own total 10, while the
            // converted figure is 35000 and there is no discount.
            Assert.Equal(new object[] { 10m, 35000m, 0m }, new[] { "Numero4", "Numero6", "Numero7" }.Select(k => Detalle(ds)[1][k]));
            // The header echoes the currency name, the start date and the product range.
            Assert.Equal(new object[] { "GUARANIES", 2m, "01/02/2024", "TELEVISOR", 1m }, new[] { "Campo14", "Numero2", "Campo24", "Campo22", "Numero1" }.Select(k => Cabecera(ds)[k]));
        }

        [Fact]
        public void InfOrdenTesteo_PercentageTestedOnlyWhenSomethingWasTested()
        {
            // Campo7 joins the document type and the test number.
            DataSet ds = informe.infOrdenTesteo("S1", "S2", "C1", "C2", "1", "9", "T1", "T2", "01/03/2024", "31/03/2024", "", "", "", 77);
            Assert.Equal(new[] { "OT / 701", "OT / 702" }, Columna(ds, "Campo7"));
            DataRow d = Detalle(ds)[0];
            // Test 701 has 4 units assigned and result lines of 1 + 2 = 3 tested, so Campo11 is 3
            // / 4 = 75 %.
            Assert.Equal(new object[] { "T1 PEREZ", "01/03/2024", "05/03/2024", "03/03/2024", "7790001", "TELEVISOR", 4m, 3m, 5m, "75" },
                         new[] { "Campo3", "Campo6", "Campo9", "Campo10", "Campo12", "Campo13", "Numero2", "Numero3", "Numero4", "Campo11" }.Select(k => d[k]));
            // Test 702 has 2 units assigned and none tested, and Campo11 holds no value at all.
            Assert.Equal(new object[] { 2m, 0m, DBNull.Value }, new[] { "Numero2", "Numero3", "Campo11" }.Select(k => Detalle(ds)[1][k]));
            Assert.Equal(new object[] { "S1", "01/03/2024" }, new[] { "Campo2", "Campo12" }.Select(k => Cabecera(ds)[k]));
        }

        [Fact]
        public void InfRangoProveedores_TipoChoosesPaddedOrTextZoneOrder()
        {
            // Zone numbers are 2 for P1 and 10 for P2. With flag 1 they sort as padded numbers, 2
            // before 10. With 0 they sort as text, where "10" precedes "2", so P2 comes first.
            DataSet ds = informe.infRangoProveedores("P1", "P2", "01/01/2024", "31/12/2024", "2", "10", 1, "", "ASC", 1);
            Assert.Equal(new[] { "P1", "P2" }, Columna(ds, "Campo1"));
            DataRow d = Detalle(ds)[0];
            // An empty WEB is shown as a single space, and Campo16 is the zone number.
            Assert.Equal(new object[] { "RUIZ JOSE", "111", "111-1", "AV 1", "CENTRO", "a@b", " ", "15/01/2024", "2" },
                         new[] { "Campo2", "Campo3", "Campo4", "Campo5", "Campo6", "Campo10", "Campo12", "Campo15", "Campo16" }.Select(k => d[k]));
            // Campo2 and Campo5 echo the supplier range, Campo3 and Campo6 the zone range, and
            // Numero1 the flag.
            Assert.Equal(new object[] { "P1", "P2", "2", "10", 1m }, new[] { "Campo2", "Campo5", "Campo3", "Campo6", "Numero1" }.Select(k => Cabecera(ds)[k]));

            ds = informe.infRangoProveedores("", "", "", "", "", "", 0, "", "ASC", 0);
            Assert.Equal(new[] { "P2", "P1" }, Columna(ds, "Campo1"));
        }

        [Fact]
        public void InfSucursal_AlphabeticalOrByNumber()
        {
            // 0 sorts by name.
            DataSet ds = informe.infSucursal(0);
            Assert.Equal(new[] { "ALFA", "ZETA" }, Columna(ds, "Campo2"));
            // ALFA has no hours or zone, so those fields are empty, and its parent is branch 2,
            // ZETA.
            Assert.Equal(new object[] { "10", "CALLE 2", "333", "", "", "2", "ZETA" }, new[] { "Campo1", "Campo3", "Campo4", "Campo5", "Campo6", "Campo7", "Campo8" }.Select(k => Detalle(ds)[0][k]));
            // ZETA has hours and the zone CENTRO but no parent, so Campo7 is empty.
            Assert.Equal(new object[] { "8 A 18", "CENTRO", "" }, new[] { "Campo5", "Campo6", "Campo7" }.Select(k => Detalle(ds)[1][k]));
            Assert.Equal(new object[] { "EMPRESA PRUEBA", "Alfabético" }, new[] { "Campo1", "Campo2" }.Select(k => Cabecera(ds)[k]));

            // 1 sorts by number, so 2 comes before 10.
            ds = informe.infSucursal(1);
            Assert.Equal(new[] { "2", "10" }, Columna(ds, "Campo1"));
            Assert.Equal("Numérico", Cabecera(ds)["Campo2"]);
        }

        [Fact]
        public void ReportClassShowsItsDataInTheViewer()
        {
            // The report class is bound to the DataSet of order 601. The viewer's first control is
            // expected to show that data as text, each field as "name: value" and the fields of a
            // row joined by " | ".
            Reportes.impOrdenTrabajo reporte = new Reportes.impOrdenTrabajo();
            reporte.SetDataSource(informe.ImpOrdenTrabajo(9701));
            CrystalReportViewer visor = new CrystalReportViewer { DisplayGroupTree = false, ReportSource = reporte };
            string texto = visor.Controls[0].Text;
            Assert.Contains("Campo6: GOMEZ ANA", texto);
            Assert.Contains("Campo1: NO ENCIENDE | Numero1: 1", texto);
            Assert.Contains("Campo1: PANTALLA | Numero1: 2", texto);
            // IndexOf compares the first positions of the two table names, so the header section
            // must come first.
            Assert.True(texto.IndexOf("Cabecera") < texto.IndexOf("Detalle"));
        }
    }
}

/*
 * Turns report filters into filled DataSets for the report wrappers. Each public method builds a
 * SQL string, loads the Informes.xsd layout into one shared DataSet, adds one Detalle row per
 * result row and then a single Cabecera row holding the company name and the filter ranges. Every
 * method reuses the same instance fields (ds, sql, cmd, sqlc, dr, row), so calls must not overlap,
 * and the DataSet a call returns is the same object the next call clears and refills. The
 * constructor fixes the company code and name used by later calls. Errors are shown in a message
 * box and swallowed, and ds comes back with whatever rows were added before the failure.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Microsoft.VisualBasic;
using System.IO;
using System.Windows.Forms;

namespace TalnoTec
{

    /// <summary>
    /// Builds the data of every report: each method fills the Cabecera (header) and Detalle (lines)
    /// tables of the DataSet whose schema is Informes.xsd beside this library.
    /// </summary>
    public partial class Informes
	{
        /// <summary>
        /// Single DataSet handed back by every method; a caller that keeps it sees its rows
        /// replaced by the next report call on this instance.
        /// </summary>
        DataSet ds = new DataSet();
        string sql = "";
        /// <summary>
        /// Resolved next to the assembly file rather than the working directory, so the layout is
        /// found however the program was started.
        /// </summary>
        string direccion = Path.Combine(Path.GetDirectoryName(typeof(Informes).Assembly.Location), "Informes.xsd");
        /// <summary>
        /// ser is used only through Abrir and Cerrar, which bracket every query run on sqlc; Abrir
        /// must leave sqlc ready for ExecuteReader.
        /// </summary>
        BD.ABD ser = new BD.ABD();
        SqlConnection sqlc = new SqlConnection();
        /// <summary>
        /// Shared command object reused by every method; infSucursal adds a parameter to it, so it
        /// clears Parameters before and after its query.
        /// </summary>
        SqlCommand cmd = new SqlCommand();
        SqlDataReader dr;
        DataRow row;
        /// <summary>
        /// Company code filtered on by every query except infOrdenTesteo, which takes its own
        /// codEmpresa argument instead.
        /// </summary>
        long empCodigo;
        string empDescripcion;

        public Informes(long empCodigo, string empDescripcion)
        {
            this.empCodigo = empCodigo;
            this.empDescripcion = empDescripcion;
        }

        /// <summary>
        /// Work orders with one Detalle row per problem line. The inner join on OTPROBLEMADETALLE
        /// repeats an order once for each of its lines, so an order with three lines yields three
        /// rows sharing Campo1 to Campo11, and it leaves out orders with no lines. tipo 0 dates and
        /// sorts by movement date, and any other value uses process date. detalle and titulo are
        /// only passed through to the Cabecera row.
        /// </summary>
        public DataSet infOrdenTrabajoFecha(string desdeSucursal, string hastaSucursal, string desdeComprobante, string hastaComprobante, string desdeNumero, string hastaNumero, string desdeNroRecepcion, string hastaNroRecepcion, string desdeCliente, string hastaCliente, string desdeTecnico, string hastaTecnico, string desdeFecha, string hastaFecha, byte tipo, byte detalle, string condicion, byte titulo)
        { 
            // Clear empties the rows left by the previous report before new ones are added.
            ds.Clear();
            sql = "";
            // condicion goes in verbatim after the company filter and straight before ORDER BY
            // with no space between, so a non-empty condition must start with a connector such as
            // AND and end with whitespace.
            sql = "SELECT OTC.NUMOT, OTC.CODOT, OTC.CODCOMPROBANTE, TCO.NUMTIPOCOMPRO, " +
            "TCO.DESCOMPROBANTE, OTC.CODCLIENTE, CLI.NUMCLIENTE, RTRIM(CLI.APELLIDO) + ' ' + " +
            "RTRIM(CLI.NOMBRE) AS DESCLIENTE, OTC.CODSUCURSAL, SUC.NUMSUCURSAL, " +
            "SUC.DESSUCURSAL, OTC.CODTECNICO, OTE.NUMTECNICO, OTE.DESTECNICO, " +
            "CONVERT(VARCHAR(10), OTC.FECHAMOVIMIENTO, 103) AS FECHAMOVIMIENTO, " +
            "OTC.FECHAMOVIMIENTO AS FECHAMOVIMIENTOORDEN, CONVERT(VARCHAR(10), OTC.FECHAPROCESO, 103)" +
            " AS FECHAPROCESO, OTC.OBSERVACION, OTC.FECHAPROCESO AS FECHAPROCESOORDEN, " +
            "ISNULL(CONVERT(VARCHAR(10), OTC.FECHAAUTORI, 103), '') AS FECHAAUTORI, " +
            "ISNULL(CONVERT(VARCHAR(10), OTC.FECHACIERRE, 103), '') AS FECHACIERRE, OTC.ESTADO, " +
            "OTC.MARCA, OTC.MODELO, OTC.ESN, OTC.TOTALOT, CONVERT(VARCHAR(10), OTC.FECHARECEPCION, 103) AS FECHARECEPCION, " +
            "OTC.HORARECEPCION, CONVERT(VARCHAR(10), OTC.FECHAPROMETIDO, 103) AS FECHAPROMETIDO, " +
            "OTC.HORAPROMETIDO, OTC.CODTECNICOASIGNADO, RTRIM(TA.NUMTECNICO) AS NUMTECNICOASIGNADO, " +
            "RTRIM(TA.DESTECNICO) AS DESTECNICOASIGNADO, OTC.CODPRODUCTO, PRO.CODIGOBARRA, " +
            "PRO.DESPRODUCTO, MAR.DESMARCA, OTD.CODDETALLE, OTD.DESCRIPCION, R.NUMRECEPCION " +
            "FROM OTCABECERA OTC INNER JOIN TIPOCOMPROBANTE TCO ON TCO.CODCOMPROBANTE = OTC.CODCOMPROBANTE " +
            "INNER JOIN CLIENTES CLI ON CLI.CODCLIENTE = OTC.CODCLIENTE INNER JOIN SUCURSAL SUC ON SUC.CODSUCURSAL = OTC.CODSUCURSAL " +
            "INNER JOIN OTTECNICO OTE ON OTE.CODTECNICO = OTC.CODTECNICO INNER JOIN PRODUCTOS PRO ON PRO.CODPRODUCTO = OTC.CODPRODUCTO " +
            "INNER JOIN MARCA MAR ON MAR.CODMARCA = PRO.CODMARCA LEFT OUTER JOIN OTTECNICO TA ON OTC.CODTECNICOASIGNADO = TA.CODTECNICO " +
            "LEFT OUTER JOIN OTRECEPCION R ON R.CODRECEPCION = OTC.CODRECEPCION INNER JOIN OTPROBLEMADETALLE OTD ON OTC.CODOT = OTD.CODOT " +
            "WHERE OTC.CODEMPRESA = " + empCodigo + " " + condicion + "ORDER BY SUC.NUMSUCURSAL, ";
            // Sorting uses the raw datetime aliases, not the style 103 dd/mm/yyyy text, because
            // sorting the text would compare the day first and mix months and years.
            if (tipo == 0)sql += "FECHAMOVIMIENTOORDEN, TCO.NUMTIPOCOMPRO, OTC.NUMOT"; else
            {
                sql += "FECHAPROCESOORDEN, TCO.NUMTIPOCOMPRO, OTC.NUMOT ";
            }
            try
            {
                // The layout has to be read before the table lookups below, since the Detalle and
                // Cabecera tables come from this file.
                ds.ReadXml(direccion);
                // A failure here or in any read below jumps to the catch, and the finally still
                // hands sqlc to Cerrar.
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                while(dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["NUMSUCURSAL"];
                    row["Campo2"] = dr["DESSUCURSAL"];
                    // Campo3 carries whichever date the ORDER BY used, so the printed date matches
                    // the sort.
                    if (tipo == 0) row["Campo3"] = dr["FECHAMOVIMIENTO"]; else
                    {
                        row["Campo3"] = dr["FECHAPROCESO"];
                    }
                    row["Campo4"] = dr["NUMTIPOCOMPRO"];
                    row["Campo5"] = dr["DESCOMPROBANTE"];
                    row["Campo6"] = dr["NUMOT"];
                    row["Campo7"] = dr["NUMCLIENTE"];
                    row["Campo8"] = dr["DESCLIENTE"];
                    row["Campo9"] = dr["NUMTECNICO"];
                    row["Campo10"] = dr["DESTECNICO"];
                    row["Campo11"] = dr["OBSERVACION"];
                    row["Numero1"] = dr["CODDETALLE"];
                    row["Campo12"] = dr["DESCRIPCION"];
                    row["Campo13"] = dr["MARCA"];
                    row["Campo14"] = dr["MODELO"];
                    row["Campo15"] = dr["ESN"];
                    // ESTADO is compared as a number: 0 prints as NO, and every other value prints
                    // as SI.
                    if (Convert.ToDecimal(dr["ESTADO"]) == 0)row["Campo16"] = "NO"; else
                    {
                        row["Campo16"] ="SI";
                    }
                    row["Campo17"] = dr["CODIGOBARRA"];
                    row["Campo18"] = dr["DESPRODUCTO"];
                    row["Campo19"] = dr["FECHARECEPCION"];
                    row["Campo20"] = dr["HORARECEPCION"];
                    row["Campo21"] = dr["FECHAPROMETIDO"];
                    row["Campo22"] = dr["HORAPROMETIDO"];
                    // DESTECNICOASIGNADO comes from a left join, so an order without an assigned
                    // technician puts DBNull here instead of dropping out.
                    row["Campo23"] = dr["DESTECNICOASIGNADO"];
                    row["Campo24"] = dr["NUMRECEPCION"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                
                // One Cabecera row is added per call, after all Detalle rows; it is never reached
                // if the query or a read threw.
                row = ds.Tables["Cabecera"].NewRow();
                // Numero2 and Numero1 of the header hold the caller's titulo and detalle bytes
                // unchanged.
                row["Numero2"] = titulo;
                row["Campo1"] = empDescripcion;
                row["Campo2"] = desdeSucursal;
                row["Campo3"] = hastaSucursal;
                row["Campo4"] = desdeComprobante;
                row["Campo5"] = hastaComprobante;
                row["Campo6"] = desdeNumero;
                row["Campo7"] = hastaNumero;
                row["Campo8"] = desdeCliente;
                row["Campo9"] = hastaCliente;
                row["Campo10"] = desdeTecnico;
                row["Campo11"] = hastaTecnico;
                row["Campo12"] = desdeFecha;
                row["Campo13"] = hastaFecha;
                // Campo14 names the date type chosen by tipo, mirroring the ordering and the
                // Campo3 date above.
                if (tipo == 0) row["Campo14"] = "Movimiento"; else
                {
                    row["Campo14"] = "Proceso";
                }
                row["Campo15"] = desdeNroRecepcion;
                row["Campo16"] = hastaNroRecepcion;
                row["Numero1"] = detalle;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                // The exception text goes to a message box and is not rethrown, so the caller
                // still gets ds back, possibly with Detalle rows and no Cabecera row.
                Interaction.MsgBox(ex.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            // Returned even after an error, so an empty Detalle table can mean either no matches
            // or a failed query.
            return ds;
        }

        /// <summary>
        /// Work orders with their quotation and sale totals, one Detalle row per order, sorted by
        /// branch and then assigned technician. Only technicians with RECEPCION = 0 are joined, and
        /// the inner join on CODTECNICOASIGNADO drops orders without an assigned technician. The
        /// sale is reached through the quotation's CODVENTA, so an order without a quotation shows
        /// no sale.
        /// </summary>
        public DataSet infOrdenTrabajoPresupuestoVentas(string desdeSucursal, string hastaSucursal, string desdeComprobante, string hastaComprobante, string desdeNumero, string hastaNumero, string desdeCliente, string hastaCliente, string desdeTecnico, string hastaTecnico, string desdeFecha, string hastaFecha, string condicion)
        {
            ds.Clear();
            sql = "";
            // The quotation total adds only the taxed and exempt amounts, while the sale total
            // also adds TOTALIVA; ISNULL turns a missing quotation or sale into number 0 and total
            // 0.
            sql = " SELECT T.NUMTECNICO, T.DESTECNICO, CONVERT(char(10), OT.FECHAMOVIMIENTO" +
" , 103) FECHA, OT.TOTALOT TOTAL, OT.NUMOT,\r\n" +
" S.NUMSUCURSAL, S.DESSUCURSAL, ISNULL(PV.NUMPRESUPUESTO, 0) NUMPRESUPUESTO, ISNULL(PV.TOTALGRAVADA, 0) + ISNULL(PV.TOTALEXENTA, 0) TOTALPRESUPUESTO, \r\n" +
" ISNULL(V.NUMVENTA, 0) NUMVENTA, ISNULL(V.TOTALGRAVADA, 0) + ISNULL(V.TOTALEXENTA, 0) + ISNULL(V.TOTALIVA, 0) TOTALVENTA \r\n" +
" FROM OTCABECERA OT\r\n" +
" INNER JOIN OTTECNICO T ON T.CODTECNICO=OT.CODTECNICOASIGNADO\r\n" +
" INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE\r\n" +
" INNER JOIN CLIENTES C ON OT.CODCLIENTE = C.CODCLIENTE\r\n" +
" INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL\r\n" +
" LEFT OUTER JOIN PRESUPUESTOVENTAS PV ON OT.CODPRESUPUESTO = PV.CODPRESUPUESTO\r\n" +
" LEFT OUTER JOIN VENTAS V ON PV.CODVENTA = V.CODVENTA\r\n" +
" WHERE T.RECEPCION= 0 AND /*ISNULL(OT.CODPRESUPUESTO, 0) > 0 AND*/ OT.CODEMPRESA = " + empCodigo + " " + condicion + "\r\n" +
" ORDER BY OT.CODSUCURSAL, T.NUMTECNICO, OT.FECHAMOVIMIENTO";
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["NUMSUCURSAL"];
                    row["Campo2"] = dr["DESSUCURSAL"];
                    // Technician number and name are joined with one space into a single text
                    // column used as the technician label.
                    row["Campo3"] = dr["NUMTECNICO"] + " " + dr["DESTECNICO"];
                    row["Campo7"] = dr["NUMOT"];
                    row["Campo8"] = dr["FECHA"];
                    row["Numero1"] = dr["TOTAL"];
                    // The 0 placed by ISNULL marks a missing quotation: Campo9 is then blank and
                    // Numero2 is 0, so the report shows an empty number rather than a zero.
                    if (!(Convert.ToString(dr["NUMPRESUPUESTO"]) == "0"))
                    {
                        row["Campo9"] = dr["NUMPRESUPUESTO"];
                        row["Numero2"] = dr["TOTALPRESUPUESTO"];
                    }
                    else
                    {
                        row["Campo9"] = "";
                        row["Numero2"] = 0;
                    }
                    // The same rule applies to the sale, with its total in Numero3 and its number
                    // in Campo10.
                    if (!(Convert.ToString(dr["NUMVENTA"]) == "0"))
                    {
                        row["Numero3"] = dr["TOTALVENTA"];
                        row["Campo10"] = dr["NUMVENTA"];
                    }
                    else
                    {
                        row["Numero3"] = 0;
                        row["Campo10"] = "";
                    }
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                // This header carries no date type, detalle or titulo, unlike
                // infOrdenTrabajoFecha, so Campo14 to Campo16 and the Numero columns stay unset.
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                row["Campo2"] = desdeSucursal;
                row["Campo3"] = hastaSucursal;
                row["Campo4"] = desdeComprobante;
                row["Campo5"] = hastaComprobante;
                row["Campo6"] = desdeNumero;
                row["Campo7"] = hastaNumero;
                row["Campo8"] = desdeCliente;
                row["Campo9"] = hastaCliente;
                row["Campo10"] = desdeTecnico;
                row["Campo11"] = hastaTecnico;
                row["Campo12"] = desdeFecha;
                row["Campo13"] = hastaFecha;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }

        /// <summary>
        /// Testing orders, with one Detalle row per testing order and product, showing the assigned
        /// and tested quantities and a completion percentage. The company filter uses the
        /// codEmpresa argument, not the value given to the constructor.
        /// </summary>
        public DataSet infOrdenTesteo(string desdeSucursal, string hastaSucursal, string desdeComprobante, string hastaComprobante, string desdeNumero, string hastaNumero, string desdeTecnico, string hastaTecnico, string desdeFechaAsignacion, string hastaFechaAsignacion, string desdeFechaTesteo, string hastaFechaTesteo, string condicion, long codEmpresa)
        {
            ds.Clear();
            sql = "";
            // condicion is appended right after the company code with no space, so it must begin
            // with one, as in " AND ...". Grouping by TE.CODTESTEO and TD.CODPRODUCTO keeps the
            // per-order columns constant inside each group, so MAX just picks that value.
            // punto_producto is grouped on because it is the one column left unaggregated.
            sql = " SELECT MAX(TE.CODTESTEO) AS CODIGO, MAX(CONVERT(VARCHAR(10), \r\n" +
" TE.FECHAASIGNADA, 103)) AS FECHAASIGNADA, MAX(S.NUMSUCURSAL) SUCURSAL,\r\n" +
" MAX(CONVERT(VARCHAR(10), TE.FECHAFIN, 103)) AS FECHAFIN, \r\n" +
" MAX(CONVERT(VARCHAR(10), TE.FECHATESTEO, 103)) AS FECHATESTEO,  \r\n" +
" MAX(RTRIM(TC.NUMTIPOCOMPRO + ' / ' + CAST(TE.NUMTESTEO AS VARCHAR))) AS NUMTESTEO,  \r\n" +
" MAX(NUMSUCURSAL) AS NUMSUCURSAL , MAX(T.DESTECNICO) AS DESTECNICO, MAX(T.NUMTECNICO) AS NUMTECNICO, \r\n" +
" MAX(P.DESPRODUCTO) PRODUCTO, MAX(P.CODIGOBARRA) CODIGOBARRA, \r\n" +
" MAX(ISNULL(TD.CANTIDADASIGNADA, 0)) AS CANTIDADASIGNADA, ISNULL(P.punto_producto, 0) AS punto_producto, \r\n" +
" SUM(ISNULL(TDO.CANTIDAD, 0)) As CANTIDADTESTEO \r\n" +
" FROM TESTEO TE \r\n" +
" INNER JOIN TESTEODETALLE TD On TE.CODTESTEO = TD.CODTESTEO \r\n" +
" LEFT JOIN TESTEODETALLE_OBS TDO On TE.CODTESTEO = TDO.CODTESTEO And TDO.CODPRODUCTO = TD.CODPRODUCTO \r\n" +
" INNER JOIN TIPOCOMPROBANTE TC On TE.CODCOMPROBANTE = TC.CODCOMPROBANTE  \r\n" +
" INNER JOIN SUCURSAL S On TE.CODSUCURSAL = S.CODSUCURSAL   \r\n" +
" INNER JOIN OTTECNICO T On TE.CODTECNICO = T.CODTECNICO  \r\n" +
" LEFT JOIN PRODUCTOS P On TD.CODPRODUCTO = P.CODPRODUCTO \r\n" +
" WHERE TE.CODEMPRESA = " + codEmpresa + condicion + "\r\n" +
" GROUP BY  TE.CODTESTEO, TD.CODPRODUCTO, P.punto_producto \r\n" +
" ORDER BY SUCURSAL, CODIGO ASC ";
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo3"] = dr["NUMTECNICO"] + " " + dr["DESTECNICO"];
                    row["Campo7"] = dr["NUMTESTEO"];
                    row["Campo6"] = dr["FECHAASIGNADA"];
                    row["Campo9"] = dr["FECHAFIN"];
                    row["Campo10"] = dr["FECHATESTEO"];
                    row["Numero2"] = dr["CANTIDADASIGNADA"];
                    // The alias is punto_producto in lower case; the reader's name lookup falls
                    // back to a case-insensitive match, so PUNTO_PRODUCTO still finds it.
                    row["Numero4"] = dr["PUNTO_PRODUCTO"];
                    row["Numero3"] = dr["CANTIDADTESTEO"];
                    row["Campo12"] = dr["CODIGOBARRA"];
                    row["Campo13"] = dr["PRODUCTO"];
                    // The percentage tested is CANTIDADTESTEO * 100 / CANTIDADASIGNADA, worked out
                    // only when both are non-zero; for example, 3 tested of 4 assigned gives 75.
                    // Otherwise Campo11 stays DBNull, which also avoids a division by zero.
                    if (!(Convert.ToDouble(dr["CANTIDADTESTEO"]) == 0) && Convert.ToDouble(dr["CANTIDADASIGNADA"]) != 0) row["Campo11"] = (Convert.ToDouble(dr["CANTIDADTESTEO"]) * 100) / Convert.ToDouble(dr["CANTIDADASIGNADA"]);
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                // Of the date filters, only the assignment range reaches the header, in Campo12
                // and Campo13.
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                row["Campo2"] = desdeSucursal;
                row["Campo3"] = hastaSucursal;
                row["Campo4"] = desdeComprobante;
                row["Campo5"] = hastaComprobante;
                row["Campo6"] = desdeNumero;
                row["Campo7"] = hastaNumero;
                row["Campo10"] = desdeTecnico;
                row["Campo11"] = hastaTecnico;
                row["Campo12"] = desdeFechaAsignacion;
                row["Campo13"] = hastaFechaAsignacion;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }

        /// <summary>
        /// Same work order listing as infOrdenTrabajoFecha, with the same rules for condicion,
        /// tipo, detalle and titulo. It has no assigned-technician join, and Campo19 carries the
        /// reception number where that method puts the reception and promised dates.
        /// </summary>
        public DataSet infOrdenTrabajoCliente(string desdeSucursal, string hastaSucursal, string desdeComprobante, string hastaComprobante, string desdeNumero, string hastaNumero, string desdeNroRecepcion, string hastaNroRecepcion, string desdeCliente, string hastaCliente, string desdeTecnico, string hastaTecnico, string desdeFecha, string hastaFecha, byte tipo, byte detalle, string condicion, byte titulo)
        {
            ds.Clear();
            sql = "";
            // The inner join on OTPROBLEMADETALLE again repeats an order once per problem line and
            // leaves out orders without lines.
            sql = "SELECT OTC.NUMOT, OTC.CODOT, OTC.CODCOMPROBANTE, TCO.NUMTIPOCOMPRO, " +
            "TCO.DESCOMPROBANTE, OTC.CODCLIENTE, CLI.NUMCLIENTE, RTRIM(CLI.APELLIDO) + ' ' + " +
            "RTRIM(CLI.NOMBRE) AS DESCLIENTE, OTC.CODSUCURSAL, SUC.NUMSUCURSAL, " +
            "SUC.DESSUCURSAL, OTC.CODTECNICO, OTE.NUMTECNICO, OTE.DESTECNICO, " +
            "CONVERT(VARCHAR(10), OTC.FECHAMOVIMIENTO, 103) AS FECHAMOVIMIENTO, " +
            "OTC.FECHAMOVIMIENTO AS FECHAMOVIMIENTOORDEN, CONVERT(VARCHAR(10), OTC.FECHAPROCESO, 103)" +
            " AS FECHAPROCESO, OTC.OBSERVACION, OTC.FECHAPROCESO AS FECHAPROCESOORDEN, " +
            "ISNULL(CONVERT(VARCHAR(10), OTC.FECHAAUTORI, 103), '') AS FECHAAUTORI, " +
            "ISNULL(CONVERT(VARCHAR(10), OTC.FECHACIERRE, 103), '') AS FECHACIERRE, OTC.ESTADO, " +
            "OTC.MARCA, OTC.MODELO, OTC.ESN, OTC.TOTALOT, CONVERT(VARCHAR(10), OTC.FECHARECEPCION, 103) AS FECHARECEPCION, " +
            "OTC.HORARECEPCION, CONVERT(VARCHAR(10), OTC.FECHAPROMETIDO, 103) AS FECHAPROMETIDO, " +
            "OTC.HORAPROMETIDO, OTC.CODPRODUCTO, PRO.CODIGOBARRA, " +
            "PRO.DESPRODUCTO, MAR.DESMARCA, OTD.CODDETALLE, OTD.DESCRIPCION, R.NUMRECEPCION " +
            "FROM OTCABECERA OTC INNER JOIN TIPOCOMPROBANTE TCO ON TCO.CODCOMPROBANTE = OTC.CODCOMPROBANTE " +
            "INNER JOIN CLIENTES CLI ON CLI.CODCLIENTE = OTC.CODCLIENTE INNER JOIN SUCURSAL SUC ON SUC.CODSUCURSAL = OTC.CODSUCURSAL " +
            "INNER JOIN OTTECNICO OTE ON OTE.CODTECNICO = OTC.CODTECNICO INNER JOIN PRODUCTOS PRO ON PRO.CODPRODUCTO = OTC.CODPRODUCTO " +
            "INNER JOIN MARCA MAR ON MAR.CODMARCA = PRO.CODMARCA LEFT OUTER JOIN OTRECEPCION R ON R.CODRECEPCION = OTC.CODRECEPCION " +
            "INNER JOIN OTPROBLEMADETALLE OTD ON OTC.CODOT = OTD.CODOT " +
            "WHERE OTC.CODEMPRESA = " + empCodigo + " " + condicion + "ORDER BY SUC.NUMSUCURSAL, ";
            if (tipo == 0) sql += "FECHAMOVIMIENTOORDEN, TCO.NUMTIPOCOMPRO, OTC.NUMOT"; else
            {
                sql += "FECHAPROCESOORDEN, TCO.NUMTIPOCOMPRO, OTC.NUMOT ";
            }
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["NUMSUCURSAL"];
                    row["Campo2"] = dr["DESSUCURSAL"];
                    if (tipo == 0) row["Campo3"] = dr["FECHAMOVIMIENTO"]; else
                    {
                        row["Campo3"] = dr["FECHAPROCESO"];
                    }
                    row["Campo4"] = dr["NUMTIPOCOMPRO"];
                    row["Campo5"] = dr["DESCOMPROBANTE"];
                    row["Campo6"] = dr["NUMOT"];
                    row["Campo7"] = dr["NUMCLIENTE"];
                    row["Campo8"] = dr["DESCLIENTE"];
                    row["Campo9"] = dr["NUMTECNICO"];
                    row["Campo10"] = dr["DESTECNICO"];
                    row["Campo11"] = dr["OBSERVACION"];
                    row["Numero1"] = dr["CODDETALLE"];
                    row["Campo12"] = dr["DESCRIPCION"];
                    row["Campo13"] = dr["MARCA"];
                    row["Campo14"] = dr["MODELO"];
                    row["Campo15"] = dr["ESN"];
                    if (Convert.ToDecimal(dr["ESTADO"]) == 0) row["Campo16"] = "NO"; else
                    {
                        row["Campo16"] = "SI";
                    }
                    row["Campo17"] = dr["CODIGOBARRA"];
                    row["Campo18"] = dr["DESPRODUCTO"];
                    // The reception number comes from a left join, so an order without a reception
                    // gives DBNull here.
                    row["Campo19"] = dr["NUMRECEPCION"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                row = ds.Tables["Cabecera"].NewRow();
                row["Numero2"] = titulo;
                row["Campo1"] = empDescripcion;
                row["Campo2"] = desdeSucursal;
                row["Campo3"] = hastaSucursal;
                row["Campo4"] = desdeComprobante;
                row["Campo5"] = hastaComprobante;
                row["Campo6"] = desdeNumero;
                row["Campo7"] = hastaNumero;
                row["Campo8"] = desdeCliente;
                row["Campo9"] = hastaCliente;
                row["Campo10"] = desdeTecnico;
                row["Campo11"] = hastaTecnico;
                row["Campo12"] = desdeFecha;
                row["Campo13"] = hastaFecha;
                if (tipo == 0) row["Campo14"] = "Movimiento"; else
                {
                    row["Campo14"] = "Proceso";
                }
                row["Campo15"] = desdeNroRecepcion;
                row["Campo16"] = hastaNroRecepcion;
                row["Numero1"] = detalle;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }
    

        /// <summary>
        /// The company's branches with zone and parent branch: tipo 1 orders them by number, any
        /// other value by description.
        /// </summary>
        public DataSet infSucursal(int tipo)
        {
            ds.Clear();
            // Unlike the other queries, the company code goes in through the @CODEMPRESA
            // parameter, and ISNULL turns a missing zone or parent branch into empty text.
            sql = " SELECT RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, " +
                  " RTRIM(S.DIRECCION) AS DIRECCION, RTRIM(S.TELEFONO) AS TELEFONO, ISNULL(RTRIM(S.HORARIO), '') AS HORARIO, " +
                  " ISNULL(RTRIM(Z.DESZONA), '') AS DESZONA, ISNULL(RTRIM(SP.NUMSUCURSAL), '') AS NUMSUCURSALPERTENECE, " +
                  " ISNULL(RTRIM(SP.DESSUCURSAL), '') AS DESSUCURSALPERTENECE " +
                  " FROM SUCURSAL S LEFT OUTER JOIN ZONA Z ON S.CODZONA = Z.CODZONA " +
                  " LEFT OUTER JOIN SUCURSAL SP ON SP.CODSUCURSAL = S.CODSUCURSALPERTENECE " +
                  " WHERE S.CODEMPRESA = @CODEMPRESA ORDER BY ";
            // Numeric order left-pads the trimmed number with zeros to five characters, so "7"
            // becomes "00007" and sorts before "00012". A number longer than five characters gives
            // REPLICATE a negative count, which SQL Server answers with NULL, so that sort key
            // becomes NULL.
            if (tipo == 1) sql += "REPLICATE('0',5-LEN(RTRIM(S.NUMSUCURSAL)))+LTRIM(RTRIM(S.NUMSUCURSAL))"; else sql += "S.DESSUCURSAL";
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                // Clearing first drops any @CODEMPRESA left on the shared command by an earlier
                // call that failed before its second Clear, since adding it again would declare
                // the name twice.
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@CODEMPRESA", empCodigo);
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["NUMSUCURSAL"];
                    row["Campo2"] = dr["DESSUCURSAL"];
                    row["Campo3"] = dr["DIRECCION"];
                    row["Campo4"] = dr["TELEFONO"];
                    row["Campo5"] = dr["HORARIO"];
                    row["Campo6"] = dr["DESZONA"];
                    row["Campo7"] = dr["NUMSUCURSALPERTENECE"];
                    row["Campo8"] = dr["DESSUCURSALPERTENECE"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                // The reader is closed and the parameter removed so the shared cmd carries nothing
                // into the next report call.
                dr.Close();
                cmd.Parameters.Clear();
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                // Campo2 labels the ordering chosen by tipo: 1 gives Numérico, and any other value
                // gives Alfabético.
                if (tipo == 1) row["Campo2"] = "Numérico"; else row["Campo2"] = "Alfabético";
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }
    }
}

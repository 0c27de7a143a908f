/*
 * Every report here is one SQL text handed to Llenar, which runs it with only the company bound as
 * a parameter and fills the dataset by column name. The public methods therefore differ only in
 * their query and in how many captions they pass. Because the fill goes by alias, renaming an
 * alias moves the value to another field, and an alias with no Detalle column of that name makes
 * the indexer throw and ends the fill in Llenar's catch. The methods share ds, cmd, dr, row and
 * sqlc with the other Informes reports and return the same ds, which the next report clears.
 */
using System;
using System.Data;
using Microsoft.VisualBasic;

namespace TalnoTec
{
    /// <summary>
    /// The reports of the range screens: each query names its columns
    /// Campo*/Numero* of Detalle, condicion holds the screen's ranges ("AND ..." clauses) and the
    /// header carries the company, the range captions from Campo2 on and titulo in Numero1.
    /// </summary>
    public partial class Informes
    {
        /// <summary>
        /// One Detalle row per materials order header with its quantity and cost totals. The four
        /// captions land in Campo2 to Campo5 of Cabecera.
        /// </summary>
        public DataSet infControlCargaPedidoMateriales(string desdeSucursal, string hastaSucursal, string desdeFecha, string hastaFecha, string condicion, byte titulo)
        {
            // Numero1 and Numero2 are summed per order by correlated subqueries, so header rows
            // are not repeated once per line, and ISNULL gives 0 for an order without lines. Lines
            // (2, 10.5) and (3, 4) give Numero1 5 and Numero2 2*10.5 + 3*4 = 33. The LEFT JOINs
            // keep orders with no work order, technician or user, shown as 0 or ''.
            return Llenar(" SELECT RTRIM(S.NUMSUCURSAL) AS Campo1, RTRIM(S.DESSUCURSAL) AS Campo2, RTRIM(TC.DESCOMPROBANTE) AS Campo3, P.NUMOTPEDIDO AS Campo4, " +
                " CONVERT(VARCHAR(10), P.FECHAMOV, 103) AS Campo5, CONVERT(VARCHAR(10), P.FECGRA, 103) AS Campo6, ISNULL(RTRIM(U.DESUSUARIO), '') AS Campo7, " +
                " ISNULL(OT.NUMOT, 0) AS Campo8, ISNULL(RTRIM(T.DESTECNICO), '') AS Campo9, RTRIM(P.OBSERVACION) AS Campo10, " +
                " ISNULL((SELECT SUM(D.CANTIDAD) FROM OTPEDIDODETALLE D WHERE D.CODOTPEDIDO = P.CODOTPEDIDO), 0) AS Numero1, " +
                " ISNULL((SELECT SUM(D.CANTIDAD * D.COSTOULTIMO) FROM OTPEDIDODETALLE D WHERE D.CODOTPEDIDO = P.CODOTPEDIDO), 0) AS Numero2 " +
                " FROM OTPEDIDOCABECERA P INNER JOIN SUCURSAL S ON P.CODSUCURSAL = S.CODSUCURSAL " +
                " INNER JOIN TIPOCOMPROBANTE TC ON P.CODCOMPROBANTE = TC.CODCOMPROBANTE LEFT OUTER JOIN OTCABECERA OT ON P.CODOT = OT.CODOT " +
                " LEFT OUTER JOIN OTTECNICO T ON P.CODTECNICO = T.CODTECNICO LEFT OUTER JOIN USUARIO U ON P.CODUSUARIO = U.CODUSUARIO " +
                " WHERE P.CODEMPRESA = @CODEMPRESA " + condicion + " ORDER BY S.NUMSUCURSAL, P.FECGRA, P.NUMOTPEDIDO",
                titulo, desdeSucursal, hastaSucursal, desdeFecha, hastaFecha);
        }

        public DataSet infControlCargaDevolucionMateriales(string desdeSucursal, string hastaSucursal, string desdeFecha, string hastaFecha, string condicion, byte titulo)
        {
            // Same layout for returns. Campo8 is the materials order the return refers to, and
            // Campo9 is that order's work order. Since OT is reached only through P, both are 0
            // when the return has no order.
            return Llenar(" SELECT RTRIM(S.NUMSUCURSAL) AS Campo1, RTRIM(S.DESSUCURSAL) AS Campo2, RTRIM(TC.DESCOMPROBANTE) AS Campo3, D.NUMOTDEVOLUCION AS Campo4, " +
                " CONVERT(VARCHAR(10), D.FECHAMOVIMIENTO, 103) AS Campo5, CONVERT(VARCHAR(10), D.FECGRA, 103) AS Campo6, ISNULL(RTRIM(U.DESUSUARIO), '') AS Campo7, " +
                " ISNULL(P.NUMOTPEDIDO, 0) AS Campo8, ISNULL(OT.NUMOT, 0) AS Campo9, RTRIM(D.OBSERVACION) AS Campo10, " +
                " ISNULL((SELECT SUM(DD.CANTIDAD) FROM OTDEVOLUCIONDETALLE DD WHERE DD.CODOTDEVOLUCION = D.CODOTDEVOLUCION), 0) AS Numero1, " +
                " ISNULL((SELECT SUM(DD.CANTIDAD * DD.COSTOULTIMO) FROM OTDEVOLUCIONDETALLE DD WHERE DD.CODOTDEVOLUCION = D.CODOTDEVOLUCION), 0) AS Numero2 " +
                " FROM OTDEVOLUCIONCABECERA D INNER JOIN SUCURSAL S ON D.CODSUCURSAL = S.CODSUCURSAL " +
                " INNER JOIN TIPOCOMPROBANTE TC ON D.CODCOMPROBANTE = TC.CODCOMPROBANTE LEFT OUTER JOIN OTPEDIDOCABECERA P ON D.CODOTPEDIDO = P.CODOTPEDIDO " +
                " LEFT OUTER JOIN OTCABECERA OT ON P.CODOT = OT.CODOT LEFT OUTER JOIN USUARIO U ON D.CODUSUARIO = U.CODUSUARIO " +
                " WHERE D.CODEMPRESA = @CODEMPRESA " + condicion + " ORDER BY S.NUMSUCURSAL, D.FECGRA, D.NUMOTDEVOLUCION",
                titulo, desdeSucursal, hastaSucursal, desdeFecha, hastaFecha);
        }

        public DataSet infControlCargaPresupuesto(string desdeSucursal, string hastaSucursal, string desdeFecha, string hastaFecha, string condicion, byte titulo)
        {
            // Campo10 reads Activo when ESTADO is NULL or 0 and Anulado for any other value.
            // Numero2 adds the taxed and exempt totals with NULL counted as 0, for example 100 and
            // NULL give 100. Numero1 is not selected, so it keeps its column default.
            return Llenar(" SELECT RTRIM(S.NUMSUCURSAL) AS Campo1, RTRIM(S.DESSUCURSAL) AS Campo2, RTRIM(TC.DESCOMPROBANTE) AS Campo3, PV.NUMPRESUPUESTO AS Campo4, " +
                " CONVERT(VARCHAR(10), PV.FECHAPRESUPUESTO, 103) AS Campo5, CONVERT(VARCHAR(10), PV.FECGRA, 103) AS Campo6, ISNULL(RTRIM(U.DESUSUARIO), '') AS Campo7, " +
                " RTRIM(RTRIM(CL.APELLIDO) + ' ' + RTRIM(CL.NOMBRE)) AS Campo8, RTRIM(M.DESMONEDA) AS Campo9, CASE ISNULL(PV.ESTADO, 0) WHEN 0 THEN 'Activo' ELSE 'Anulado' END AS Campo10, " +
                " ISNULL(PV.TOTALGRAVADA, 0) + ISNULL(PV.TOTALEXENTA, 0) AS Numero2 " +
                " FROM PRESUPUESTOVENTAS PV INNER JOIN SUCURSAL S ON PV.CODSUCURSAL = S.CODSUCURSAL " +
                " INNER JOIN TIPOCOMPROBANTE TC ON PV.CODCOMPROBANTE = TC.CODCOMPROBANTE INNER JOIN CLIENTES CL ON PV.CODCLIENTE = CL.CODCLIENTE " +
                " INNER JOIN MONEDA M ON PV.CODMONEDA = M.CODMONEDA LEFT OUTER JOIN USUARIO U ON PV.CODUSUARIO = U.CODUSUARIO " +
                " WHERE PV.CODEMPRESA = @CODEMPRESA " + condicion + " ORDER BY S.NUMSUCURSAL, PV.FECGRA, PV.NUMPRESUPUESTO",
                titulo, desdeSucursal, hastaSucursal, desdeFecha, hastaFecha);
        }

        /// <summary>
        /// Each currency's sale rates (in MONEDA1 and MONEDA2) by date.
        /// </summary>
        public DataSet infMonedaCotizacion(string desdeMoneda, string hastaMoneda, string desdeFecha, string hastaFecha, string condicion, byte titulo)
        {
            // Each currency is listed by date. The two reference currencies are LEFT JOINed, so a
            // rate whose MONEDA1 or MONEDA2 has no MONEDA row shows '' for that name.
            return Llenar(" SELECT RTRIM(M.NUMMONEDA) AS Campo1, RTRIM(M.DESMONEDA) AS Campo2, CONVERT(VARCHAR(10), C.FECHA, 103) AS Campo3, " +
                " ISNULL(RTRIM(M1.DESMONEDA), '') AS Campo4, ISNULL(RTRIM(M2.DESMONEDA), '') AS Campo5, C.COTIZACION1VENTA AS Numero1, C.COTIZACION2VENTA AS Numero2 " +
                " FROM COTIZACION C INNER JOIN MONEDA M ON C.CODMONEDA = M.CODMONEDA LEFT OUTER JOIN MONEDA M1 ON C.MONEDA1 = M1.CODMONEDA " +
                " LEFT OUTER JOIN MONEDA M2 ON C.MONEDA2 = M2.CODMONEDA WHERE C.CODEMPRESA = @CODEMPRESA " + condicion + " ORDER BY M.NUMMONEDA, C.FECHA",
                titulo, desdeMoneda, hastaMoneda, desdeFecha, hastaFecha);
        }

        /// <summary>
        /// The voucher numbering of each PC (DETPC): last number, upper bound and printer per branch and voucher type.
        /// </summary>
        public DataSet infRangoComprobante(string desdeSucursal, string hastaSucursal, string desdeComprobante, string hastaComprobante, string desdePc, string hastaPc, string condicion, byte titulo)
        {
            // The six captions fill Campo2 to Campo7 in the order branch, voucher and PC, each as
            // a from and to pair.
            return Llenar(" SELECT RTRIM(S.NUMSUCURSAL) AS Campo1, RTRIM(S.DESSUCURSAL) AS Campo2, RTRIM(D.IP) AS Campo3, RTRIM(TC.NUMTIPOCOMPRO) AS Campo4, " +
                " RTRIM(TC.DESCOMPROBANTE) AS Campo5, ISNULL(RTRIM(D.IMPRESORA), '') AS Campo6, D.ULTIMO AS Numero1, D.RANGO2 AS Numero2 " +
                " FROM DETPC D INNER JOIN SUCURSAL S ON D.CODSUCURSAL = S.CODSUCURSAL INNER JOIN TIPOCOMPROBANTE TC ON D.CODCOMPROBANTE = TC.CODCOMPROBANTE " +
                " WHERE D.CODEMPRESA = @CODEMPRESA " + condicion + " ORDER BY S.NUMSUCURSAL, D.IP, TC.NUMTIPOCOMPRO",
                titulo, desdeSucursal, hastaSucursal, desdeComprobante, hastaComprobante, desdePc, hastaPc);
        }

        /// <summary>
        /// The solution lines (OTPROBLEMASOLUCION) of the orders, with their amount.
        /// </summary>
        public DataSet infSoluciones(string desdeSucursal, string hastaSucursal, string desdeComprobante, string hastaComprobante, string desdeNumero, string hastaNumero, string desdeCliente, string hastaCliente, string desdeTecnico, string hastaTecnico, string desdeFecha, string hastaFecha, string condicion, byte titulo)
        {
            // Numero4 is quantity times price with no VAT applied, so 3 at 120 gives 360 whatever
            // PORCENTAJEIVA is. The twelve captions fill Campo2 to Campo13, so Cabecera needs
            // columns up to Campo13. Solutions without a product or currency show '' in Campo8 and
            // Campo10.
            return Llenar(" SELECT RTRIM(S.NUMSUCURSAL) AS Campo1, RTRIM(S.DESSUCURSAL) AS Campo2, RTRIM(TC.NUMTIPOCOMPRO) AS Campo3, OT.NUMOT AS Campo4, " +
                " ISNULL(CONVERT(VARCHAR(10), OT.FECHASOLUCION, 103), '') AS Campo5, RTRIM(RTRIM(CL.APELLIDO) + ' ' + RTRIM(CL.NOMBRE)) AS Campo6, RTRIM(T.DESTECNICO) AS Campo7, " +
                " ISNULL(RTRIM(P.CODIGOBARRA), '') AS Campo8, RTRIM(OS.DESCRIPCION) AS Campo9, ISNULL(RTRIM(M.NUMMONEDA), '') AS Campo10, " +
                " OS.CANTIDAD AS Numero1, OS.PRECIO AS Numero2, OS.PORCENTAJEIVA AS Numero3, OS.CANTIDAD * OS.PRECIO AS Numero4 " +
                " FROM OTPROBLEMASOLUCION OS INNER JOIN OTCABECERA OT ON OS.CODOT = OT.CODOT INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL " +
                " INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE " +
                " INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO LEFT OUTER JOIN PRODUCTOS P ON OS.CODPRODUCTO = P.CODPRODUCTO " +
                " LEFT OUTER JOIN MONEDA M ON OS.CODMONEDA = M.CODMONEDA WHERE OT.CODEMPRESA = @CODEMPRESA " + condicion +
                " ORDER BY S.NUMSUCURSAL, OT.NUMOT, OS.CODDETALLE",
                titulo, desdeSucursal, hastaSucursal, desdeComprobante, hastaComprobante, desdeNumero, hastaNumero, desdeCliente, hastaCliente, desdeTecnico, hastaTecnico, desdeFecha, hastaFecha);
        }

        /// <summary>
        /// The labour (OTMANOOBRA) booked on the orders, by technician.
        /// </summary>
        public DataSet infManoObra(string desdeSucursal, string hastaSucursal, string desdeNumero, string hastaNumero, string desdeTecnico, string hastaTecnico, string desdeFecha, string hastaFecha, string condicion, byte titulo)
        {
            // Campo8 reads No when ESTADO is NULL or 0 and Si for any other value. Rows are
            // grouped by branch and then technician, so each technician's hours and amounts stay
            // together.
            return Llenar(" SELECT RTRIM(S.NUMSUCURSAL) AS Campo1, RTRIM(S.DESSUCURSAL) AS Campo2, RTRIM(T.NUMTECNICO) AS Campo3, RTRIM(T.DESTECNICO) AS Campo4, " +
                " OT.NUMOT AS Campo5, CONVERT(VARCHAR(10), MO.FECHAMOV, 103) AS Campo6, RTRIM(MO.DESCRIPCION) AS Campo7, " +
                " CASE ISNULL(MO.ESTADO, 0) WHEN 0 THEN 'No' ELSE 'Si' END AS Campo8, MO.HORASTRAB AS Numero1, MO.IMPORTE AS Numero2 " +
                " FROM OTMANOOBRA MO INNER JOIN OTCABECERA OT ON MO.CODOT = OT.CODOT INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL " +
                " INNER JOIN OTTECNICO T ON MO.CODTECNICO = T.CODTECNICO WHERE OT.CODEMPRESA = @CODEMPRESA " + condicion +
                " ORDER BY S.NUMSUCURSAL, T.NUMTECNICO, MO.FECHAMOV, OT.NUMOT, MO.CODDETALLE",
                titulo, desdeSucursal, hastaSucursal, desdeNumero, hastaNumero, desdeTecnico, hastaTecnico, desdeFecha, hastaFecha);
        }

        /// <summary>
        /// The products ordered for the orders (OTPEDIDODETALLE), by product.
        /// </summary>
        public DataSet infMovimientoPedidoMateriales(string desdeSucursal, string hastaSucursal, string desdeProducto, string hastaProducto, string desdeTecnico, string hastaTecnico, string desdeFecha, string hastaFecha, string condicion, byte titulo)
        {
            // Numero3 is the line's cost, 4 units at 2.5 giving 10. Orders without a work order or
            // technician keep their lines, with 0 and ''.
            return Llenar(" SELECT RTRIM(S.NUMSUCURSAL) AS Campo1, RTRIM(S.DESSUCURSAL) AS Campo2, RTRIM(PR.CODIGOBARRA) AS Campo3, RTRIM(PR.DESPRODUCTO) AS Campo4, " +
                " CONVERT(VARCHAR(10), P.FECHAMOV, 103) AS Campo5, RTRIM(TC.NUMTIPOCOMPRO) AS Campo6, P.NUMOTPEDIDO AS Campo7, ISNULL(OT.NUMOT, 0) AS Campo8, " +
                " ISNULL(RTRIM(T.DESTECNICO), '') AS Campo9, PD.CANTIDAD AS Numero1, PD.COSTOULTIMO AS Numero2, PD.CANTIDAD * PD.COSTOULTIMO AS Numero3 " +
                " FROM OTPEDIDODETALLE PD INNER JOIN OTPEDIDOCABECERA P ON PD.CODOTPEDIDO = P.CODOTPEDIDO INNER JOIN PRODUCTOS PR ON PD.CODPRODUCTO = PR.CODPRODUCTO " +
                " INNER JOIN SUCURSAL S ON P.CODSUCURSAL = S.CODSUCURSAL INNER JOIN TIPOCOMPROBANTE TC ON P.CODCOMPROBANTE = TC.CODCOMPROBANTE " +
                " LEFT OUTER JOIN OTCABECERA OT ON P.CODOT = OT.CODOT LEFT OUTER JOIN OTTECNICO T ON P.CODTECNICO = T.CODTECNICO " +
                " WHERE P.CODEMPRESA = @CODEMPRESA " + condicion + " ORDER BY S.NUMSUCURSAL, PR.CODIGOBARRA, P.FECHAMOV, P.NUMOTPEDIDO",
                titulo, desdeSucursal, hastaSucursal, desdeProducto, hastaProducto, desdeTecnico, hastaTecnico, desdeFecha, hastaFecha);
        }

        /// <summary>
        /// The products returned (OTDEVOLUCIONDETALLE), by product, with the order they were returned against.
        /// </summary>
        public DataSet infMovimientoDevolucionMateriales(string desdeSucursal, string hastaSucursal, string desdeProducto, string hastaProducto, string desdeTecnico, string hastaTecnico, string desdeFecha, string hastaFecha, string condicion, byte titulo)
        {
            // The technician comes from the linked materials order, not from the return. A return
            // without an order shows 0 in Campo8 and '' in Campo9.
            return Llenar(" SELECT RTRIM(S.NUMSUCURSAL) AS Campo1, RTRIM(S.DESSUCURSAL) AS Campo2, RTRIM(PR.CODIGOBARRA) AS Campo3, RTRIM(PR.DESPRODUCTO) AS Campo4, " +
                " CONVERT(VARCHAR(10), D.FECHAMOVIMIENTO, 103) AS Campo5, RTRIM(TC.NUMTIPOCOMPRO) AS Campo6, D.NUMOTDEVOLUCION AS Campo7, ISNULL(P.NUMOTPEDIDO, 0) AS Campo8, " +
                " ISNULL(RTRIM(T.DESTECNICO), '') AS Campo9, DD.CANTIDAD AS Numero1, DD.COSTOULTIMO AS Numero2, DD.CANTIDAD * DD.COSTOULTIMO AS Numero3 " +
                " FROM OTDEVOLUCIONDETALLE DD INNER JOIN OTDEVOLUCIONCABECERA D ON DD.CODOTDEVOLUCION = D.CODOTDEVOLUCION INNER JOIN PRODUCTOS PR ON DD.CODPRODUCTO = PR.CODPRODUCTO " +
                " INNER JOIN SUCURSAL S ON D.CODSUCURSAL = S.CODSUCURSAL INNER JOIN TIPOCOMPROBANTE TC ON D.CODCOMPROBANTE = TC.CODCOMPROBANTE " +
                " LEFT OUTER JOIN OTPEDIDOCABECERA P ON D.CODOTPEDIDO = P.CODOTPEDIDO LEFT OUTER JOIN OTTECNICO T ON P.CODTECNICO = T.CODTECNICO " +
                " WHERE D.CODEMPRESA = @CODEMPRESA " + condicion + " ORDER BY S.NUMSUCURSAL, PR.CODIGOBARRA, D.FECHAMOVIMIENTO, D.NUMOTDEVOLUCION",
                titulo, desdeSucursal, hastaSucursal, desdeProducto, hastaProducto, desdeTecnico, hastaTecnico, desdeFecha, hastaFecha);
        }

        /// <summary>
        /// Runs sql (the company as @CODEMPRESA) into Detalle, each column into the field it is named
        /// after; the header gets the company in Campo1, the captions from Campo2 on and titulo in Numero1.
        /// </summary>
        private DataSet Llenar(string sql, byte titulo, params string[] rangos)
        {
            // Drops the rows of the previous report before ReadXml reads direccion into the same
            // ds.
            ds.Clear();
            // The parameter sql hides the field of the same name, so this. is needed to store the
            // text just run in the shared field.
            this.sql = sql;
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                // cmd is shared, so any parameters left on it are removed first and the command
                // carries only this @CODEMPRESA.
                cmd.Parameters.Clear();
                // Only the company is bound as a parameter. condicion arrives as literal SQL text
                // inside sql.
                cmd.Parameters.AddWithValue("@CODEMPRESA", empCodigo);
                dr = cmd.ExecuteReader();
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    // Columns are matched by name, not position, so the SELECT order does not
                    // matter. A NULL from the database is stored as DBNull in the row.
                    for (int i = 0; i < dr.FieldCount; i++) row[dr.GetName(i)] = dr[i];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                dr.Close();
                row = ds.Tables["Cabecera"].NewRow();
                row["Campo1"] = empDescripcion;
                // Captions are placed by position. With four captions, desdeSucursal goes to
                // Campo2, hastaSucursal to Campo3, desdeFecha to Campo4 and hastaFecha to Campo5.
                for (int i = 0; i < rangos.Length; i++) row["Campo" + (i + 2)] = rangos[i];
                row["Numero1"] = titulo;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex)
            {
                // The exception text is shown and swallowed. ds is returned with whatever rows
                // were added, and without a header if the detail loop failed.
                Interaction.MsgBox(ex.ToString());
            }
            finally
            {
                // Clearing again in finally, even after a failure, leaves cmd without parameters
                // for the next command run on it, such as the concatenated queries of the other
                // Informes reports.
                cmd.Parameters.Clear();
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }
    }
}

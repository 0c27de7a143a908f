/*
 * Builds the data sets behind four work-order reports. Each method runs one SQL query over the
 * work-order header joined to branch, voucher type, client and technician tables, and copies every
 * result row into the "Detalle" table. It then adds one "Cabecera" row that echoes the caller's
 * range filters and labels. All four methods share the class fields ds, sql, cmd, dr, row and
 * sqlc. Each call clears and refills the same ds and returns it. The steps run in a fixed order:
 * clear, build the SQL, load the XML layout, open, read, fill the header, and close in finally.
 */
namespace TalnoTec {
    using System;
    using System.Data;
    using System.Windows.Forms;
    using Microsoft.VisualBasic;

    public partial class Informes
    {
        /// <summary>
        /// Lists shop work orders with their product, sorted by branch and then by the key chosen
        /// in orden. The desde/hasta strings only label the header, because the actual row filter
        /// arrives already written in condicion. tipo and estado likewise only pick header
        /// captions. The returned DataSet is the shared field, so the next call on this object
        /// clears it for whoever still holds it.
        /// </summary>
        public DataSet infOrdenTrabajoEquiposTaller(string desdeSucursal, string hastaSucursal, string desdeComprobante, string hastaComprobante, string desdeNumero, string hastaNumero, string desdeCliente, string hastaCliente, string desdeTecnico, string hastaTecnico, string desdeFecha, string hastaFecha, byte orden, byte tipo, byte estado, string condicion, byte titulo) {
            // Clearing first removes the previous report's rows from every table in the shared
            // DataSet before it is reused.
            ds.Clear();
            sql = "";
            // The LEFT JOIN on OTTECNICO keeps orders that have no assigned technician, and the
            // ISNULL calls turn their number into 0 and their name into an empty string. The INNER
            // JOINs drop any order whose product, brand, client, branch or voucher type has no
            // match. condicion sits directly between the company filter and ORDER BY with no space
            // of its own, so a non-empty value has to start with a connective such as AND and end
            // with whitespace. Style 103 turns each date into dd/mm/yyyy text for display.
            sql = "SELECT OTC.NUMOT, OTC.CODOT, OTC.CODCOMPROBANTE, TCO.NUMTIPOCOMPRO, TCO.DESCOMPROBANTE, OTC.CODCLIENTE, " +
                    "CLI.NUMCLIENTE, RTRIM(CLI.APELLIDO) + ' ' + RTRIM(CLI.NOMBRE) AS DESCLIENTE, OTC.CODSUCURSAL, SUC.NUMSUCURSAL, " +
                    "SUC.DESSUCURSAL, ISNULL(OTC.CODTECNICOASIGNADO, 0) AS CODTECNICOASIGNADO, ISNULL(OTE.NUMTECNICO, 0) AS NUMTECNICO, " +
                    "ISNULL(OTE.DESTECNICO, '') AS DESTECNICO, CONVERT(VARCHAR(10), OTC.FECHAMOVIMIENTO, 103) AS FECHAMOVIMIENTO, " +
                    "OTC.FECHAMOVIMIENTO AS FECHAMOVIMIENTOORDEN, CONVERT(VARCHAR(10), OTC.FECHAPROCESO, 103) AS FECHAPROCESO, " +
                    "OTC.OBSERVACION, OTC.FECHAPROCESO AS FECHAPROCESOORDEN, " +
                    "ISNULL(CONVERT(VARCHAR(10), OTC.FECHAAUTORI, 103), '') AS FECHAAUTORI, " +
                    "ISNULL(CONVERT(VARCHAR(10), OTC.FECHACIERRE, 103), '') AS FECHACIERRE, OTC.ESTADO, OTC.MARCA, OTC.MODELO, OTC.ESN, " +
                    "OTC.TOTALOT, CONVERT(VARCHAR(10), OTC.FECHARECEPCION, 103) AS FECHARECEPCION, OTC.HORARECEPCION, " +
                    "CONVERT(VARCHAR(10), OTC.FECHAPROMETIDO, 103) AS FECHAPROMETIDO, OTC.HORAPROMETIDO, " +
                    "OTC.FECHARECEPCION AS FECHARECEPCIONORDEN, OTC.FECHAPROMETIDO AS FECHAPROMETIDOORDEN, OTC.CODPRODUCTO, " +
                    "PRO.CODIGOBARRA, PRO.DESPRODUCTO, MAR.DESMARCA FROM OTCABECERA OTC " +
                    "INNER JOIN TIPOCOMPROBANTE TCO ON TCO.CODCOMPROBANTE = OTC.CODCOMPROBANTE " +
                    "INNER JOIN CLIENTES CLI ON CLI.CODCLIENTE = OTC.CODCLIENTE " +
                    "INNER JOIN SUCURSAL SUC ON SUC.CODSUCURSAL = OTC.CODSUCURSAL " +
                    "INNER JOIN PRODUCTOS PRO ON PRO.CODPRODUCTO = OTC.CODPRODUCTO INNER JOIN MARCA MAR ON MAR.CODMARCA = PRO.CODMARCA " +
                    "LEFT OUTER JOIN OTTECNICO OTE ON OTE.CODTECNICO = OTC.CODTECNICOASIGNADO WHERE OTC.CODEMPRESA = " + empCodigo + " " + condicion +
                    "ORDER BY SUC.NUMSUCURSAL, ";
            // Sorting uses the raw datetime aliases (…ORDEN) rather than the dd/mm/yyyy text,
            // which would order by day first. orden values outside 0–2 append nothing and leave
            // the statement ending in a comma, so execution fails and the catch block reports it.
            switch(orden) {
                case 0:
                    sql += "FECHAPROMETIDOORDEN, TCO.NUMTIPOCOMPRO, OTC.NUMOT";
                    break;
                case 1:
                    sql += "FECHARECEPCIONORDEN, TCO.NUMTIPOCOMPRO, OTC.NUMOT";
                    break;
                case 2:
                    sql += "OTC.NUMOT";
                    break;
            }
            try {
                // ReadXml has to run after Clear and before any row is built, because the code
                // afterwards expects the "Detalle" and "Cabecera" tables it loads from direccion.
                ds.ReadXml(direccion);
                // sqlc is passed by reference to ser.Abrir and only then assigned to the command.
                // The matching ser.Cerrar runs in finally even when opening or reading throws.
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                // One "Detalle" row is produced per joined work order. Campo3 and Campo12 are
                // never set here, so they keep whatever defaults the loaded layout gives them.
                dr = cmd.ExecuteReader();
                while (dr.Read()) {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["NUMSUCURSAL"];
                    row["Campo2"] = dr["DESSUCURSAL"];
                    row["Campo4"] = dr["NUMTIPOCOMPRO"];
                    row["Campo5"] = dr["DESCOMPROBANTE"];
                    row["Campo6"] = dr["NUMOT"];
                    row["Campo7"] = dr["NUMCLIENTE"];
                    row["Campo8"] = dr["DESCLIENTE"];
                    row["Campo9"] = dr["NUMTECNICO"];
                    row["Campo10"] = dr["DESTECNICO"];
                    row["Campo11"] = dr["OBSERVACION"];
                    row["Campo13"] = dr["MARCA"];
                    row["Campo14"] = dr["MODELO"];
                    row["Campo15"] = dr["ESN"];
                    // Any nonzero ESTADO prints "SI" and zero prints "NO", so 0 gives NO and 2
                    // gives SI. A NULL ESTADO makes Convert.ToDecimal throw, which ends the loop
                    // early and returns the rows added so far.
                    if (Convert.ToDecimal(dr["ESTADO"]) == 0) {
                        row["Campo16"] = "NO";
                    }
                    else {
                        row["Campo16"] = "SI";
                    }
                    row["Campo17"] = dr["CODIGOBARRA"];
                    row["Campo18"] = dr["DESPRODUCTO"];
                    row["Campo19"] = dr["FECHAPROMETIDO"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
                // The header row is built only after the reader loop finishes, so a failure while
                // reading leaves the report without a header.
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
                // tipo only chooses the caption for which date the filter used. Values other than
                // 0 or 1 leave Campo14 unset.
                switch(tipo) {
                    case 0:
                        row["Campo14"] = "Fecha Recepción";
                        break;
                    case 1:
                        row["Campo14"] = "Fecha Prometido";
                        break;
                }
                switch(orden) {
                    case 0:
                        row["Campo15"] = "Fecha Prometido";
                        break;
                    case 1:
                        row["Campo15"] = "Fecha Recepción";
                        break;
                    case 2:
                        row["Campo15"] = "Número";
                        break;
                }
                switch(estado) {
                    case 0:
                        row["campo16"] = "Todos";
                        break;
                    case 1:
                        row["campo16"] = "Sin Revisar";
                        break;
                    case 2:
                        row["campo16"] = "Presupuestado";
                        break;
                    case 3:
                        row["campo16"] = "En Reparación";
                        break;
                    case 4:
                        row["campo16"] = "Reparación Terminada";
                        break;
                    case 5:
                        row["campo16"] = "Entregado";
                        break;
                    case 6:
                        row["campo16"] = "Rechazada";
                        break;
                }
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex) {
                // The exception text is shown to the user and the method still returns ds with
                // whatever rows were added before the failure.
                Interaction.MsgBox(ex.ToString());
            }
            finally {
                ser.Cerrar(ref sqlc);
            }
            // The same shared instance is returned on both success and failure.
            return ds;
        }
        
        /// <summary>
        /// Lists closed work orders, one row per problem-detail line, grouped by branch and ordered
        /// by closing date. detalle is not used by the query. It is only copied into the header's
        /// Numero1 so the report can read it.
        /// </summary>
        public DataSet infOrdenTrabajoCerradaFecha(string desdeSucursal, string hastaSucursal, string desdeComprobante, string hastaComprobante, string desdeNumero, string hastaNumero, string desdeCliente, string hastaCliente, string desdeTecnico, string hastaTecnico, string desdeFecha, string hastaFecha, byte detalle, string condicion, byte titulo) {
            ds.Clear();
            sql = "";
            // REPLICATE pads a trimmed code to five characters with leading zeros, so branch "12"
            // becomes "00012" and sorts after "9" (now "00009") as text. A code longer than five
            // gives a negative count, REPLICATE then returns NULL, and that row's sort key becomes
            // NULL. The INNER JOIN on OTPROBLEMADETALLE repeats each order once per detail line
            // and drops orders that have none. The technician join uses OT.CODTECNICO, so orders
            // without a matching technician are left out. The IS NOT NULL test keeps only orders
            // that have a closing date.
            sql = " SELECT S.CODSUCURSAL,  REPLICATE('0',5-LEN(RTRIM(S.NUMSUCURSAL)))+LTRIM(RTRIM(S.NUMSUCURSAL)) AS NUMSUCURSALORDEN,  " +
                    "RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL,  TC.CODCOMPROBANTE,  " +
                    "REPLICATE('0',5-LEN(RTRIM(TC.NUMTIPOCOMPRO)))+LTRIM(RTRIM(TC.NUMTIPOCOMPRO)) AS NUMCOMPROBANTEORDEN,  " +
                    "RTRIM(TC.NUMTIPOCOMPRO) AS NUMCOMPROBANTE, RTRIM(TC.DESCOMPROBANTE) AS DESCOMPROBANTE,  OT.NUMOT,  " +
                    "CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103) AS FECMOVIMIENTO,  " +
                    "CONVERT(VARCHAR(10), OT.FECHAPROCESO, 103) AS FECPROCESO,  CONVERT(VARCHAR(10), OT.FECHACIERRE, 103) AS FECCIERRE,  " +
                    "CL.CODCLIENTE, RTRIM(CL.NUMCLIENTE) AS NUMCLIENTE, LTRIM(RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)) AS DESCLIENTE,  " +
                    "T.CODTECNICO, RTRIM(T.NUMTECNICO) AS NUMTECNICO, RTRIM(T.DESTECNICO) AS DESTECNICO,  OT.MARCA, OT.MODELO, OT.ESN,  " +
                    "CASE ISNULL(OT.ESTADO, 0) WHEN 0 THEN 'No' ELSE 'Si' END AS GARANTIA,  RTRIM(OT.OBSERVACION) AS OBSERVACION, " +
                    "RTRIM(OTD.DESCRIPCION) AS DESCRIPCION, OTD.CODDETALLE AS LINEA  FROM OTCABECERA OT " +
                    "INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL  " +
                    "INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE  " +
                    "INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE  INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO  " +
                    "INNER JOIN OTPROBLEMADETALLE OTD ON OT.CODOT = OTD.CODOT  WHERE OT.CODEMPRESA = " + empCodigo + " AND OT.FECHACIERRE IS NOT NULL " + condicion +
                    " ORDER BY NUMSUCURSALORDEN, OT.FECHACIERRE, NUMCOMPROBANTEORDEN, NUMOT, LINEA ";
            try {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                // LINEA (CODDETALLE) goes into Numero1, and it is the last sort key, so each
                // order's detail lines arrive in code order under the same order number.
                while (dr.Read()) {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["NUMSUCURSAL"];
                    row["Campo2"] = dr["DESSUCURSAL"];
                    // Campo3 holds the closing date because the rows are grouped by it. The
                    // movement and process dates go into Campo5 and Campo9.
                    row["Campo3"] = dr["FECCIERRE"];
                    row["Campo4"] = dr["NUMCOMPROBANTE"];
                    row["Campo6"] = dr["NUMOT"];
                    row["Campo7"] = dr["NUMCLIENTE"];
                    row["Campo8"] = dr["DESCLIENTE"];
                    row["Campo10"] = dr["DESTECNICO"];
                    row["Campo11"] = dr["OBSERVACION"];
                    row["Campo12"] = dr["DESCRIPCION"];
                    row["Campo13"] = dr["MARCA"];
                    row["Campo14"] = dr["MODELO"];
                    row["Campo15"] = dr["ESN"];
                    row["Campo16"] = dr["GARANTIA"];
                    row["Numero1"] = dr["LINEA"];
                    row["Campo5"] = dr["FECMOVIMIENTO"];
                    row["Campo9"] = dr["FECPROCESO"];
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
                // detalle is stored unchanged as a number so the header carries the caller's
                // choice alongside the titulo flag in Numero2.
                row["Numero1"] = detalle;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex) {
                Interaction.MsgBox(ex.ToString());
            }
            finally {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }
        
        /// <summary>
        /// Follows the same steps as the closed-order report, but it keeps orders with an
        /// authorization date and sorts within each branch by that date instead of the closing
        /// date.
        /// </summary>
        public DataSet infOrdenTrabajoAutorizadaFecha(string desdeSucursal, string hastaSucursal, string desdeComprobante, string hastaComprobante, string desdeNumero, string hastaNumero, string desdeCliente, string hastaCliente, string desdeTecnico, string hastaTecnico, string desdeFecha, string hastaFecha, byte detalle, string condicion, byte titulo) {
            ds.Clear();
            sql = "";
            // The SELECT still returns FECCIERRE, but only FECAUTORI is copied out. Filtering on
            // FECHAAUTORI IS NOT NULL means an order appears once authorized, whether or not it
            // has been closed.
            sql = " SELECT S.CODSUCURSAL,  REPLICATE('0',5-LEN(RTRIM(S.NUMSUCURSAL)))+LTRIM(RTRIM(S.NUMSUCURSAL)) AS NUMSUCURSALORDEN,  " +
                    "RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL,  TC.CODCOMPROBANTE,  " +
                    "REPLICATE('0',5-LEN(RTRIM(TC.NUMTIPOCOMPRO)))+LTRIM(RTRIM(TC.NUMTIPOCOMPRO)) AS NUMCOMPROBANTEORDEN,  " +
                    "RTRIM(TC.NUMTIPOCOMPRO) AS NUMCOMPROBANTE, RTRIM(TC.DESCOMPROBANTE) AS DESCOMPROBANTE,  OT.NUMOT,  " +
                    "CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103) AS FECMOVIMIENTO,  " +
                    "CONVERT(VARCHAR(10), OT.FECHAPROCESO, 103) AS FECPROCESO,  CONVERT(VARCHAR(10), OT.FECHACIERRE, 103) AS FECCIERRE,  " +
                    "CONVERT(VARCHAR(10), OT.FECHAAUTORI, 103) AS FECAUTORI,  CL.CODCLIENTE, RTRIM(CL.NUMCLIENTE) AS NUMCLIENTE, " +
                    "LTRIM(RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)) AS DESCLIENTE,  T.CODTECNICO, RTRIM(T.NUMTECNICO) AS NUMTECNICO, " +
                    "RTRIM(T.DESTECNICO) AS DESTECNICO,  OT.MARCA, OT.MODELO, OT.ESN,  " +
                    "CASE ISNULL(OT.ESTADO, 0) WHEN 0 THEN 'No' ELSE 'Si' END AS GARANTIA,  RTRIM(OT.OBSERVACION) AS OBSERVACION, " +
                    "RTRIM(OTD.DESCRIPCION) AS DESCRIPCION, OTD.CODDETALLE AS LINEA  FROM OTCABECERA OT " +
                    "INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL  " +
                    "INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE  " +
                    "INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE  INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO  " +
                    "INNER JOIN OTPROBLEMADETALLE OTD ON OT.CODOT = OTD.CODOT  WHERE OT.CODEMPRESA = " + empCodigo + " AND OT.FECHAAUTORI IS NOT NULL " + condicion +
                    " ORDER BY NUMSUCURSALORDEN, OT.FECHAAUTORI, NUMCOMPROBANTEORDEN, NUMOT, LINEA ";
            try {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                while (dr.Read()) {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["NUMSUCURSAL"];
                    row["Campo2"] = dr["DESSUCURSAL"];
                    // Campo3 takes the authorization date so the grouping date shown matches the
                    // sort order.
                    row["Campo3"] = dr["FECAUTORI"];
                    row["Campo4"] = dr["NUMCOMPROBANTE"];
                    row["Campo6"] = dr["NUMOT"];
                    row["Campo7"] = dr["NUMCLIENTE"];
                    row["Campo8"] = dr["DESCLIENTE"];
                    row["Campo10"] = dr["DESTECNICO"];
                    row["Campo11"] = dr["OBSERVACION"];
                    row["Campo12"] = dr["DESCRIPCION"];
                    row["Campo13"] = dr["MARCA"];
                    row["Campo14"] = dr["MODELO"];
                    row["Campo15"] = dr["ESN"];
                    row["Campo16"] = dr["GARANTIA"];
                    row["Numero1"] = dr["LINEA"];
                    row["Campo5"] = dr["FECMOVIMIENTO"];
                    row["Campo9"] = dr["FECPROCESO"];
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
                row["Numero1"] = detalle;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex) {
                Interaction.MsgBox(ex.ToString());
            }
            finally {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }

        /// <summary>
        /// Lists work orders with their detail lines, sorted by branch and then by client within
        /// each branch. tipo selects whether the movement date or the process date drives the
        /// ordering, the date column shown and the header caption. Unlike the closed and authorized
        /// reports, there is no fixed date condition, so every order matching condicion is
        /// included.
        /// </summary>
        public DataSet infOrdenTrabajoConsulta(string desdeSucursal, string hastaSucursal, string desdeComprobante, string hastaComprobante, string desdeNumero, string hastaNumero, string desdeCliente, string hastaCliente, string desdeTecnico, string hastaTecnico, string desdeFecha, string hastaFecha, byte tipo, byte detalle, string condicion, byte titulo) {
            ds.Clear();
            sql = "";
            // The client number is padded to ten characters instead of five, so client "345" sorts
            // as "0000000345". A number longer than ten makes REPLICATE return NULL, which nulls
            // that row's key. ESTADO is unqualified here, so the query relies on exactly one
            // joined table having that column.
            sql = " SELECT S.CODSUCURSAL,  REPLICATE('0',5-LEN(RTRIM(S.NUMSUCURSAL)))+LTRIM(RTRIM(S.NUMSUCURSAL)) AS NUMSUCURSALORDEN,  " +
                    "RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL,  TC.CODCOMPROBANTE,  " +
                    "REPLICATE('0',5-LEN(RTRIM(TC.NUMTIPOCOMPRO)))+LTRIM(RTRIM(TC.NUMTIPOCOMPRO)) AS NUMCOMPROBANTEORDEN,  " +
                    "RTRIM(TC.NUMTIPOCOMPRO) AS NUMCOMPROBANTE, RTRIM(TC.DESCOMPROBANTE) AS DESCOMPROBANTE,  OT.NUMOT,  " +
                    "CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103) AS FECMOVIMIENTO,  " +
                    "CONVERT(VARCHAR(10), OT.FECHAPROCESO, 103) AS FECPROCESO,  CL.CODCLIENTE,  " +
                    "REPLICATE('0',10-LEN(RTRIM(CL.NUMCLIENTE)))+LTRIM(RTRIM(CL.NUMCLIENTE)) AS NUMCLIENTEORDEN,  " +
                    "RTRIM(CL.NUMCLIENTE) AS NUMCLIENTE, LTRIM(RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)) AS DESCLIENTE,  T.CODTECNICO, " +
                    "RTRIM(T.NUMTECNICO) AS NUMTECNICO, RTRIM(T.DESTECNICO) AS DESTECNICO,  OT.MARCA, OT.MODELO, OT.ESN,  " +
                    "CASE ISNULL(ESTADO, 0) WHEN 0 THEN 'No' ELSE 'Si' END AS GARANTIA,  RTRIM(OT.OBSERVACION) AS OBSERVACION, " +
                    "RTRIM(OTD.DESCRIPCION) AS DESCRIPCION, OTD.CODDETALLE AS LINEA  FROM OTCABECERA OT " +
                    "INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL  " +
                    "INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE  " +
                    "INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE  INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO  " +
                    "INNER JOIN OTPROBLEMADETALLE OTD ON OT.CODOT = OTD.CODOT  WHERE OT.CODEMPRESA = " + empCodigo + " " + condicion + " ORDER BY NUMSUCURSALORDEN, ";
            // tipo 0 orders by movement date and any other value orders by process date. This has
            // to match the Campo3 choice below so the dates shown follow the row order.
            if (tipo == 0) {
                sql += "NUMCLIENTEORDEN, OT.FECHAMOVIMIENTO, NUMCOMPROBANTEORDEN, NUMOT, LINEA ";
            }
            else {
                sql += "NUMCLIENTEORDEN, OT.FECHAPROCESO, NUMCOMPROBANTEORDEN, NUMOT, LINEA ";
            }
            try {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();
                while (dr.Read()) {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["NUMSUCURSAL"];
                    row["Campo2"] = dr["DESSUCURSAL"];
                    // This applies the same test as the ORDER BY choice, so tipo 0 shows
                    // FECMOVIMIENTO and tipo 1, or any nonzero value, shows FECPROCESO.
                    if (tipo == 0) {
                        row["Campo3"] = dr["FECMOVIMIENTO"];
                    }
                    else {
                        row["Campo3"] = dr["FECPROCESO"];
                    }
                    row["Campo4"] = dr["NUMCOMPROBANTE"];
                    row["Campo5"] = dr["DESCOMPROBANTE"];
                    row["Campo6"] = dr["NUMOT"];
                    row["Campo7"] = dr["NUMCLIENTE"];
                    row["Campo8"] = dr["DESCLIENTE"];
                    row["Campo9"] = dr["NUMTECNICO"];
                    row["Campo10"] = dr["DESTECNICO"];
                    row["Campo11"] = dr["OBSERVACION"];
                    row["Campo12"] = dr["DESCRIPCION"];
                    row["Campo13"] = dr["MARCA"];
                    row["Campo14"] = dr["MODELO"];
                    row["Campo15"] = dr["ESN"];
                    row["Campo16"] = dr["GARANTIA"];
                    row["Numero1"] = dr["LINEA"];
                    ds.Tables["Detalle"].Rows.Add(row);
                }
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
                // The caption names the date that was used, which is "Movimiento" for tipo 0 and
                // "Proceso" otherwise.
                if (tipo == 0) {
                    row["Campo14"] = "Movimiento";
                }
                else {
                    row["Campo14"] = "Proceso";
                }
                // detalle and titulo are written after the text fields here, but they land in the
                // same Numero1 and Numero2 slots the other reports use.
                row["Numero1"] = detalle;
                row["Numero2"] = titulo;
                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception ex) {
                Interaction.MsgBox(ex.ToString());
            }
            finally {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }
    }
}

/*
 * Builds the datasets for four printed reports: a line listing of sales quotes with totals
 * converted into a report currency, one reception voucher, one test order and one test result.
 * Every method follows the same path. It clears the shared ds, reads direccion into it, opens sqlc
 * through ser and runs a query string built by concatenation on the shared cmd. It then copies
 * reader fields into new Detalle and Cabecera rows and closes the connection in finally. ds, sql,
 * row, dr, cmd and sqlc are instance state used by all four methods, so calls must not overlap,
 * and each returns the same ds object that the next call clears.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;

namespace TalnoTec
{
    public partial class Informes
    {
        /// <summary>
        /// Lists every line of the company's quotes with ESTADO 0 that match condiciones, one
        /// Detalle row per quote line, and then writes a single Cabecera row. codMoneda is the
        /// report currency: lines already in it keep their totals in Numero6 and Numero7, and other
        /// lines are converted through cotizacion and rounded to canDecimales. Only the description
        /// captions and the two dates reach the header.
        /// </summary>
        public DataSet InfMovimientoPresupuesto(long codMoneda, string moneda_informe, string cotizacion, int canDecimales,
                                                string sucursal_desde, string suc_descripcion_desde,
                                                string sucursal_hasta, string suc_descripcion_hasta,
                                                string cliente_desde, string cli_descripcion_desde,
                                                string cliente_hasta, string cli_descripcion_hasta,
                                                string vendedor_desde, string vend_descripcion_desde,
                                                string vendedor_hasta, string vend_descripcion_hasta,
                                                string producto_desde, string producto_descripcion_desde,
                                                string producto_hasta, string producto_descripcion_hasta,                
                                                string fecha_desde, string fecha_hasta,
                                                string condiciones, byte titulo)
        {
            // Removes the rows left by any earlier report before ReadXml reads direccion. Detalle
            // and Cabecera must exist afterwards, because Tables[name] returns null for a missing
            // table and the NewRow call would then throw into the catch.
            ds.Clear();
            sql = ""; 
            // The join on PRESUPUESTOVENTASDETALLE yields one row per quote line, and the inner
            // joins leave out lines whose client, currency, voucher type, branch, seller or
            // product row is missing. MONTODESCUENTO treats DESCUENTO as a percent: bruto 60,
            // cantidad 2 and descuento 10 give 60*2*10/100 = 12. The *INFORME columns also
            // multiply by the quote's own COTIZACION1. condiciones is spliced between the company
            // filter and ORDER BY, so it must be empty or begin with AND. Style 103 renders dates
            // as dd/mm/yyyy.
            sql = " SELECT RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS SUCURSAL, " +
                  " CONVERT(VARCHAR(10),PV.FECHAPRESUPUESTO,103) AS FECHAPRESUPUESTO, " +
                  " RTRIM(T.DESCOMPROBANTE) AS TIPOCOMPROBANTE, RTRIM (PV.NUMPRESUPUESTO) AS NROCOMPROBANTE, " +
                  " RTRIM(RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE))AS CLIENTE, RTRIM(VE.DESVENDEDOR) AS VENDEDOR, " +
                  " PV.COTIZACION1 AS COTIZACION, RTRIM(P.CODIGOBARRA) AS CODIGO, RTRIM(P.DESPRODUCTO) AS DESCRIPCION, " +
                  " PVD.CANTIDAD AS CANTIDAD, PVD.PRECIOVENTABRUTO AS PRECIOVENTABRUTO, " +
                  " PVD.PRECIOVENTANETO AS PRECIOVENTANETO, (PVD.CANTIDAD * PVD.PRECIOVENTANETO) AS TOTALNETO, " +
                  " (PVD.CANTIDAD * PVD.PRECIOVENTANETO * PV.COTIZACION1) AS TOTALNETOINFORME, " +
                  " ((PVD.PRECIOVENTABRUTO * PVD.CANTIDAD * PVD.DESCUENTO) / 100) AS MONTODESCUENTO, " +
                  " ((PVD.PRECIOVENTABRUTO * PVD.CANTIDAD * PVD.DESCUENTO * PV.COTIZACION1) / 100) AS MONTODESCUENTOINFORME, " +
                  " RTRIM(M.NUMMONEDA) AS NUMMONEDA, RTRIM(M.DESMONEDA) AS MONEDA, M.CODMONEDA AS CODMONEDA " +
                  " FROM PRESUPUESTOVENTAS PV " +
                  " INNER JOIN CLIENTES CL ON PV.CODCLIENTE = CL.CODCLIENTE " +
                  " INNER JOIN MONEDA M ON PV.CODMONEDA = M.CODMONEDA " +
                  " INNER JOIN TIPOCOMPROBANTE T ON PV.CODCOMPROBANTE = T.CODCOMPROBANTE " +
                  " INNER JOIN SUCURSAL S ON PV.CODSUCURSAL = S.CODSUCURSAL " +
                  " INNER JOIN VENDEDOR VE ON PV.CODVENDEDOR = VE.CODVENDEDOR " +
                  " INNER JOIN PRESUPUESTOVENTASDETALLE PVD ON PV.CODPRESUPUESTO = PVD.CODPRESUPUESTO " +
                  " INNER JOIN PRODUCTOS P ON PVD.CODPRODUCTO = P.CODPRODUCTO " +
                  " WHERE PV.ESTADO = 0 AND PV.CODEMPRESA = " + empCodigo + " " + condiciones +
                  "  ORDER BY NUMSUCURSAL, CODIGO, NUMMONEDA ";

            try
            {
                // ReadXml runs inside the try, so a missing or unreadable file is reported by the
                // same catch as a query error.
                ds.ReadXml(direccion);
                // Abrir receives sqlc by reference before the command is bound to it. The matching
                // Cerrar runs in finally whether or not anything below succeeded.
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;

                dr = cmd.ExecuteReader();

                // Rows arrive sorted by branch, product barcode and currency code, which is the
                // order the report groups them in.
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();

                    // Text goes to Campo fields and amounts to Numero fields. The field numbers do
                    // not follow the SELECT order, for example the branch name lands in Campo11.
                    row["Campo1"] = dr["NUMSUCURSAL"];
                    row["Campo11"] = dr["SUCURSAL"];
                    row["Campo10"] = dr["CODIGO"];
                    row["Campo6"] = dr["DESCRIPCION"];
                    row["Campo8"] = dr["NUMMONEDA"];
                    row["Campo9"] = dr["MONEDA"];
                    row["Campo4"] = dr["NROCOMPROBANTE"];
                    row["Campo3"] = dr["TIPOCOMPROBANTE"];
                    row["Campo5"] = dr["CLIENTE"];
                    row["Campo7"] = dr["VENDEDOR"];
                    row["Campo2"] = dr["FECHAPRESUPUESTO"];

                    row["Numero1"] = dr["CANTIDAD"];
                    row["Numero2"] = dr["PRECIOVENTABRUTO"];
                    row["Numero3"] = dr["PRECIOVENTANETO"];
                    row["Numero4"] = dr["TOTALNETO"];
                    row["Numero5"] = dr["MONTODESCUENTO"];

                    // When the line's currency code equals codMoneda, the amounts are already in
                    // the report currency and are copied unchanged into Numero6 and Numero7.
                    if (codMoneda == Convert.ToInt64(dr["CODMONEDA"]))
                    {
                        row["Numero6"] = dr["TOTALNETO"];
                        row["Numero7"] = dr["MONTODESCUENTO"];
                    }
                    else
                    {
                        // Otherwise the amount carried through COTIZACION1 is divided by
                        // cotizacion, parsed with the current culture. For example, cantidad 2,
                        // neto 50, COTIZACION1 7000 and cotizacion "3500" give 2*50*7000/3500 =
                        // 200. A cotizacion of "0" throws DivideByZeroException and unparseable
                        // text throws FormatException, and either one ends the loop in the catch.
                        // Math.Round uses banker's rounding, so 2.125 with canDecimales 2 becomes
                        // 2.12.
                        row["Numero6"] = Math.Round(Convert.ToDecimal(dr["TOTALNETOINFORME"]) / Convert.ToDecimal(cotizacion), canDecimales);
                        row["Numero7"] = Math.Round(Convert.ToDecimal(dr["MONTODESCUENTOINFORME"]) / Convert.ToDecimal(cotizacion), canDecimales);
                    }

                    ds.Tables["Detalle"].Rows.Add(row);
                }

                // The header is only built after the whole detail loop. If any line fails, the
                // caller gets partial detail and no Cabecera row.
                row = ds.Tables["Cabecera"].NewRow();
                row["Numero1"] = titulo;
                
                row["Campo1"] = empDescripcion;
                row["Campo16"] = suc_descripcion_desde;
                row["Campo17"] = suc_descripcion_hasta;
                row["Campo18"] = cli_descripcion_desde;
                row["Campo19"] = cli_descripcion_hasta;
                row["Campo20"] = vend_descripcion_desde;
                row["Campo21"] = vend_descripcion_hasta;
                row["Campo22"] = producto_descripcion_desde;
                row["Campo23"] = producto_descripcion_hasta;

                row["Campo24"] = fecha_desde;
                row["Campo25"] = fecha_hasta;

                row["Campo14"] = moneda_informe;
                // The rate is parsed a second time so the header holds it as a decimal rather than
                // as the caller's text.
                row["Numero2"] = Convert.ToDecimal(cotizacion);

                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception e)
            {
                // The exception text is shown and swallowed. The caller still receives ds, so an
                // empty or partial report is the only sign of failure to calling code.
                MessageBox.Show(e.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return ds;
        }

        /// <summary>
        /// Loads one reception voucher: header fields are copied once from the first result row,
        /// and every row becomes a Detalle line, ordered by LINEA. Because OTRECEPCIONDETALLE is
        /// inner-joined, a reception without detail lines returns no rows, so neither table gets
        /// one.
        /// </summary>
        public DataSet ImpRecepcion(long codRecepcion)
        {
            ds.Clear();
            sql = "";
            // The batch first sets @CONTACTO to a contact name of the reception's client. It is ''
            // through ISNULL when the LEFT JOIN finds none, and NULL when no reception matches
            // codRecepcion. The SET yields no result set, so the reader starts on the SELECT.
            // CONTACTO falls back to @CONTACTO only when the stored contact trims to ''. A NULL
            // stored contact does not match WHEN '' and stays NULL.
            sql = " DECLARE @CONTACTO VARCHAR(60) " +
                  " SET @CONTACTO = (SELECT TOP 1 ISNULL(NC.DESNOMBRECONTACTO2, '') " +
                  "                  FROM OTRECEPCION R " +
			      "				     INNER JOIN CLIENTES CL ON CL.CODCLIENTE = R.CODCLIENTE " +
 			      "				 LEFT OUTER JOIN NOMBRECONTACTO2 NC ON NC.CODCLIENTE = CL.CODCLIENTE " +
			      "				     WHERE R.CODRECEPCION = " + codRecepcion + ") " +
                  " SELECT " +
                  " R.CODRECEPCION, R.CODCOMPROBANTE, RTRIM(TC.NUMTIPOCOMPRO) AS NUMTIPOCOMPRO, " +
                  " RTRIM(TC.DESCOMPROBANTE) AS DESCOMPROBANTE, R.CODCLIENTE, RTRIM(C.NUMCLIENTE) AS NUMCLIENTE, " +
                  " RTRIM(C.APELLIDO) + ' ' + RTRIM(C.NOMBRE) AS DESCLIENTE, RTRIM(C.TELEFONO) AS TELEFONO, " +
                  " CASE RTRIM(R.CONTACTO) WHEN '' THEN RTRIM(@CONTACTO) ELSE RTRIM(R.CONTACTO) END AS CONTACTO, " +
                  " R.CODSUCURSAL, RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, " +
                  " RTRIM(S.DESSUCURSAL) DESSUCURSAL, RTRIM(S.DIRECCION) AS DIRSUCURSAL, " +
                  " RTRIM(S.TELEFONO) AS TELSUCURSAL, R.CODTECNICO, RTRIM(T.NUMTECNICO) AS NUMTECNICO, " +
                  " RTRIM(T.DESTECNICO) AS DESTECNICO, R.NUMRECEPCION, " +
                  " CONVERT(VARCHAR(10),R.FECHARECEPCION,103) AS FECHARECEPCION, RD.LINEA, " +
                  " RD.CODPRODUCTO, RTRIM(P.CODIGOBARRA) AS CODIGOBARRA, RTRIM(P.DESPRODUCTO) AS DESPRODUCTO, " +
                  " RD.CANTIDAD, RD.FALLA, RD.OBSERVACION, " +
                  " ISNULL(RTRIM(S.HORARIO),'') AS HORARIO " +
                  " FROM OTRECEPCION R " +
                  " INNER JOIN TIPOCOMPROBANTE TC ON TC.CODCOMPROBANTE = R.CODCOMPROBANTE " +
                  " INNER JOIN CLIENTES C ON C.CODCLIENTE = R.CODCLIENTE " +
                  " INNER JOIN SUCURSAL S ON S.CODSUCURSAL = R.CODSUCURSAL " +
                  " INNER JOIN OTTECNICO T ON T.CODTECNICO = R.CODTECNICO " +
                  " INNER JOIN OTRECEPCIONDETALLE RD ON RD.CODRECEPCION = R.CODRECEPCION " +
                  " INNER JOIN PRODUCTOS P ON P.CODPRODUCTO = RD.CODPRODUCTO " +
                  " WHERE R.CODRECEPCION = " + codRecepcion + " " +
                  " ORDER BY RD.LINEA";
            try
            {
                // Same setup order as the quote listing: the dataset is cleared and reread from
                // direccion before the connection is opened.
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;

                dr = cmd.ExecuteReader();

                // The inner try makes sure the reader is closed before the outer finally closes
                // the connection. Failures before ExecuteReader returns, such as ReadXml or Abrir,
                // go to the outer catch instead.
                try
                {
                    // The header columns repeat on every joined row, so bCab turns to 1 after the
                    // first row and the header is written only once.
                    int bCab = 0;
                    while (dr.Read())
                    {
                        if (bCab == 0)
                        {
                            row = ds.Tables["Cabecera"].NewRow();
                            row["Campo1"] = empDescripcion;
                            row["Campo2"] = dr["FECHARECEPCION"];
                            row["Campo3"] = dr["NUMSUCURSAL"];
                            row["Campo4"] = dr["DESSUCURSAL"];
                            row["Campo5"] = dr["NUMCLIENTE"];
                            row["Campo6"] = dr["DESCLIENTE"];
                            row["Campo7"] = dr["TELEFONO"];
                            row["Campo12"] = dr["NUMTIPOCOMPRO"];
                            row["Campo13"] = dr["DESCOMPROBANTE"];
                            row["Campo15"] = dr["DESTECNICO"];
                            row["Campo21"] = dr["DIRSUCURSAL"];
                            row["Campo22"] = dr["TELSUCURSAL"];
                            row["Campo25"] = dr["CONTACTO"];
                            row["Campo8"] = dr["HORARIO"];
                            row["Numero1"] = dr["NUMRECEPCION"];
                            ds.Tables["Cabecera"].Rows.Add(row);

                            bCab = 1;
                        }

                        // Every row, the first included, also becomes a Detalle line with its
                        // barcode, failure, observation, line number and quantity.
                        row = ds.Tables["Detalle"].NewRow();

                        row["Campo1"] = dr["CODIGOBARRA"];
                        row["Campo2"] = dr["DESPRODUCTO"];
                        row["Campo3"] = dr["FALLA"];
                        row["Campo4"] = dr["OBSERVACION"];
                        row["Numero1"] = dr["LINEA"];
                        row["Numero2"] = dr["CANTIDAD"];

                        ds.Tables["Detalle"].Rows.Add(row); 
                    }
                }
                catch (Exception e)
                {
                    // An error in the middle of the rows is shown here, and the rows already added
                    // stay in ds.
                    MessageBox.Show(e.ToString());
                }
                finally
                {
                    dr.Close();
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return ds;           
        }

        /// <summary>
        /// Loads a test order with two queries on the same command: the TESTEO header first, then
        /// its TESTEODETALLE lines, with CANTIDADASIGNADA read under the name CANTIDAD.
        /// </summary>
        public DataSet ImpOrdenTesteo(long codTesteo)
        {
            ds.Clear();
            sql = "";
            sql = " SELECT R.CODTESTEO, R.CODCOMPROBANTE, RTRIM(TC.NUMTIPOCOMPRO) AS NUMTIPOCOMPRO, " +
                  " RTRIM(TC.DESCOMPROBANTE) AS DESCOMPROBANTE,"+
                  " R.CODSUCURSAL, RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, " +
                  " RTRIM(S.DESSUCURSAL) DESSUCURSAL, R.CODTECNICO, RTRIM(T.NUMTECNICO) AS NUMTECNICO, " +
                  " RTRIM(T.DESTECNICO) AS DESTECNICO, R.NUMTESTEO, CONVERT(VARCHAR(10),R.FECHAASIGNADA,103) AS FECHAASIGNADA,"+
                  " CONVERT(VARCHAR(10),R.FECHAFIN,103) AS FECHAFIN"+
                  " FROM TESTEO R " +
                  " INNER JOIN TIPOCOMPROBANTE TC ON TC.CODCOMPROBANTE = R.CODCOMPROBANTE " +
                  " INNER JOIN SUCURSAL S ON S.CODSUCURSAL = R.CODSUCURSAL " +
                  " INNER JOIN OTTECNICO T ON T.CODTECNICO = R.CODTECNICO " +
                  " WHERE R.CODTESTEO = " + codTesteo;

            // Detail lines come from a separate query, so a test order without lines still gets
            // its header row, unlike the single joined query of ImpRecepcion.
            string sqlD = "";
            sqlD = " SELECT P.DESPRODUCTO, P.CODIGOBARRA, TD.CANTIDADASIGNADA CANTIDAD, TD.OBSERVACION, TD.LINEA " +
                   " FROM TESTEODETALLE TD INNER JOIN PRODUCTOS P ON TD.CODPRODUCTO = P.CODPRODUCTO " +
                   " WHERE TD.CODTESTEO = " + codTesteo;
            
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;

                dr = cmd.ExecuteReader();

                try
                {
                    // Only the first row of the header query is copied; any further rows are read
                    // and ignored.
                    int bCab = 0;
                    while (dr.Read())
                    {
                        if (bCab == 0)
                        {
                            row = ds.Tables["Cabecera"].NewRow();
                            row["Campo1"] = empDescripcion;
                            row["Campo3"] = dr["NUMSUCURSAL"];
                            row["Campo4"] = dr["DESSUCURSAL"];
                            row["Campo2"] = dr["FECHAASIGNADA"];
                            row["Campo5"] = dr["FECHAFIN"];
                            row["Campo12"] = dr["NUMTIPOCOMPRO"];
                            row["Campo13"] = dr["DESCOMPROBANTE"];
                            row["Campo15"] = dr["DESTECNICO"];
                            row["Numero1"] = dr["NUMTESTEO"];
                            ds.Tables["Cabecera"].Rows.Add(row);

                            bCab = 1;
                        }
                    }
                    // The first reader has to be closed before the second ExecuteReader. While
                    // another reader is open on the connection, ExecuteReader throws
                    // InvalidOperationException unless multiple active result sets are enabled.
                    dr.Close();

                    cmd.Connection = sqlc;
                    cmd.CommandText = sqlD;
                    dr = cmd.ExecuteReader();

                    while (dr.Read())
                    {
                        // Only barcode, description, observation and quantity are copied, so
                        // Campo3 and Numero1 of these Detalle rows keep their defaults.
                        row = ds.Tables["Detalle"].NewRow();
                        row["Campo1"] = dr["CODIGOBARRA"];
                        row["Campo2"] = dr["DESPRODUCTO"];
                        row["Campo4"] = dr["OBSERVACION"];
                        row["Numero2"] = dr["CANTIDAD"];

                        ds.Tables["Detalle"].Rows.Add(row);
                    }
                }
                catch (Exception e)
                {
                    MessageBox.Show(e.ToString());
                }
                finally
                {
                    // Closes whichever reader is current: the second one after a normal run, or
                    // the first if the header loop failed. Closing a reader that is already closed
                    // does nothing.
                    dr.Close();
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return ds;
        }

        /// <summary>
        /// Loads a test result. The header matches ImpOrdenTesteo plus FECHATESTEO in Campo6, and
        /// the detail comes from TESTEODETALLE_OBS with each line's state and failure reason.
        /// </summary>
        public DataSet ImpTesteo(long codTesteo)
        {
            ds.Clear();
            sql = "";
            sql = " SELECT R.CODTESTEO, R.CODCOMPROBANTE, RTRIM(TC.NUMTIPOCOMPRO) AS NUMTIPOCOMPRO, " +
                  " RTRIM(TC.DESCOMPROBANTE) AS DESCOMPROBANTE,"+
                  " R.CODSUCURSAL, RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, " +
                  " RTRIM(S.DESSUCURSAL) DESSUCURSAL, R.CODTECNICO, RTRIM(T.NUMTECNICO) AS NUMTECNICO, " +
                  " RTRIM(T.DESTECNICO) AS DESTECNICO, R.NUMTESTEO, CONVERT(VARCHAR(10),R.FECHAASIGNADA,103) AS FECHAASIGNADA,"+
                  " CONVERT(VARCHAR(10),R.FECHAFIN,103) AS FECHAFIN,"+
                  " CONVERT(VARCHAR(10),R.FECHATESTEO,103) AS FECHATESTEO "+
                  " FROM TESTEO R " +
                  " INNER JOIN TIPOCOMPROBANTE TC ON TC.CODCOMPROBANTE = R.CODCOMPROBANTE " +
                  " INNER JOIN SUCURSAL S ON S.CODSUCURSAL = R.CODSUCURSAL " +
                  " INNER JOIN OTTECNICO T ON T.CODTECNICO = R.CODTECNICO " +
                  " WHERE R.CODTESTEO = " + codTesteo;

            string sqlD = "";
            // The LEFT JOIN keeps lines that have no failure reason, and ISNULL turns their
            // missing description into ''.
            sqlD = " SELECT P.DESPRODUCTO, P.CODIGOBARRA, TD.CANTIDAD CANTIDAD, TD.OBSERVACION, TD.LINEA, " +
                   " TD.ESTADO, TD.CODMOTIVO_FALLA, ISNULL(MF.DESMOTIVO_FALLA, '') DESMOTIVO_FALLA " +
                   " FROM TESTEODETALLE_OBS TD INNER JOIN PRODUCTOS P ON TD.CODPRODUCTO = P.CODPRODUCTO " +
                   " LEFT OUTER JOIN MOTIVO_FALLA MF ON TD.CODMOTIVO_FALLA = MF.CODMOTIVO_FALLA " +
                   " WHERE TD.CODTESTEO = " + codTesteo;
            
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                cmd.CommandText = sql;

                dr = cmd.ExecuteReader();

                try
                {
                    int bCab = 0;
                    while (dr.Read())
                    {
                        if (bCab == 0)
                        {
                            row = ds.Tables["Cabecera"].NewRow();
                            row["Campo1"] = empDescripcion;
                            row["Campo3"] = dr["NUMSUCURSAL"];
                            row["Campo4"] = dr["DESSUCURSAL"];
                            row["Campo2"] = dr["FECHAASIGNADA"];
                            row["Campo5"] = dr["FECHAFIN"];
                            row["Campo6"] = dr["FECHATESTEO"];
                            row["Campo12"] = dr["NUMTIPOCOMPRO"];
                            row["Campo13"] = dr["DESCOMPROBANTE"];
                            row["Campo15"] = dr["DESTECNICO"];
                            row["Numero1"] = dr["NUMTESTEO"];
                            ds.Tables["Cabecera"].Rows.Add(row);

                            bCab = 1;
                        }
                    }
                    // Closed here for the same reason as in ImpOrdenTesteo: the detail query
                    // reuses cmd and sqlc.
                    dr.Close();

                    cmd.Connection = sqlc;
                    cmd.CommandText = sqlD;
                    dr = cmd.ExecuteReader();

                    while (dr.Read())
                    {
                        row = ds.Tables["Detalle"].NewRow();
                        row["Campo1"] = dr["CODIGOBARRA"];
                        row["Campo2"] = dr["DESPRODUCTO"];
                        row["Campo4"] = dr["OBSERVACION"];

                        // ESTADO 0 prints OK, and any other value, such as 1 or 2, prints FALLA. A
                        // NULL ESTADO makes Convert.ToInt32 throw InvalidCastException on DBNull,
                        // which ends the detail in the inner catch with only the lines read so
                        // far.
                        if (Convert.ToInt32(dr["ESTADO"]) == 0)
                            row["Campo5"] = "OK";
                        else
                        {
                            row["Campo5"] = "FALLA";
                        }
                        row["Campo6"] = dr["DESMOTIVO_FALLA"];

                        row["Numero2"] = dr["CANTIDAD"];

                        ds.Tables["Detalle"].Rows.Add(row);
                    }
                }
                catch (Exception e)
                {
                    MessageBox.Show(e.ToString());
                }
                finally
                {
                    dr.Close();
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return ds;
        }
    }
}

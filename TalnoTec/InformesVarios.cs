/*
 * Builds report datasets for a provider listing and for work-order printouts by running SQL Server
 * queries and copying each result row into the "Cabecera" (header) and "Detalle" (detail) tables
 * of a DataSet loaded from the XML file at direccion. Each method follows the same sequence: clear
 * ds, build the query in the shared sql field with empCodigo as the company filter, load the XML,
 * open sqlc through ser, execute through cmd into dr, fill the tables, then close the connection
 * in finally. Because ds, sql, cmd, dr and row are shared fields, calls must not overlap, and each
 * call clears the rows an earlier call returned. Errors are shown in a message box, and the partly
 * filled ds is still returned.
 */
using System;
using BD;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;
using Funcion;

namespace TalnoTec
{
    public partial class Informes
    {
        #region Proveedores

        /// <summary>
        /// Lists the current company's providers for a report. The desde/hasta arguments and titulo
        /// are only written to the header row for display. The rows actually selected depend on
        /// condiciones, which is raw SQL appended right after "WHERE P.CODEMPRESA = n ", so it must
        /// be empty or start with a connector such as AND. tipo picks the sort column, and orden is
        /// raw text placed after that column.
        /// </summary>
        public DataSet infRangoProveedores(string desdeproveedor, string hastaproveedor, string desdefecha, string hastafecha,
                                            string desdezona, string hastazona, byte titulo, string condiciones, string orden, byte tipo)
        {
            // Clear removes the rows of every table but keeps their definitions, so rows from an
            // earlier report do not carry into this one.
            ds.Clear();
            sql = "";
            // The REPLICATE pattern left-pads codes with zeros to a fixed width, so NUMPROVEEDOR
            // '42' becomes '00042'. If a trimmed code is longer than the width, REPLICATE gets a
            // negative count and returns NULL, which makes the padded column NULL. The LEFT OUTER
            // JOINs keep providers that have no zone or account, and ISNULL gives those columns 0
            // or blank. Style 103 formats dates as dd/mm/yyyy.
            sql = "SELECT REPLICATE('0',5-LEN(RTRIM(P.NUMPROVEEDOR)))+LTRIM(RTRIM(P.NUMPROVEEDOR)) AS PROVEEDOR, " +
                    "REPLICATE('0',5-LEN(RTRIM(Z.NUMZONA)))+LTRIM(RTRIM(Z.NUMZONA)) AS ZONA, " +
                    "REPLICATE('0',10-LEN(RTRIM(P.NUMCEDULA)))+LTRIM(RTRIM(P.NUMCEDULA)) AS DNI, " +
                    "REPLICATE('0',10-LEN(RTRIM(P.RUC)))+LTRIM(RTRIM(P.RUC)) AS RUC," +
                    "RTRIM(P.RUC) AS ORDENRUC, CONVERT(DATETIME, P.FECGRA) AS ORDENFECHA, " +
                    "P.CODPROVEEDOR AS CODPROVEEDOR, RTRIM(P.NUMPROVEEDOR) AS ORNUMPROVEEDOR, " +
                    "RTRIM(RTRIM(P.APELLIDO)+ ' '+RTRIM(P.NOMBRE)) AS DESPROVEEDOR, " +
                    "RTRIM(P.NUMCEDULA) AS NUMCEDULA, RTRIM(P.RUC) AS ORRUC, ISNULL(RTRIM(P.DIRECCION), ' ') AS DIRECCION, " +
                    "RTRIM(P.TELEFONO) AS TELEFONO, RTRIM(P.CELULAR) AS CELULAR, RTRIM(P.FAX) AS FAX, " +
                    "ISNULL(RTRIM(P.EMAIL), ' ') AS EMAIL, ISNULL(RTRIM(P.WEB), ' ') AS WEB, " +
                    "ISNULL(Z.CODZONA, 0) AS CODZONA, ISNULL(RTRIM(Z.NUMZONA), '') AS NUMZONA, ISNULL(RTRIM(Z.DESZONA), '') AS DESZONA, " +
                    "ISNULL(PC.CODPLANCUENTA, 0) AS CODPLANCUENTA, ISNULL(RTRIM(PC.NUMPLANCUENTA), ' ') AS NUMPLANCUENTA, " +
                    "ISNULL(RTRIM(PC.DESPLANCUENTA), ' ') AS DESPLANCUENTA, CONVERT(VARCHAR(10), P.FECGRA, 103) AS FECHAGRA, " +
                    "RTRIM(P.OBSERVACION) AS OBSERVACION " +
                    "FROM PROVEEDOR P LEFT OUTER JOIN ZONA Z ON P.CODZONA = Z.CODZONA "+
                    "LEFT OUTER JOIN PLANCUENTAS PC ON P.CODPLANCUENTA = PC.CODPLANCUENTA " +
                    "WHERE P.CODEMPRESA = " + empCodigo + " "+ condiciones + " ORDER BY ";
                    // tipo 1 sorts by the zero-padded zone, so '00009' comes before '00010'. Any
                    // other value sorts by the raw text NUMZONA, where '10' comes before '9'.
                    if (tipo == 1) sql = sql + " ZONA " + orden + " ";
                    else sql = sql + " NUMZONA "+ orden + " ";
            try
            {
                // Loads the report layout. The "Detalle" and "Cabecera" tables and their
                // Campo/Numero columns must be defined by this file; otherwise the table lookups
                // below fail, and that exception is only shown in a message box.
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;

                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();

                // Adds one detail row per provider, in query order. DESZONA and NUMZONA are blank
                // rather than NULL for providers without a zone, because of the ISNULL in the
                // query.
                while (dr.Read())
                {
                    row = ds.Tables["Detalle"].NewRow();
                    row["Campo1"] = dr["ORNUMPROVEEDOR"];
                    row["Campo2"] = dr["DESPROVEEDOR"];
                    row["Campo3"] = dr["NUMCEDULA"];
                    row["Campo4"] = dr["ORRUC"];
                    row["Campo5"] = dr["DIRECCION"];
                    row["Campo6"] = dr["DESZONA"];
                    row["Campo7"] = dr["TELEFONO"];
                    row["Campo8"] = dr["CELULAR"];
                    row["Campo9"] = dr["FAX"];
                    row["Campo10"] = dr["EMAIL"];
                    row["Campo11"] = dr["WEB"];
                    row["Campo12"] = dr["NUMPLANCUENTA"];
                    row["Campo13"] = dr["DESPLANCUENTA"];
                    row["Campo14"] = dr["OBSERVACION"];
                    row["Campo15"] = dr["FECHAGRA"];
                    row["Campo16"] = dr["NUMZONA"];

                    ds.Tables["Detalle"].Rows.Add(row);
                }

                // A single header row carries the company name, the selection ranges, and titulo
                // in Numero1. It is added even when the query returned no providers.
                row = ds.Tables["Cabecera"].NewRow();
                row["Numero1"] = titulo;
                row["Campo1"] = empDescripcion;
                row["Campo2"] = desdeproveedor;
                row["Campo5"] = hastaproveedor;
                row["Campo3"] = desdezona;
                row["Campo6"] = hastazona;
                row["Campo4"] = desdefecha;
                row["Campo7"] = hastafecha;

                ds.Tables["Cabecera"].Rows.Add(row);
            }
            catch (Exception e)
            {
                // The exception is shown and then swallowed, so callers receive ds with whatever
                // rows were added before the failure and cannot tell it from a complete report.
                MessageBox.Show(e.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return ds;
        }

        #endregion

        #region Orden Trabajo

        /// <summary>
        /// Fills the print dataset for the one work order codOrden within the current company. It
        /// adds one header row with order, branch, customer, device and technician data, and one
        /// detail row per reported problem line.
        /// </summary>
        public DataSet ImpOrdenTrabajo(long codOrden)
        {
            ds.Clear();
            sql = "";
            // @CONTACTO holds a contact name from NOMBRECONTACTO2 for the order's customer and is
            // used when the reception record has no contact. TOP 1 without ORDER BY takes
            // whichever matching row the server returns first. OTPROBLEMADETALLE is inner joined,
            // so an order with no problem lines returns no rows and gets no header either.
            // GARANTIA is 'No' when ESTADO is 0 or NULL and 'Si' otherwise.
            sql = " DECLARE @CONTACTO VARCHAR(60) "+
                  " SET @CONTACTO = (SELECT TOP 1 "+
                  "                  ISNULL(NC.DESNOMBRECONTACTO2, '') "+
                  "                  FROM OTCABECERA OT "+
                  "                  INNER JOIN CLIENTES CL ON CL.CODCLIENTE = OT.CODCLIENTE "+
                  "                  LEFT OUTER JOIN NOMBRECONTACTO2 NC ON NC.CODCLIENTE = CL.CODCLIENTE "+
                  "                  WHERE OT.CODEMPRESA = " + empCodigo + " AND OT.CODOT = "+ codOrden +") "+
                  " SELECT "+
                  " S.CODSUCURSAL, "+
                  " REPLICATE('0',5-LEN(RTRIM(S.NUMSUCURSAL)))+LTRIM(RTRIM(S.NUMSUCURSAL)) AS NUMSUCURSALORDEN, "+ 
                  " RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, "+ 
                  " RTRIM(S.DIRECCION) AS DIRSUCURSAL, RTRIM(S.TELEFONO) AS TELSUCURSAL, "+ 
                  " TC.CODCOMPROBANTE, "+
                  " REPLICATE('0',5-LEN(RTRIM(TC.NUMTIPOCOMPRO)))+LTRIM(RTRIM(TC.NUMTIPOCOMPRO)) AS NUMCOMPROBANTEORDEN, "+ 
                  " RTRIM(TC.NUMTIPOCOMPRO) AS NUMCOMPROBANTE, RTRIM(TC.DESCOMPROBANTE) AS DESCOMPROBANTE, "+ 
                  " OT.NUMOT, "+ 
                  " CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103) AS FECMOVIMIENTO, "+ 
                  " CONVERT(VARCHAR(10), OT.FECHAPROCESO, 103) AS FECPROCESO, "+ 
                  " CL.CODCLIENTE, "+
                  " REPLICATE('0',10-LEN(RTRIM(CL.NUMCLIENTE)))+LTRIM(RTRIM(CL.NUMCLIENTE)) AS NUMCLIENTEORDEN, "+ 
                  " RTRIM(CL.NUMCLIENTE) AS NUMCLIENTE, LTRIM(RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)) AS DESCLIENTE, "+ 
                  " RTRIM(CL.TELEFONO) AS TELEFONO, " +
                  " T.CODTECNICO, RTRIM(T.NUMTECNICO) AS NUMTECNICO, RTRIM(T.DESTECNICO) AS DESTECNICO, "+ 
                  " OT.CODPRODUCTO, RTRIM(P.CODIGOBARRA) AS CODIGOBARRA, RTRIM(P.DESPRODUCTO) AS DESPRODUCTO, "+ 
                  " OT.MARCA, OT.MODELO, OT.ESN, "+ 
                  " CASE ISNULL(OT.ESTADO, 0) WHEN 0 THEN 'No' ELSE 'Si' END AS GARANTIA, "+ 
                  " CONVERT(VARCHAR(10), OT.FECHARECEPCION, 103) AS FECHARECEPCION, OT.HORARECEPCION, "+ 
                  " CONVERT(VARCHAR(10), OT.FECHAPROMETIDO, 103) AS FECHAPROMETIDO, OT.HORAPROMETIDO, "+ 
                  " OT.CODTECNICOASIGNADO, RTRIM(TA.NUMTECNICO) AS NUMTECNICOASIGNADO, RTRIM(TA.DESTECNICO) AS DESTECNICOASIGNADO, "+ 
                  " RTRIM(OT.OBSERVACION) AS OBSERVACION, RTRIM(OTD.DESCRIPCION) AS DESCRIPCION, OTD.CODDETALLE AS LINEA, "+ 
                  " RTRIM(R.NUMRECEPCION) AS NUMRECEPCION, " +
                  " CASE ISNULL(RTRIM(R.CONTACTO), '') WHEN '' THEN RTRIM(@CONTACTO) ELSE RTRIM(R.CONTACTO) END AS CONTACTO, " +
                  " ISNULL(RTRIM(S.HORARIO),'') AS HORARIO, ISNULL(RTRIM(OT.CONTACTO2), '') AS CONTACTO2 "+
                  " FROM OTCABECERA OT " +
                  " INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL "+ 
                  " INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE "+ 
                  " INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE "+ 
                  " INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO "+ 
                  " INNER JOIN PRODUCTOS P ON P.CODPRODUCTO = OT.CODPRODUCTO "+ 
                  " LEFT OUTER JOIN OTTECNICO TA ON OT.CODTECNICOASIGNADO = TA.CODTECNICO "+ 
                  " LEFT OUTER JOIN OTRECEPCION R ON R.CODRECEPCION = OT.CODRECEPCION " +
                  " INNER JOIN OTPROBLEMADETALLE OTD ON OT.CODOT = OTD.CODOT "+ 
                  " WHERE OT.CODEMPRESA = " + empCodigo + " AND OT.CODOT = " + codOrden + " "+ 
                  " ORDER BY LINEA";
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;
                
                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();

                // The inner try closes the reader even if reading or row filling fails. The outer
                // finally then closes the connection, so the reader is always closed before its
                // connection.
                try
                {
                    // Every result row repeats the order's header columns. bCab changes from 0 to
                    // 1 after the first row, so the header is copied once while each row still
                    // produces a detail line.
                    int bCab = 0;
                    while (dr.Read())
                    {
                        if (bCab == 0)
                        {
                            row = ds.Tables["Cabecera"].NewRow();

                            row["Campo1"] = empDescripcion;
                            row["Campo2"] = dr["FECMOVIMIENTO"];
                            row["Campo3"] = dr["NUMSUCURSAL"];
                            row["Campo4"] = dr["DESSUCURSAL"];
                            row["Campo5"] = dr["NUMCLIENTE"];
                            row["Campo6"] = dr["DESCLIENTE"];
                            row["Campo7"] = dr["TELEFONO"];
                            row["Campo8"] = dr["MARCA"];
                            row["Campo9"] = dr["MODELO"];
                            row["Campo10"] = dr["ESN"];
                            row["Campo11"] = dr["GARANTIA"];
                            row["Campo12"] = dr["NUMCOMPROBANTE"];
                            row["Campo13"] = dr["DESCOMPROBANTE"];
                            row["Campo14"] = dr["OBSERVACION"];
                            row["Campo15"] = dr["DESTECNICO"];
                            row["Campo16"] = dr["FECHARECEPCION"];
                            row["Campo17"] = dr["HORARECEPCION"];
                            row["Campo18"] = dr["FECHAPROMETIDO"];
                            row["Campo19"] = dr["HORAPROMETIDO"];
                            row["Campo20"] = dr["DESTECNICOASIGNADO"];
                            row["Campo21"] = dr["DIRSUCURSAL"];
                            row["Campo22"] = dr["TELSUCURSAL"];
                            row["Campo23"] = dr["CODIGOBARRA"];
                            row["Campo24"] = dr["DESPRODUCTO"];
                            row["Campo25"] = dr["CONTACTO"];
                            row["Campo26"] = dr["NUMRECEPCION"];
                            row["Campo27"] = dr["HORARIO"];
                            row["Campo28"] = dr["FECPROCESO"];
                            row["Campo29"] = dr["CONTACTO2"];
                            row["Numero1"] = dr["NUMOT"];

                            ds.Tables["Cabecera"].Rows.Add(row);
                            bCab = 1;
                        }

                        // Builds the detail line from the problem description. Numero1 takes
                        // CODDETALLE, which is also the ORDER BY key, so lines keep their stored
                        // order.
                        row = ds.Tables["Detalle"].NewRow();
                        row["Campo1"] = dr["DESCRIPCION"];
                        row["Numero1"] = dr["LINEA"];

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

       
        /// <summary>
        /// Has the same structure as ImpOrdenTrabajo but reads the order's solution lines, each
        /// with currency, quantity, price and VAT percentage. The header gets INFORMECLIENTE where
        /// the other method puts the observation.
        /// </summary>
        public DataSet ImpOrdenTrabajoSolucion(long codOrden)
        {
            ds.Clear();
            sql = "";
            // TOTAL is computed per line as CANTIDAD * PRECIO; for example, 3 at 12.50 gives
            // 37.50. The VAT percentage is passed on separately and is not applied here.
            // OTPROBLEMASOLUCION and MONEDA are inner joined, so a line whose currency has no
            // MONEDA row is dropped, and an order without solution lines gets no header or detail
            // rows.
            sql = " SELECT S.CODSUCURSAL,  REPLICATE('0',5-LEN(RTRIM(S.NUMSUCURSAL)))+LTRIM(RTRIM(S.NUMSUCURSAL)) AS NUMSUCURSALORDEN, " +
                  " RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, " +
                  " TC.CODCOMPROBANTE, " +
                  " REPLICATE('0',5-LEN(RTRIM(TC.NUMTIPOCOMPRO)))+LTRIM(RTRIM(TC.NUMTIPOCOMPRO)) AS NUMCOMPROBANTEORDEN, " +
                  " RTRIM(TC.NUMTIPOCOMPRO) AS NUMCOMPROBANTE, RTRIM(TC.DESCOMPROBANTE) AS DESCOMPROBANTE, " +
                  " OT.NUMOT, " +
                  " CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103) AS FECMOVIMIENTO, " +
                  " CONVERT(VARCHAR(10), OT.FECHAPROCESO, 103) AS FECPROCESO, " +
                  " CL.CODCLIENTE, " +
                  " REPLICATE('0',10-LEN(RTRIM(CL.NUMCLIENTE)))+LTRIM(RTRIM(CL.NUMCLIENTE)) AS NUMCLIENTEORDEN, " +
                  " RTRIM(CL.NUMCLIENTE) AS NUMCLIENTE, LTRIM(RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE)) AS DESCLIENTE, " +
                  " RTRIM(CL.TELEFONO) AS TELEFONO, " +
                  " T.CODTECNICO, RTRIM(T.NUMTECNICO) AS NUMTECNICO, RTRIM(T.DESTECNICO) AS DESTECNICO, " +
                  " OT.CODPRODUCTO, RTRIM(P.CODIGOBARRA) AS CODIGOBARRA, RTRIM(P.DESPRODUCTO) AS DESPRODUCTO, " +
                  " OT.MARCA, OT.MODELO, OT.ESN, " +
                  " CASE ISNULL(OT.ESTADO, 0) WHEN 0 THEN 'No' ELSE 'Si' END AS GARANTIA, " +
                  " RTRIM(OT.OBSERVACION) AS OBSERVACION, " +
                  " RTRIM(OTS.DESCRIPCION) AS DESCRIPCION, " +
                  " M.CODMONEDA, RTRIM(M.NUMMONEDA) AS NUMMONEDA, RTRIM(M.DESMONEDA) AS DESMONEDA, " +
                  " OTS.CANTIDAD, OTS.PRECIO, (OTS.CANTIDAD * OTS.PRECIO) AS TOTAL, OTS.PORCENTAJEIVA, " +
                  " OTS.CODDETALLE AS LINEA, RTRIM(OT.INFORMECLIENTE) AS INFORMECLIENTE"  +
                  " FROM OTCABECERA OT INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL " +
                  " INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE " +
                  " INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE " +
                  " INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO " +
                  " INNER JOIN PRODUCTOS P ON P.CODPRODUCTO = OT.CODPRODUCTO " +
                  " INNER JOIN OTPROBLEMASOLUCION OTS ON OT.CODOT = OTS.CODOT " +
                  " INNER JOIN MONEDA M ON OTS.CODMONEDA = M.CODMONEDA " +
                  " WHERE OT.CODEMPRESA = " + empCodigo + " AND OT.CODOT = " + codOrden + " " +
                  " ORDER BY LINEA";
            try
            {
                ds.ReadXml(direccion);
                ser.Abrir(ref sqlc);
                cmd.Connection = sqlc;

                cmd.CommandText = sql;
                dr = cmd.ExecuteReader();

                try
                {
                    // As in ImpOrdenTrabajo, only the first result row fills the header.
                    int bCab = 0;
                    while (dr.Read())
                    {
                        if (bCab == 0)
                        {
                            row = ds.Tables["Cabecera"].NewRow();

                            row["Campo1"] = empDescripcion;
                            row["Campo2"] = dr["FECMOVIMIENTO"];
                            row["Campo3"] = dr["NUMSUCURSAL"];
                            row["Campo4"] = dr["DESSUCURSAL"];
                            row["Campo5"] = dr["NUMCLIENTE"];
                            row["Campo6"] = dr["DESCLIENTE"];
                            row["Campo7"] = dr["TELEFONO"];
                            row["Campo8"] = dr["MARCA"];
                            row["Campo9"] = dr["MODELO"];
                            row["Campo10"] = dr["ESN"];
                            row["Campo11"] = dr["GARANTIA"];
                            row["Campo12"] = dr["NUMCOMPROBANTE"];
                            row["Campo13"] = dr["DESCOMPROBANTE"];
                            row["Campo14"] = dr["INFORMECLIENTE"];
                            row["Campo15"] = dr["CODIGOBARRA"];
                            row["Campo16"] = dr["DESPRODUCTO"];
                            row["Numero1"] = dr["NUMOT"];

                            ds.Tables["Cabecera"].Rows.Add(row);
                            bCab = 1;
                        }

                        // Numero1 to Numero5 hold the line number, VAT percentage, price, quantity
                        // and computed total. Campo2 is the currency code shown beside each line.
                        row = ds.Tables["Detalle"].NewRow();
                        row["Campo1"] = dr["DESCRIPCION"];
                        row["Campo2"] = dr["NUMMONEDA"];
                        row["Numero1"] = dr["LINEA"];
                        row["Numero2"] = dr["PORCENTAJEIVA"];
                        row["Numero3"] = dr["PRECIO"];
                        row["Numero4"] = dr["CANTIDAD"];
                        row["Numero5"] = dr["TOTAL"];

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
            // The returned DataSet is the shared ds field, so the next call to any report method
            // here clears the rows the caller holds.
            return ds;
        }

      
        #endregion

    }
}

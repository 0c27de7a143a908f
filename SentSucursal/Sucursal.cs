/*
 * Stores and reads branch records in a SQL Server database. Insertar, Modificar and Eliminar each
 * open a connection through ser, start a named ReadCommitted transaction, run their SQL on the
 * shared cmd, and write an audit row through auditoria on that same command before committing. On
 * any exception they roll back and return false. DsRecorrerCodigo, DsRecorrerDescripcion and Zona
 * fill reusable DataTables from a query. Every method closes the connection in finally. The
 * connection, command, transaction and tables are instance fields shared by all methods, so calls
 * on one instance must run one at a time.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace SentSucursal
{
    public class Sucursal
    {
        Funcion.Funcion funcion;
        SentAuditoria.Auditoria auditoria;
        BD.ABD ser;
        /// <summary>
        /// The connection, command and transaction are reused across calls; each write method
        /// replaces myTrans and rebinds cmd to it before running SQL.
        /// </summary>
        SqlConnection sqlc;
        SqlCommand cmd;
        SqlTransaction myTrans;
        string sql;

        /// <summary>
        /// Each table is created once and returned as the same object every time; its read method
        /// clears the rows before refilling, so a table a caller got earlier changes on the next
        /// call.
        /// </summary>
        DataTable dtCodigo;
        DataTable dtDescripcion;
        DataTable dtZona;

        SqlDataReader dr;
        SqlDataAdapter da;

        public Sucursal()
        {
            funcion = new Funcion.Funcion();
            auditoria = new SentAuditoria.Auditoria();
            ser = new BD.ABD();
            dtCodigo = new DataTable("CODIGO");
            dtDescripcion = new DataTable("DESCRIPCION");
            dtZona = new DataTable("ZONA");
            cmd = new SqlCommand();
            sqlc = new SqlConnection();
        }

        /// <summary>
        /// Returns true only after the commit. The new key is computed in SQL inside the
        /// transaction as MAX(CODSUCURSAL)+1: with a highest key of 41 the row gets 42, and on an
        /// empty table ISNULL makes it 1.
        /// </summary>
        public bool Insertar(string codigo, string descripcion, string codzona, string direccion, string telefono, long codUsuario, long codEmpresa, string codSucursalPertenece, string horario)
        {
            ser.Abrir(ref sqlc);
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarSucursal");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;

            // A null zone becomes the text "NULL", which the @CODZONA parameter later turns into
            // DBNull, so a caller passing the string "NULL" also stores a database NULL.
            if (codzona == null)
                codzona = "NULL";

            // "0" is the caller's way of saying the branch belongs to no other branch; it becomes
            // the "NULL" marker and then DBNull below.
            if (codSucursalPertenece == "0")
                codSucursalPertenece = "NULL";

            try
            {
                sql = "";
                // The user and company codes are long values written into the SQL text. The other
                // values go in as parameters.
                sql = " DECLARE @CODIGO AS NUMERIC(18) " +
                      " SET @CODIGO = (SELECT ISNULL(MAX(CODSUCURSAL), 0) + 1 FROM SUCURSAL) " +
                      " INSERT INTO SUCURSAL(CODSUCURSAL, NUMSUCURSAL, DESSUCURSAL, " +
                      "                      CODZONA, DIRECCION, TELEFONO, " +
                      "                      CODUSUARIO, CODEMPRESA, FECGRA, CODSUCURSALPERTENECE, HORARIO) " +
                      " VALUES(@CODIGO, @NUMSUCURSAL, @DESSUCURSAL, " +
                      "        @CODZONA, @DIRECCION, @TELEFONO, " +
                      "        " + codUsuario + ", " + codEmpresa + ", GETDATE(), @CODSUCURSALPERTENECE, @HORARIO) ";
                cmd.CommandText = sql;
                // cmd is shared, so leftover parameters from an earlier call must be removed
                // before adding these.
                cmd.Parameters.Clear();
                // Null text arguments are stored as empty strings, not as database NULL.
                cmd.Parameters.AddWithValue("@NUMSUCURSAL", codigo ?? "");
                cmd.Parameters.AddWithValue("@DESSUCURSAL", descripcion ?? "");
                cmd.Parameters.AddWithValue("@CODZONA", codzona == "NULL" ? (object)DBNull.Value : codzona);
                cmd.Parameters.AddWithValue("@DIRECCION", direccion ?? "");
                cmd.Parameters.AddWithValue("@TELEFONO", telefono ?? "");
                cmd.Parameters.AddWithValue("@CODSUCURSALPERTENECE", codSucursalPertenece == "NULL" || codSucursalPertenece == null ? (object)DBNull.Value : codSucursalPertenece);
                cmd.Parameters.AddWithValue("@HORARIO", horario ?? "");
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();

                // The audit runs on the same cmd, so it joins this transaction and is undone with
                // the insert on failure. Parameters were cleared first so the audit call starts
                // with an empty list. The flags 1,0,0 mark an insert; Modificar passes 0,1,0 and
                // Eliminar 0,0,1.
                auditoria.InsertarTabla("Sucursal", codigo, descripcion, 1, 0, 0, codUsuario, codEmpresa, cmd);

                myTrans.Commit();
                return true;
            }
            catch (Exception ex)
            {
                try
                {
                    // Rolls back by the name given to BeginTransaction. If the rollback itself
                    // throws, the method still returns false.
                    myTrans.Rollback("InsertarSucursal");
                }
                catch (Exception ex2)
                {
                    if (myTrans.Connection != null)
                    {
                        return false;
                    }
                }

                return false;
            }
            finally
            {
                // Runs on success and failure alike, leaving cmd without parameters and the
                // connection closed.
                cmd.Parameters.Clear();
                ser.Cerrar(ref sqlc);
            }

        }

        /// <summary>
        /// Updates the row whose key is codigo. NUMSUCURSAL and CODEMPRESA are left unchanged, and
        /// numcodigo is used only for the audit row. The zone and parent rules match Insertar.
        /// </summary>
        public bool Modificar(long codigo, string numcodigo, string descripcion, string codzona, string direccion, string telefono, long codUsuario, long codEmpresa, string codSucursalPertenece, string horario)
        {
            ser.Abrir(ref sqlc);
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarSucursal");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;

            if (codzona == null)
                codzona = "NULL";

            if (codSucursalPertenece == "0")
                codSucursalPertenece = "NULL";

            try
            {
                sql = "";
                sql = " UPDATE SUCURSAL " +
                      " SET DESSUCURSAL = @DESSUCURSAL, " +
                      " CODZONA = @CODZONA, DIRECCION = @DIRECCION, " +
                      " TELEFONO = @TELEFONO, CODUSUARIO = " + codUsuario + ", " +
                      " FECGRA = GETDATE(), CODSUCURSALPERTENECE = @CODSUCURSALPERTENECE, HORARIO = @HORARIO " +
                      " WHERE CODSUCURSAL = " + codigo + " ";
                cmd.CommandText = sql;
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@DESSUCURSAL", descripcion ?? "");
                cmd.Parameters.AddWithValue("@CODZONA", codzona == "NULL" ? (object)DBNull.Value : codzona);
                cmd.Parameters.AddWithValue("@DIRECCION", direccion ?? "");
                cmd.Parameters.AddWithValue("@TELEFONO", telefono ?? "");
                cmd.Parameters.AddWithValue("@CODSUCURSALPERTENECE", codSucursalPertenece == "NULL" || codSucursalPertenece == null ? (object)DBNull.Value : codSucursalPertenece);
                cmd.Parameters.AddWithValue("@HORARIO", horario ?? "");
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();

                auditoria.InsertarTabla("Sucursal", numcodigo, descripcion, 0, 1, 0, codUsuario, codEmpresa, cmd);

                myTrans.Commit();
                return true;
            }
            catch (Exception ex)
            {
                try
                {
                    myTrans.Rollback("ModificarSucursal");
                }
                catch (Exception ex2)
                {
                    if (myTrans.Connection != null)
                    {
                        return false;
                    }
                }
                // Unlike Insertar and Eliminar, a failed update also shows the full exception text
                // in a message box before returning false.
                Microsoft.VisualBasic.Interaction.MsgBox(ex.ToString());
                return false;
            }
            finally
            {
                cmd.Parameters.Clear();
                ser.Cerrar(ref sqlc);
            }

        }

        /// <summary>
        /// Deletes in two steps inside one transaction. Product-branch rows with zero quantity go
        /// first, then the branch row itself. Product rows with a nonzero quantity are not deleted
        /// here. If the branch delete or the audit fails, the first delete is rolled back too.
        /// </summary>
        public bool Eliminar(long codigo, string numcodigo, string descripcion, long codUsuario, long codEmpresa)
        {
            ser.Abrir(ref sqlc);
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarSucursal");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;

            try
            {
                sql = "";
                // The CANTIDAD = 0 condition restricts this delete to stock rows that are empty.
                sql = "DELETE FROM PRODUCTOSUCURSAL WHERE CODSUCURSAL = " + codigo + " AND CANTIDAD = 0";
                cmd.CommandText = sql;
                cmd.ExecuteNonQuery();

                sql = "";
                sql = "DELETE FROM SUCURSAL WHERE CODSUCURSAL = " + codigo + " ";
                cmd.CommandText = sql;
                cmd.ExecuteNonQuery();

                auditoria.InsertarTabla("Sucursal", numcodigo, descripcion, 0, 0, 1, codUsuario, codEmpresa, cmd);

                myTrans.Commit();
                return true;
            }
            catch (Exception ex)
            {
                try
                {
                    myTrans.Rollback("EliminarSucursal");
                }
                catch (Exception ex2)
                {
                    if (myTrans.Connection != null)
                    {
                        return false;
                    }
                }
                return false;
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
        }

        /// <summary>
        /// Although the parameter is named codigo, it is matched against CODEMPRESA, so the result
        /// lists the branch keys of one company. Errors are swallowed silently, and the method
        /// returns whatever rows were filled, possibly none.
        /// </summary>
        public DataTable DsRecorrerCodigo(long codigo)
        {
            dtCodigo.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            sql = "SELECT CODSUCURSAL FROM SUCURSAL WHERE CODEMPRESA = " + codigo + "";

            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;

                da = new SqlDataAdapter(cmd);
                da.Fill(dtCodigo);
            }
            catch (Exception ex)
            {
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dtCodigo;
        }

        public DataTable DsRecorrerDescripcion(long codigo)
        {
            dtDescripcion.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            // Returns at most one row for the branch key. The self-join on SUCURSAL SP resolves
            // the parent branch's number and name. ISNULL fills the gaps: no zone gives CODZONA 0
            // and DESZONA ' ', and no parent gives CODSUCURSALPERTENECE 0 with empty text. This
            // matches the "0" that Insertar and Modificar read as no parent.
            sql = " SELECT " +
                  " RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, " +
                  " ISNULL(S.CODZONA,0) AS CODZONA, ISNULL(RTRIM(Z.DESZONA),' ') AS DESZONA, " +
                  " RTRIM(S.DIRECCION) AS DIRECCION, RTRIM(S.TELEFONO) AS TELEFONO, " +
                  " ISNULL(SP.CODSUCURSAL, 0) AS CODSUCURSALPERTENECE, " +
                  " ISNULL(RTRIM(SP.NUMSUCURSAL), '') AS NUMSUCURSALPERTENECE, " +
                  " ISNULL(RTRIM(SP.DESSUCURSAL), '') AS DESSUCURSALPERTENECE, " +
                  " ISNULL(RTRIM(S.HORARIO), '') AS HORARIO " +
                  " FROM SUCURSAL S " +
                  " LEFT OUTER JOIN ZONA Z ON S.CODZONA = Z.CODZONA " +
                  " LEFT OUTER JOIN SUCURSAL SP ON SP.CODSUCURSAL = S.CODSUCURSALPERTENECE " +
                  " WHERE S.CODSUCURSAL = " + codigo + " ";

            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;

                da = new SqlDataAdapter(cmd);
                da.Fill(dtDescripcion);
            }
            catch (Exception ex)
            {
                // A failed query shows the exception in a message box, and the table is returned
                // empty.
                Microsoft.VisualBasic.Interaction.MsgBox(ex.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dtDescripcion;
        }

        public DataTable Zona(long codEmpresa)
        {
            dtZona.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            // Builds each zone's label as zone / country / department / city, with every part
            // trimmed, and orders the list by zone name. Because of the inner joins, a zone is
            // listed only if its city, department and country rows all exist.
            sql = "SELECT (RTRIM(Z.DESZONA)+' / '+RTRIM(P.DESPAIS)+' / '+RTRIM(D.DESDEPARTAMENTO)+' / '+RTRIM(C.DESCIUDAD)) AS DESCRIPCION, Z.CODZONA AS CODIGO FROM ZONA Z INNER JOIN CIUDAD C ON Z.CODCIUDAD = C.CODCIUDAD INNER JOIN DEPARTAMENTO D ON C.CODDEPARTAMENTO = D.CODDEPARTAMENTO  INNER JOIN PAIS P ON D.CODPAIS = P.CODPAIS LEFT OUTER JOIN SUCURSAL SP ON SP.CODSUCURSAL = CODSUCURSALPERTENECE WHERE Z.CODEMPRESA = " + codEmpresa + " ORDER BY Z.DESZONA";
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;

                da = new SqlDataAdapter(cmd);
                da.Fill(dtZona);
            }
            catch (Exception ex)
            {
                // A failed query shows the exception in a message box, and the table is returned
                // empty.
                Microsoft.VisualBasic.Interaction.MsgBox(ex.ToString());
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
            return dtZona;
        }

    }
}

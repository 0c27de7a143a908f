/*
 * Keeps the MOTIVO_FALLA table's rows (a number, a description, user, company and timestamp)
 * through insert, update, delete and two lookup queries. Each write opens the connection through
 * ser, runs its statement and then auditoria.InsertarTabla inside one ReadCommitted transaction,
 * commits, and closes the connection in finally. The fields sqlc, cmd, myTrans and sql are shared
 * by every method, so calls on one instance must not overlap. The lookups fill reused DataTable
 * fields and return those same instances.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using Microsoft.VisualBasic;

namespace sentTipoCliente
{
    public class sentMotivoFalla
    {

        Funcion.Funcion funcion;
        SentAuditoria.Auditoria auditoria;
        BD.ABD ser;
        SqlConnection sqlc;
        SqlCommand cmd;
        /// <summary>
        /// Replaced by each write method; rollback and commit always act on the transaction begun
        /// in that same call.
        /// </summary>
        SqlTransaction myTrans;
        string sql;

        /// <summary>
        /// Created once and refilled on each lookup, so a caller holding an earlier result sees it
        /// change.
        /// </summary>
        DataTable dtCodigo;
        DataTable dtDescripcion;

        SqlDataReader dr;
        SqlDataAdapter da;

        public sentMotivoFalla()
        {
            funcion = new Funcion.Funcion();
            auditoria = new SentAuditoria.Auditoria();
            ser = new BD.ABD();
            dtCodigo = new DataTable("CODIGO");
            dtDescripcion = new DataTable("DESCRIPCION");
            cmd = new SqlCommand();
            sqlc = new SqlConnection();

        }

        public Boolean Insertar(string codigo,
                                string descripcion,
                                long codUsuario,
                                long codEmpresa,
                                string RUC = "",
                                string DIRECCION = "",
                                string TELEFONO = "")
        {
            // BeginTransaction is called straight after Abrir, so the connection must be open once
            // Abrir returns.
            ser.Abrir(ref sqlc);
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarMotivoFalla");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;

            try
            {
                sql = "";
                // The new key is the current maximum plus one, with ISNULL giving 0 on an empty
                // table: an empty table gets 1, and a maximum of 7 gives 8. The user and company
                // numbers are written into the text, while the number and description go in as
                // parameters.
                sql = "DECLARE @CODIGO AS NUMERIC(18) " +
                      "SET @CODIGO = (SELECT ISNULL(MAX(CODMOTIVO_FALLA), 0) + 1 FROM MOTIVO_FALLA) " +
                      "INSERT INTO MOTIVO_FALLA(CODMOTIVO_FALLA, NUMMOTIVO_FALLA, DESMOTIVO_FALLA, CODUSUARIO, CODEMPRESA, FECGRA) " +
                      "VALUES(@CODIGO, @NUMMOTIVO_FALLA, " +
                      "@DESMOTIVO_FALLA, " +
                      codUsuario + ", " +
                      codEmpresa + ", GETDATE())";

                cmd.CommandText = sql;
                // cmd is shared, so parameters left from an earlier call are removed before this
                // statement's own are added.
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@NUMMOTIVO_FALLA", codigo ?? "");
                cmd.Parameters.AddWithValue("@DESMOTIVO_FALLA", descripcion ?? "");
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();

                // The audit call gets the same command, which still carries this transaction, and
                // the insert passes 1 in the first of its three flag positions. Commit is reached
                // only if the audit call returns without throwing.
                auditoria.InsertarTabla("Motivo Falla", codigo, descripcion, 1, 0, 0, codUsuario, codEmpresa, cmd);
                myTrans.Commit();
                return true;
            }
            catch (Exception ex)
            {
                // If the rollback itself throws, the method still returns false, whatever the
                // connection's state.
                try
                {
                    myTrans.Rollback("InsertarMotivoFalla");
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

        public Boolean Modificar(long codigo,
                                 string numcodigo,
                                 string descripcion,
                                 long codUsuario,
                                 long codEmpresa)
        {
            ser.Abrir(ref sqlc);
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarMotivoFalla");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;

            try
            {
                sql = "";
                // Only the description, user and timestamp change. The number and company stay as
                // stored, and numcodigo is used only for the audit record.
                sql = "UPDATE MOTIVO_FALLA SET " +
                      "DESMOTIVO_FALLA = @DESMOTIVO_FALLA, " +
                      "CODUSUARIO = " + codUsuario + ", FECGRA = GETDATE() " +
                      "WHERE CODMOTIVO_FALLA = " + codigo;

                cmd.CommandText = sql;
                cmd.Parameters.Clear();
                cmd.Parameters.AddWithValue("@DESMOTIVO_FALLA", descripcion ?? "");
                cmd.ExecuteNonQuery();
                cmd.Parameters.Clear();

                // Marks the audit entry with 1 in the second flag position.
                auditoria.InsertarTabla("Motivo Falla", numcodigo, descripcion, 0, 1, 0, codUsuario, codEmpresa, cmd);
                myTrans.Commit();
                return true;
            }
            catch (Exception ex)
            {
                try
                {
                    myTrans.Rollback("ModificarMotivoFalla");
                }
                catch (Exception ex2)
                {
                    if (myTrans.Connection != null)
                    {
                        return false;
                    }
                }

                // Of the three writes, only this one shows the exception text to the user; the
                // other two return false silently.
                Interaction.MsgBox(ex.ToString());
                return false;
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }
        }

        public Boolean Eliminar(long codigo,
                                string numcodigo,
                                string descripcion,
                                long codUsuario,
                                long codEmpresa)
        {
            ser.Abrir(ref sqlc);
            myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarMotivoFalla");
            cmd.Connection = sqlc;
            cmd.Transaction = myTrans;

            try
            {
                sql = "";
                // Uses no parameters, so the command keeps none set for this statement.
                sql = "DELETE FROM MOTIVO_FALLA " +
                      "WHERE CODMOTIVO_FALLA = " + codigo + " ";

                cmd.CommandText = sql;
                cmd.ExecuteNonQuery();

                // Marks the audit entry with 1 in the third flag position, using the number and
                // description the caller passes, since the row is already gone.
                auditoria.InsertarTabla("Motivo Falla", numcodigo, descripcion, 0, 0, 1, codUsuario, codEmpresa, cmd);
                myTrans.Commit();
                return true;
            }
            catch (Exception ex)
            {
                try
                {
                    myTrans.Rollback("EliminarMotivoFalla");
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

        public DataTable DsRecorrerCodigo(long codigo)
        {
            // Clears rows from the previous call, because Fill would otherwise append to them.
            dtCodigo.Rows.Clear();
            ser.Abrir(ref sqlc);
            sql = "";
            // The argument is matched against CODEMPRESA, so this returns every reason key for one
            // company, not a single row.
            sql = "SELECT CODMOTIVO_FALLA FROM MOTIVO_FALLA " +
                  "WHERE CODEMPRESA = " + codigo;

            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                // Any exception is swallowed, and the caller then gets the cleared table, empty or
                // partly filled.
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
            // RTRIM removes trailing spaces that fixed-width columns pad onto the stored values.
            // Here the argument is the row key, so at most the row with that key is returned.
            sql = "SELECT RTRIM(NUMMOTIVO_FALLA) AS  NUMMOTIVO_FALLA, RTRIM(DESMOTIVO_FALLA) AS DESMOTIVO_FALLA " +
                  "FROM MOTIVO_FALLA " +
                  "WHERE CODMOTIVO_FALLA = " + codigo;
            try
            {
                cmd.Connection = sqlc;
                cmd.CommandText = sql;
                da = new SqlDataAdapter(cmd);
                da.Fill(dtDescripcion);
            }
            catch (Exception ex)
            {
            }
            finally
            {
                ser.Cerrar(ref sqlc);
            }

            return dtDescripcion;
        }
    }
}

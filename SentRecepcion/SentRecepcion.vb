Option Strict Off
#Region "imports"
Imports System
Imports System.Data.SqlClient
Imports System.Data
Imports System.Globalization
#End Region

''' <summary>
''' Receptions of equipment (OTRECEPCION and its lines OTRECEPCIONDETALLE). The number of a new
''' reception is ULTIMO + 1 of the DETPC row of the company, branch, PC and voucher type, and that row
''' is advanced in the same transaction. Every change writes its audit row in that transaction too.
''' One instance runs one call at a time: the command, connection and transaction are shared.
''' </summary>
Public Class SentRecepcion
    ''' <summary>
    ''' Gives the audit description, the branch name and the field lookups; these calls are made
    ''' before the transaction opens and do not go through cmd.
    ''' </summary>
    Private objFuncion As New Global.Funcion.Funcion()
    Private objAuditoria As New Global.SentAuditoria.Auditoria()
    Private ser As New Global.BD.ABD
    ''' <summary>
    ''' Shared by every write method; each call sets its connection, transaction and text, and
    ''' leaves its parameter collection empty when it returns.
    ''' </summary>
    Private cmd As New SqlCommand
    Private sqlc As New SqlConnection
    Private myTrans As SqlTransaction
    Private sql As String
    ''' <summary>
    ''' A class field, so Deshacer can close a reader that was left open when an exception was
    ''' thrown.
    ''' </summary>
    Dim dr As SqlDataReader
    ''' <summary>
    ''' The loop counter of Lineas, kept as a class field.
    ''' </summary>
    Dim i As Integer

    ''' <summary>
    ''' Inserts a reception with its lines. Returns False, with nothing stored, when any step fails.
    ''' </summary>
    Public Function Insertar(codTecnico As Int64, codCliente As Int64, fechaRecepcion As String,
                             ByVal detalle As DataTable, ip As String, codSucursal As Int64,
                             codComprobante As Int64, codUsuario As Int64, codEmpresa As Int64,
                             contacto As String) As Boolean
        ' Stays empty if the batch returns no row, and the audit row then gets an empty number.
        Dim numero As String = ""
        Dim descripcion As String = DescripcionAuditoria(codComprobante, codCliente, codTecnico, codEmpresa)
        Dim sucursal As String = objFuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codSucursal, codEmpresa)
        ' The connection has to be open before BeginTransaction is called on it.
        ser.Abrir(sqlc)
        ' The transaction is named so that Deshacer can roll it back by the same name.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarRecepcion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        ' The result stays True unless the Catch returns the False from Deshacer.
        Insertar = True
        Try
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Cabecera, detalle y numeracion en un solo lote 
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            sql = "DECLARE @CODIGO AS INTEGER, @NUMERO INTEGER " &
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODRECEPCION),0) + 1 FROM OTRECEPCION) " &
                  "SET @NUMERO = (SELECT ISNULL(D.ULTIMO+1,1) FROM DETPC D " &
                                 "WHERE D.CODEMPRESA = @CODEMPRESA AND D.CODSUCURSAL = @CODSUCURSAL " &
                                   "AND D.IP = @IP AND D.CODCOMPROBANTE = @CODCOMPROBANTE) " &
                  "INSERT INTO OTRECEPCION(CODRECEPCION, NUMRECEPCION, CODCOMPROBANTE, CODSUCURSAL, " &
                         "CODTECNICO, CODCLIENTE, FECHARECEPCION, CONTACTO, CODUSUARIO, CODEMPRESA, FECGRA) " &
                  "VALUES(@CODIGO, @NUMERO, @CODCOMPROBANTE, @CODSUCURSAL, @CODTECNICO, @CODCLIENTE, " &
                         "@FECHARECEPCION, @CONTACTO, @CODUSUARIO, @CODEMPRESA, GETDATE()) " & vbNewLine &
                  Lineas(detalle) &
                  "UPDATE DETPC SET ULTIMO = @NUMERO " &
                   "WHERE IP = @IP AND CODEMPRESA = @CODEMPRESA AND CODSUCURSAL = @CODSUCURSAL " &
                     "AND CODCOMPROBANTE = @CODCOMPROBANTE " & vbNewLine &
                  "SELECT @CODIGO AS CODIGO, @NUMERO AS NUMERO"
            ' Lineas has already run while the string was built and added the line parameters.
            ' Both keys are computed inside the batch. @CODIGO is MAX(CODRECEPCION)+1 over the
            ' whole table, for every company. @NUMERO comes from the DETPC row, and is 1 when that
            ' row's ULTIMO is NULL. For example, ULTIMO = 41 gives reception number 42, and the
            ' UPDATE then stores 42. The final SELECT is the only statement that returns a row.
            cmd.CommandText = sql
            ' Parameters are matched by name, so it does not matter that they are added after the
            ' line parameters.
            Cabecera(codTecnico, codCliente, fechaRecepcion, contacto, codUsuario, codEmpresa)
            ' A Nothing ip goes as an empty string.
            cmd.Parameters.AddWithValue("@IP", If(ip, ""))
            cmd.Parameters.AddWithValue("@CODSUCURSAL", codSucursal)
            cmd.Parameters.AddWithValue("@CODCOMPROBANTE", codComprobante)
            dr = cmd.ExecuteReader()
            ' The concatenation with "" turns the value into text.
            If dr.Read() Then numero = "" & dr("NUMERO")
            ' The reader must be closed before the audit runs cmd again on the same connection.
            dr.Close()
            ' The audit call receives cmd with an empty parameter collection.
            cmd.Parameters.Clear()

            ' The audit goes through the same cmd, so it runs inside myTrans. The three flags 1,
            ' 0, 0 mark an insert; Modificar sends 0, 1, 0 and Eliminar sends 0, 0, 1. The date is
            ' formatted with the invariant culture so that the separator is always "/".
            objAuditoria.InsertarMovimiento("Recepción", sucursal, descripcion, numero, "", "", "", fechaRecepcion,
                                            Now.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), "", "", detalle.Rows.Count, 1, 0, 0,
                                            codUsuario, codEmpresa, cmd)
            ' Commit runs only after the audit succeeds. A failure at any step rolls back the
            ' header, the lines, DETPC and the audit row together.
            myTrans.Commit()
        Catch ex As Exception
            Return Deshacer("InsertarRecepcion", ex)
        Finally
            ' The parameters are cleared again here, for the case where an exception left them in
            ' the collection.
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Rewrites technician, client, date and contact of a reception and replaces its lines. The
    ''' branch, voucher type and number stay as stored.
    ''' </summary>
    Public Function Modificar(codigo As Int64, numero As String, codTecnico As Int64, codCliente As Int64,
                              fechaRecepcion As String, ByVal detalle As DataTable, ip As String,
                              codSucursal As Int64, codComprobante As Int64, codUsuario As Int64,
                              codEmpresa As Int64, contacto As String) As Boolean
        Dim descripcion As String = DescripcionAuditoria(codComprobante, codCliente, codTecnico, codEmpresa)
        Dim sucursal As String = objFuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codSucursal, codEmpresa)
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarRecepcion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Modificar = True
        Try
            ' The lines are replaced as a whole: they are deleted and inserted again, so LINEA is
            ' again 1..n afterwards. Here @CODIGO is the existing key of the reception.
            sql = "UPDATE OTRECEPCION SET CODTECNICO = @CODTECNICO, CODCLIENTE = @CODCLIENTE, " &
                         "FECHARECEPCION = @FECHARECEPCION, CONTACTO = @CONTACTO, CODUSUARIO = @CODUSUARIO " &
                   "WHERE CODRECEPCION = @CODIGO " & vbNewLine &
                  "DELETE FROM OTRECEPCIONDETALLE WHERE CODRECEPCION = @CODIGO " & vbNewLine &
                  Lineas(detalle)
            cmd.CommandText = sql
            ' Cabecera also adds @CODEMPRESA, which this batch does not reference.
            Cabecera(codTecnico, codCliente, fechaRecepcion, contacto, codUsuario, codEmpresa)
            cmd.Parameters.AddWithValue("@CODIGO", codigo)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            ' The number is the one the caller passed in.
            objAuditoria.InsertarMovimiento("Recepción", sucursal, descripcion, numero, "", "", "", fechaRecepcion,
                                            Now.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), "", "", detalle.Rows.Count, 0, 1, 0,
                                            codUsuario, codEmpresa, cmd)
            myTrans.Commit()
        Catch ex As Exception
            Return Deshacer("ModificarRecepcion", ex)
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Deletes a reception and its lines; the audit row keeps its number.
    ''' </summary>
    Public Function Eliminar(codigo As Int64, codTecnico As Int64, codCliente As Int64,
                             fechaRecepcion As String, ByVal detalle As DataTable, ip As String,
                             codSucursal As Int64, codComprobante As Int64, codUsuario As Int64,
                             codEmpresa As Int64) As Boolean
        Dim descripcion As String = DescripcionAuditoria(codComprobante, codCliente, codTecnico, codEmpresa)
        Dim sucursal As String = objFuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codSucursal, codEmpresa)
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarRecepcion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Eliminar = True
        Try
            ' This one parameter serves both the SELECT and the DELETE batch.
            cmd.Parameters.AddWithValue("@CODIGO", codigo)
            cmd.CommandText = "SELECT NUMRECEPCION FROM OTRECEPCION WHERE CODRECEPCION = @CODIGO"
            ' The number is read before the delete so the audit row can keep it; a missing row
            ' gives "".
            Dim numero As String = "" & cmd.ExecuteScalar()
            ' The lines are deleted before their header, in the same transaction.
            cmd.CommandText = "DELETE FROM OTRECEPCIONDETALLE WHERE CODRECEPCION = @CODIGO " & vbNewLine &
                              "DELETE FROM OTRECEPCION WHERE CODRECEPCION = @CODIGO"
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            ' detalle is only used here for its row count.
            objAuditoria.InsertarMovimiento("Recepción", sucursal, descripcion, numero, "", "", "", fechaRecepcion,
                                            Now.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), "", "", detalle.Rows.Count, 0, 0, 1,
                                            codUsuario, codEmpresa, cmd)
            myTrans.Commit()
        Catch ex As Exception
            Return Deshacer("EliminarRecepcion", ex)
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' The company's receptions, oldest first, so a new one is the last.
    ''' </summary>
    Public Function DsRecorrerCodigo(codEmpresa As Int64) As DataTable
        ' Here @P0 is the company code, not a reception code.
        Return Leer("CODIGO", "SELECT CODRECEPCION FROM OTRECEPCION WHERE CODEMPRESA = @P0 ORDER BY CODRECEPCION", codEmpresa)
    End Function

    ''' <summary>
    ''' The header of one reception with the numbers and descriptions of its codes; dates dd/mm/yyyy.
    ''' </summary>
    Public Function DsRecorrerDescripcion(codigo As Int64) As DataTable
        ' Because of the inner joins, a reception whose voucher type, branch, technician or client
        ' row is missing returns no row. The client is shown as surname, a space, then name. A
        ' NULL telephone or contact comes back as ''.
        sql = " SELECT R.CODRECEPCION, R.CODCOMPROBANTE, RTRIM(TC.NUMTIPOCOMPRO) AS NUMTIPOCOMPRO, " & vbNewLine &
              " RTRIM(TC.DESCOMPROBANTE) AS DESCOMPROBANTE, R.CODSUCURSAL, RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, " & vbNewLine &
              " RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, R.NUMRECEPCION, CONVERT(VARCHAR(10),R.FECHARECEPCION,103) AS FECHARECEPCION, " & vbNewLine &
              " R.CODTECNICO, RTRIM(T.NUMTECNICO) AS NUMTECNICO, RTRIM(T.DESTECNICO) AS DESTECNICO, " & vbNewLine &
              " R.CODCLIENTE, RTRIM(C.NUMCLIENTE) AS NUMCLIENTE, RTRIM(C.APELLIDO) + ' ' + RTRIM(C.NOMBRE) AS DESCLIENTE, " & vbNewLine &
              " ISNULL(RTRIM(C.TELEFONO), '') AS TELEFONO, ISNULL(RTRIM(R.CONTACTO), '') AS CONTACTO " & vbNewLine &
              " FROM OTRECEPCION R " & vbNewLine &
              " INNER JOIN TIPOCOMPROBANTE TC ON TC.CODCOMPROBANTE = R.CODCOMPROBANTE " & vbNewLine &
              " INNER JOIN SUCURSAL S ON S.CODSUCURSAL = R.CODSUCURSAL " & vbNewLine &
              " INNER JOIN OTTECNICO T ON T.CODTECNICO = R.CODTECNICO " & vbNewLine &
              " INNER JOIN CLIENTES C ON C.CODCLIENTE = R.CODCLIENTE " & vbNewLine &
              " WHERE R.CODRECEPCION = @P0"
        Return Leer("DESCRIPCION", sql, codigo)
    End Function

    ''' <summary>
    ''' The lines of one reception in their order.
    ''' </summary>
    Public Function DsRecorrerDetalle(codigo As Int64) As DataTable
        ' ORDER BY LINEA gives back the order that Lineas wrote. The inner join drops any line
        ' whose product is not in PRODUCTOS.
        sql = " SELECT RD.CODPRODUCTO, RTRIM(P.CODIGOBARRA) AS CODIGOBARRA, RTRIM(P.DESPRODUCTO) AS DESPRODUCTO, " & vbNewLine &
              " RD.CANTIDAD, ISNULL(RD.FALLA, '') AS FALLA, ISNULL(RD.OBSERVACION, '') AS OBSERVACION " & vbNewLine &
              " FROM OTRECEPCIONDETALLE RD " & vbNewLine &
              " INNER JOIN PRODUCTOS P ON P.CODPRODUCTO = RD.CODPRODUCTO " & vbNewLine &
              " WHERE RD.CODRECEPCION = @P0 ORDER BY RD.LINEA"
        Return Leer("DETALLE", sql, codigo)
    End Function

    '================================================================================
    ' Auxiliares
    '================================================================================

    ''' <summary>
    ''' The header values shared by Insertar and Modificar.
    ''' </summary>
    Private Sub Cabecera(codTecnico As Int64, codCliente As Int64, fechaRecepcion As String, contacto As String,
                         codUsuario As Int64, codEmpresa As Int64)
        cmd.Parameters.AddWithValue("@CODTECNICO", codTecnico)
        cmd.Parameters.AddWithValue("@CODCLIENTE", codCliente)
        ' A Nothing date or contact goes as an empty string.
        cmd.Parameters.AddWithValue("@FECHARECEPCION", If(fechaRecepcion, ""))
        cmd.Parameters.AddWithValue("@CONTACTO", If(contacto, ""))
        cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
        cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
    End Sub

    ''' <summary>
    ''' One INSERT per line of detalle for the reception @CODIGO, numbered 1..n. CANTIDAD is the text
    ''' of the quantity box, in the program's culture.
    ''' </summary>
    Private Function Lineas(ByVal detalle As DataTable) As String
        ' An empty detalle gives no INSERTs, so the header is stored without lines.
        Lineas = ""
        For i = 0 To detalle.Rows.Count - 1
            ' Suffixing each parameter name with the row index keeps the names distinct inside one
            ' batch. For example, row 0 inserts LINEA 1 with @CODPRODUCTO0, @CANTIDAD0, @FALLA0
            ' and @OBSERVACION0.
            Lineas &= "INSERT INTO OTRECEPCIONDETALLE(CODRECEPCION, LINEA, CODPRODUCTO, CANTIDAD, FALLA, OBSERVACION) " &
                      "VALUES(@CODIGO, " & i + 1 & ", @CODPRODUCTO" & i & ", @CANTIDAD" & i & ", @FALLA" & i & ", @OBSERVACION" & i & ")" & vbNewLine
            cmd.Parameters.AddWithValue("@CODPRODUCTO" & i, detalle.Rows(i).Item("CODPRODUCTO"))
            ' In a culture with a decimal comma, the text "1,5" is stored as 1.5. Text that does
            ' not parse throws; since Lineas is called inside the Try, the whole operation then
            ' rolls back.
            cmd.Parameters.AddWithValue("@CANTIDAD" & i, Decimal.Parse(CStr(detalle.Rows(i).Item("CANTIDAD")), NumberStyles.Number, CultureInfo.CurrentCulture))
            ' Concatenating with "" turns a DBNull into an empty string.
            cmd.Parameters.AddWithValue("@FALLA" & i, "" & detalle.Rows(i).Item("FALLA"))
            cmd.Parameters.AddWithValue("@OBSERVACION" & i, "" & detalle.Rows(i).Item("OBSERVACION"))
        Next
    End Function

    ''' <summary>
    ''' The audit description: voucher type, client and reception technician.
    ''' </summary>
    Private Function DescripcionAuditoria(codComprobante As Int64, codCliente As Int64, codTecnico As Int64, codEmpresa As Int64) As String
        ' Result shape: "<voucher type> Cliente = <surname name> Recibido por = <technician>".
        Return objFuncion.Descripcion_Tabla("DESCOMPROBANTE", "TIPOCOMPROBANTE", "CODCOMPROBANTE", codComprobante, codEmpresa) &
               " Cliente = " & objFuncion.Descripcion_Tabla("RTRIM(APELLIDO)+' '+RTRIM(NOMBRE)", "CLIENTES", "CODCLIENTE", codCliente, codEmpresa) &
               " Recibido por = " & objFuncion.Descripcion_Tabla("DESTECNICO", "OTTECNICO", "CODTECNICO", codTecnico, codEmpresa)
    End Function

    ''' <summary>
    ''' An open reader has to be closed before the connection can run the rollback. Any exception
    ''' thrown while closing, rolling back or showing the message is swallowed, so the method
    ''' returns False on every path.
    ''' </summary>
    Private Function Deshacer(nombre As String, ex As Exception) As Boolean
        Try
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            myTrans.Rollback(nombre)
            MsgBox(ex.ToString)
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The rows of consulta with @P0 = codigo, through Funcion.Consultar, in a table of that name. A
    ''' failure is shown and the table comes back empty.
    ''' </summary>
    Private Function Leer(ByVal nombre As String, consulta As String, codigo As Int64) As DataTable
        Try
            Dim tabla As DataTable = objFuncion.Consultar(consulta, codigo).Tables(0)
            ' Each query's table carries its own name, such as CODIGO, DESCRIPCION or DETALLE.
            tabla.TableName = nombre
            Return tabla
        Catch ex As Exception
            MsgBox(ex.ToString)
            ' The caller gets a table with that name and no columns or rows.
            Return New DataTable(nombre)
        End Try
    End Function
End Class

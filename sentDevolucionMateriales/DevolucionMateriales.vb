Option Strict Off
#Region "imports"
Imports System
Imports System.Data.SqlClient
Imports System.Data
Imports System.Globalization
#End Region

''' <summary>
''' Returns of materials against a material order of a work order (OTDEVOLUCIONCABECERA and its
''' lines OTDEVOLUCIONDETALLE). The number of a new return is ULTIMO + 1 of the DETPC row of the
''' company, branch, PC and voucher type, advanced in the same transaction. Every change writes its
''' audit row in that transaction too. One instance runs one call at a time.
''' </summary>
Public Class DevolucionMateriales
    Private objFuncion As New Global.Funcion.Funcion()
    Private objAuditoria As New Global.SentAuditoria.Auditoria()
    Private ser As New Global.BD.ABD
    ''' <summary>
    ''' This command and connection are shared by every method. Each call adds its parameters, runs,
    ''' and clears them, and Finally clears them again, so the next call starts with none.
    ''' </summary>
    Private cmd As New SqlCommand
    Private sqlc As New SqlConnection
    ''' <summary>
    ''' This is the transaction of the call in progress. Deshacer rolls it back by the name given to
    ''' BeginTransaction.
    ''' </summary>
    Private myTrans As SqlTransaction
    Private sql As String
    ''' <summary>
    ''' The reader is a field so that Deshacer can close one left open when Insertar fails between
    ''' ExecuteReader and Close.
    ''' </summary>
    Dim dr As SqlDataReader
    ''' <summary>
    ''' Lineas uses this as its row counter and as the suffix of each line's parameter names.
    ''' </summary>
    Dim i As Integer

    ''' <summary>
    ''' Inserts a return with its lines. The rates come as SQL text (1234.50), the line amounts as
    ''' the text of the form's boxes. observacion is kept with the return and in the audit row.
    ''' </summary>
    Public Function Insertar(fechaMovimiento As String, codOtPedido As Int64, codMoneda As Int64,
                             cotizacion1 As String, cotizacion2 As String, ByVal detalle As DataTable,
                             ip As String, codSucursal As Int64, codComprobante As Int64,
                             codUsuario As Int64, codEmpresa As Int64, observacion As String) As Boolean
        Dim numero As String = ""
        ' Both descriptions are read before the connection is opened and the transaction begins.
        Dim descripcion As String = DescripcionAuditoria(codComprobante, codOtPedido, codEmpresa)
        Dim sucursal As String = objFuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codSucursal, codEmpresa)
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarDevolucion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        ' This stays True unless the Catch returns Deshacer's False.
        Insertar = True
        Try
            ' One batch does all the work. The new code is the highest CODOTDEVOLUCION of the
            ' whole table plus one, across all companies. The number is ULTIMO + 1 of the DETPC
            ' row: with ULTIMO 41, the return gets 42 and ULTIMO is set to 42. A DETPC row whose
            ' ULTIMO is NULL gives number 1. The final SELECT hands the code and number back to
            ' the reader.
            sql = "DECLARE @CODIGO AS INTEGER, @NUMERO INTEGER " &
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODOTDEVOLUCION),0) + 1 FROM OTDEVOLUCIONCABECERA) " &
                  "SET @NUMERO = (SELECT ISNULL(D.ULTIMO+1,1) FROM DETPC D " &
                                 "WHERE D.CODEMPRESA = @CODEMPRESA AND D.CODSUCURSAL = @CODSUCURSAL " &
                                   "AND D.IP = @IP AND D.CODCOMPROBANTE = @CODCOMPROBANTE) " &
                  "INSERT INTO OTDEVOLUCIONCABECERA(CODOTDEVOLUCION, NUMOTDEVOLUCION, CODCOMPROBANTE, CODSUCURSAL, " &
                         "CODOTPEDIDO, FECHAMOVIMIENTO, CODMONEDA, COTIZACION1, COTIZACION2, OBSERVACION, CODUSUARIO, CODEMPRESA, FECGRA) " &
                  "VALUES(@CODIGO, @NUMERO, @CODCOMPROBANTE, @CODSUCURSAL, @CODOTPEDIDO, @FECHAMOVIMIENTO, " &
                         "@CODMONEDA, @COTIZACION1, @COTIZACION2, @OBSERVACION, @CODUSUARIO, @CODEMPRESA, GETDATE()) " & vbNewLine &
                  Lineas(detalle) &
                  "UPDATE DETPC SET ULTIMO = @NUMERO " &
                   "WHERE IP = @IP AND CODEMPRESA = @CODEMPRESA AND CODSUCURSAL = @CODSUCURSAL " &
                     "AND CODCOMPROBANTE = @CODCOMPROBANTE " & vbNewLine &
                  "SELECT @CODIGO AS CODIGO, @NUMERO AS NUMERO"
            cmd.CommandText = sql
            ' Lineas already ran while sql was being built, so the line parameters are on cmd
            ' before the header ones. All of them must be in place before the batch executes.
            Cabecera(fechaMovimiento, codOtPedido, codMoneda, cotizacion1, cotizacion2, observacion, codUsuario, codEmpresa)
            cmd.Parameters.AddWithValue("@IP", If(ip, ""))
            cmd.Parameters.AddWithValue("@CODSUCURSAL", codSucursal)
            cmd.Parameters.AddWithValue("@CODCOMPROBANTE", codComprobante)
            ' ExecuteReader is used to read the final SELECT. The number comes back as text, and
            ' stays empty if no row is read.
            dr = cmd.ExecuteReader()
            If dr.Read() Then numero = "" & dr("NUMERO")
            ' The reader must be closed before cmd runs again on this connection for the audit
            ' row.
            dr.Close()
            cmd.Parameters.Clear()

            ' The audit row goes through the same cmd, so it sits inside the transaction and is
            ' undone with the return. The three flags after the line count are 1, 0, 0 here, 0, 1,
            ' 0 in Modificar and 0, 0, 1 in Eliminar. The invariant dd/MM/yyyy always gives '/' as
            ' separator.
            objAuditoria.InsertarMovimiento("Devolución de Materiales", sucursal, descripcion, numero, If(observacion, ""), "", "",
                                            fechaMovimiento, Now.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), "", "", detalle.Rows.Count, 1, 0, 0,
                                            codUsuario, codEmpresa, cmd)
            ' The commit comes only after the audit row, so a failing audit undoes the return as
            ' well.
            myTrans.Commit()
        Catch ex As Exception
            ' Returning from the Catch still runs Finally, which clears the parameters and closes
            ' the connection.
            Return Deshacer("InsertarDevolucion", ex)
        Finally
            ' The parameters are cleared again here because a failure can leave the half-run
            ' batch's parameters on cmd.
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Rewrites date, order, currency and rates of a return and replaces its lines. The branch,
    ''' voucher type and number stay as stored.
    ''' </summary>
    Public Function Modificar(codigo As Int64, numero As String, codComprobante As Int64, fechaMovimiento As String,
                              codOtPedido As Int64, codMoneda As Int64, cotizacion1 As String, cotizacion2 As String,
                              ByVal detalle As DataTable, codSucursal As Int64, codUsuario As Int64,
                              codEmpresa As Int64, observacion As String) As Boolean
        Dim descripcion As String = DescripcionAuditoria(codComprobante, codOtPedido, codEmpresa)
        Dim sucursal As String = objFuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codSucursal, codEmpresa)
        ' The connection opens only after the descriptions are read, just as in Insertar.
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarDevolucion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Modificar = True
        Try
            ' The header is rewritten, then all its lines are deleted and inserted anew, numbered
            ' from 1. Lines missing from detalle are gone, and LINEA follows the row order of
            ' detalle. CODSUCURSAL, CODCOMPROBANTE and NUMOTDEVOLUCION are not in the SET, and
            ' DETPC is not touched.
            sql = "UPDATE OTDEVOLUCIONCABECERA SET FECHAMOVIMIENTO = @FECHAMOVIMIENTO, CODOTPEDIDO = @CODOTPEDIDO, " &
                         "CODMONEDA = @CODMONEDA, COTIZACION1 = @COTIZACION1, COTIZACION2 = @COTIZACION2, " &
                         "OBSERVACION = @OBSERVACION, CODUSUARIO = @CODUSUARIO " &
                   "WHERE CODOTDEVOLUCION = @CODIGO " & vbNewLine &
                  "DELETE FROM OTDEVOLUCIONDETALLE WHERE CODOTDEVOLUCION = @CODIGO " & vbNewLine &
                  Lineas(detalle)
            cmd.CommandText = sql
            Cabecera(fechaMovimiento, codOtPedido, codMoneda, cotizacion1, cotizacion2, observacion, codUsuario, codEmpresa)
            ' @CODIGO names the return for the UPDATE, the DELETE and every line INSERT of the
            ' batch.
            cmd.Parameters.AddWithValue("@CODIGO", codigo)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            ' numero only goes into the audit row; the stored number is not changed.
            objAuditoria.InsertarMovimiento("Devolución de Materiales", sucursal, descripcion, numero, If(observacion, ""), "", "",
                                            fechaMovimiento, Now.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), "", "", detalle.Rows.Count, 0, 1, 0,
                                            codUsuario, codEmpresa, cmd)
            myTrans.Commit()
        Catch ex As Exception
            Return Deshacer("ModificarDevolucion", ex)
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Deletes a return and its lines.
    ''' </summary>
    Public Function Eliminar(codigo As Int64, numero As String, codComprobante As Int64, fechaMovimiento As String,
                             codOtPedido As Int64, ByVal detalle As DataTable, codSucursal As Int64,
                             codUsuario As Int64, codEmpresa As Int64, observacion As String) As Boolean
        Dim descripcion As String = DescripcionAuditoria(codComprobante, codOtPedido, codEmpresa)
        Dim sucursal As String = objFuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codSucursal, codEmpresa)
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarDevolucion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Eliminar = True
        Try
            ' Lines are deleted before the header they belong to, so no line is left pointing at a
            ' deleted return.
            cmd.CommandText = "DELETE FROM OTDEVOLUCIONDETALLE WHERE CODOTDEVOLUCION = @CODIGO " & vbNewLine &
                              "DELETE FROM OTDEVOLUCIONCABECERA WHERE CODOTDEVOLUCION = @CODIGO"
            cmd.Parameters.AddWithValue("@CODIGO", codigo)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            ' detalle is read only for its row count, which goes into the audit row.
            objAuditoria.InsertarMovimiento("Devolución de Materiales", sucursal, descripcion, numero, If(observacion, ""), "", "",
                                            fechaMovimiento, Now.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), "", "", detalle.Rows.Count, 0, 0, 1,
                                            codUsuario, codEmpresa, cmd)
            myTrans.Commit()
        Catch ex As Exception
            Return Deshacer("EliminarDevolucion", ex)
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' The company's returns, oldest first, so a new one is the last.
    ''' </summary>
    Public Function DsRecorrerCodigo(codEmpresa As Int64) As DataTable
        ' Here @P0 is the company, through the same Leer used to read a single return by code.
        Return Leer("CODIGO", "SELECT CODOTDEVOLUCION FROM OTDEVOLUCIONCABECERA WHERE CODEMPRESA = @P0 ORDER BY CODOTDEVOLUCION", codEmpresa)
    End Function

    ''' <summary>
    ''' The header of one return with the numbers and descriptions of its codes; dates dd/mm/yyyy.
    ''' </summary>
    Public Function DsRecorrerDescripcion(codigo As Int64) As DataTable
        ' Every join is an INNER JOIN, so a return whose branch, voucher type, order or currency
        ' row is missing comes back with no row. OBSERVACION is not selected.
        sql = " SELECT D.CODOTDEVOLUCION, D.CODSUCURSAL, RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, " & vbNewLine &
              " D.CODCOMPROBANTE, RTRIM(TC.NUMTIPOCOMPRO) AS NUMCOMPROBANTE, RTRIM(TC.DESCOMPROBANTE) AS TIPOCOMPROBANTE, " & vbNewLine &
              " D.NUMOTDEVOLUCION AS NUMERO, CONVERT(VARCHAR(10),D.FECHAMOVIMIENTO,103) AS FECHAMOVIMIENTO, " & vbNewLine &
              " D.CODOTPEDIDO, P.NUMOTPEDIDO, D.CODMONEDA, RTRIM(M.NUMMONEDA) AS NUMMONEDA, RTRIM(M.DESMONEDA) AS DESMONEDA, " & vbNewLine &
              " D.COTIZACION1, D.COTIZACION2 " & vbNewLine &
              " FROM OTDEVOLUCIONCABECERA D " & vbNewLine &
              " INNER JOIN SUCURSAL S ON S.CODSUCURSAL = D.CODSUCURSAL " & vbNewLine &
              " INNER JOIN TIPOCOMPROBANTE TC ON TC.CODCOMPROBANTE = D.CODCOMPROBANTE " & vbNewLine &
              " INNER JOIN OTPEDIDOCABECERA P ON P.CODOTPEDIDO = D.CODOTPEDIDO " & vbNewLine &
              " INNER JOIN MONEDA M ON M.CODMONEDA = D.CODMONEDA " & vbNewLine &
              " WHERE D.CODOTDEVOLUCION = @P0"
        Return Leer("DESCRIPCION", sql, codigo)
    End Function

    ''' <summary>
    ''' The lines of one return in their order, with the costs and VAT rate stored with them.
    ''' </summary>
    Public Function DsRecorrerDetalle(codigo As Int64) As DataTable
        ' A line's own currency, costs and VAT rate come back as 0 where they are stored as NULL.
        ' A line whose product is missing from PRODUCTOS is left out.
        sql = " SELECT DD.CODPRODUCTO, RTRIM(P.CODIGOBARRA) AS CODIGOBARRA, RTRIM(P.DESPRODUCTO) AS DESCRIPCION, " & vbNewLine &
              " ISNULL(DD.CODMONEDA, 0) AS CODMONEDA, DD.CANTIDAD, ISNULL(DD.COSTOULTIMO, 0) AS COSTOULTIMO, " & vbNewLine &
              " ISNULL(DD.COSTOPP, 0) AS COSTOPP, ISNULL(DD.PORCENTAJEIVA, 0) AS PORCENTAJEIVA " & vbNewLine &
              " FROM OTDEVOLUCIONDETALLE DD " & vbNewLine &
              " INNER JOIN PRODUCTOS P ON P.CODPRODUCTO = DD.CODPRODUCTO " & vbNewLine &
              " WHERE DD.CODOTDEVOLUCION = @P0 ORDER BY DD.LINEA"
        Return Leer("DETALLE", sql, codigo)
    End Function

    '================================================================================
    ' Auxiliares
    '================================================================================

    Private Sub Cabecera(fechaMovimiento As String, codOtPedido As Int64, codMoneda As Int64, cotizacion1 As String,
                         cotizacion2 As String, observacion As String, codUsuario As Int64, codEmpresa As Int64)
        ' The date is passed as the text given, or as an empty string when it is Nothing; the
        ' server converts it when storing.
        cmd.Parameters.AddWithValue("@FECHAMOVIMIENTO", If(fechaMovimiento, ""))
        cmd.Parameters.AddWithValue("@CODOTPEDIDO", codOtPedido)
        cmd.Parameters.AddWithValue("@CODMONEDA", codMoneda)
        ' The rates must be SQL text such as 1234.50, as TxtMonedaBase gives. In the invariant
        ' culture the comma is the group separator, so 1234,50 is read as 123450. Text that is not
        ' a number throws inside the Try, and the call is rolled back.
        cmd.Parameters.AddWithValue("@COTIZACION1", Decimal.Parse(cotizacion1, NumberStyles.Number, CultureInfo.InvariantCulture))
        cmd.Parameters.AddWithValue("@COTIZACION2", Decimal.Parse(cotizacion2, NumberStyles.Number, CultureInfo.InvariantCulture))
        cmd.Parameters.AddWithValue("@OBSERVACION", If(observacion, ""))
        cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
        cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
    End Sub

    ''' <summary>
    ''' One INSERT per line of detalle for the return @CODIGO, numbered 1..n. The amounts are the text
    ''' of the form's boxes, in the program's culture; a product without currency keeps none.
    ''' </summary>
    Private Function Lineas(ByVal detalle As DataTable) As String
        Lineas = ""
        ' This loop uses the field i, so parameter suffixes run 0 to n-1 while LINEA runs 1 to n.
        ' The third row gets LINEA 3 with @CODPRODUCTO2, @CANTIDAD2 and so on.
        For i = 0 To detalle.Rows.Count - 1
            Dim fila As DataRow = detalle.Rows(i)
            ' The parameters go onto cmd while the text is built, so this must run after cmd was
            ' cleared and before the batch executes.
            Lineas &= "INSERT INTO OTDEVOLUCIONDETALLE(CODOTDEVOLUCION, LINEA, CODPRODUCTO, CANTIDAD, COSTOULTIMO, COSTOPP, PORCENTAJEIVA, CODMONEDA) " &
                      "VALUES(@CODIGO, " & i + 1 & ", @CODPRODUCTO" & i & ", @CANTIDAD" & i & ", @COSTOULTIMO" & i & ", " &
                      "@COSTOPP" & i & ", @PORCENTAJEIVA" & i & ", @CODMONEDAD" & i & ")" & vbNewLine
            cmd.Parameters.AddWithValue("@CODPRODUCTO" & i, fila("CODPRODUCTO"))
            cmd.Parameters.AddWithValue("@CANTIDAD" & i, Numero(fila("CANTIDAD")))
            cmd.Parameters.AddWithValue("@COSTOULTIMO" & i, Numero(fila("COSTOULTIMO")))
            cmd.Parameters.AddWithValue("@COSTOPP" & i, Numero(fila("COSTOPP")))
            cmd.Parameters.AddWithValue("@PORCENTAJEIVA" & i, Numero(fila("PORCENTAJEIVA")))
            ' CODMONEDA values of 0, empty or NULL all give 0 through Val and are stored as NULL;
            ' "2" is kept as given.
            cmd.Parameters.AddWithValue("@CODMONEDAD" & i, If(Val("" & fila("CODMONEDA")) = 0, DBNull.Value, fila("CODMONEDA")))
        Next
    End Function

    Private Function Numero(valor As Object) As Decimal
        ' Empty or NULL cells count as 0. Other text is parsed in the current culture, so 1.234,50
        ' under a comma-decimal culture gives 1234.50, which is the format TxtMoneda shows.
        If IsDBNull(valor) OrElse CStr(valor).Trim = "" Then Return 0
        Return Decimal.Parse(CStr(valor), NumberStyles.Number, CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' The audit description: voucher type and the material order returned against.
    ''' </summary>
    Private Function DescripcionAuditoria(codComprobante As Int64, codOtPedido As Int64, codEmpresa As Int64) As String
        ' The result is the voucher description, then " Pedido Nº = ", then the order number. Both
        ' are read through Funcion by code and company.
        Return objFuncion.Descripcion_Tabla("DESCOMPROBANTE", "TIPOCOMPROBANTE", "CODCOMPROBANTE", codComprobante, codEmpresa) &
               " Pedido Nº = " & objFuncion.Descripcion_Tabla("NUMOTPEDIDO", "OTPEDIDOCABECERA", "CODOTPEDIDO", codOtPedido, codEmpresa)
    End Function

    Private Function Deshacer(nombre As String, ex As Exception) As Boolean
        Try
            ' An open reader is closed first so the connection can take the rollback.
            If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
            myTrans.Rollback(nombre)
            ' The message appears only after the rollback. Any error in these steps is swallowed,
            ' and the caller still gets False.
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
            ' The table is renamed so callers can tell the tables apart by name.
            Dim tabla As DataTable = objFuncion.Consultar(consulta, codigo).Tables(0)
            tabla.TableName = nombre
            Return tabla
        Catch ex As Exception
            MsgBox(ex.ToString)
            ' The fallback table has the right name but no columns, so callers must check
            ' Rows.Count before reading any field.
            Return New DataTable(nombre)
        End Try
    End Function
End Class

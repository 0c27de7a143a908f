Option Strict Off

''' <summary>
''' Material orders of a work order (OTPEDIDOCABECERA and its lines OTPEDIDODETALLE): the orders
''' that the returns of materials are made against. The number of a new order is ULTIMO + 1 of the
''' DETPC row of the company, branch, PC and voucher type, advanced in the same transaction. Every
''' change writes its audit row in that transaction too. One instance runs one call at a time.
''' </summary>
Public Class PedidoMateriales
    Private Const Modulo As String = "Pedido de Materiales"
    ' An order carries the technician assigned to its work order.
    Private Const Tecnico As String = "(SELECT CODTECNICOASIGNADO FROM OTCABECERA WHERE CODOT = @CODOT)"
    Private objFuncion As New Global.Funcion.Funcion()
    Private objAuditoria As New Global.SentAuditoria.Auditoria()
    Private ser As New Global.BD.ABD
    Private cmd As New SqlCommand
    Private sqlc As New SqlConnection
    Private myTrans As SqlTransaction
    Dim dr As SqlDataReader

    ''' <summary>
    ''' Inserts an order with its lines. The rates come as SQL text (1234.50), the line amounts as
    ''' the text of the form's boxes.
    ''' </summary>
    Public Function Insertar(fechaMovimiento As String, codOT As Int64, codMoneda As Int64,
                             cotizacion1 As String, cotizacion2 As String, ByVal detalle As DataTable,
                             ip As String, codSucursal As Int64, codComprobante As Int64,
                             codUsuario As Int64, codEmpresa As Int64, observacion As String) As Boolean
        Dim numero As String = ""
        Return Transaccion("InsertarPedido", codComprobante, codOT, codSucursal, fechaMovimiento, detalle, 1, 0, 0, codUsuario, codEmpresa, observacion, numero,
            Sub()
                cmd.CommandText = "DECLARE @CODIGO AS INTEGER, @NUMERO INTEGER " &
                      "SET @CODIGO = (SELECT ISNULL(MAX(CODOTPEDIDO),0) + 1 FROM OTPEDIDOCABECERA) " &
                      "SET @NUMERO = (SELECT ISNULL(D.ULTIMO+1,1) FROM DETPC D " &
                                     "WHERE D.CODEMPRESA = @CODEMPRESA AND D.CODSUCURSAL = @CODSUCURSAL " &
                                       "AND D.IP = @IP AND D.CODCOMPROBANTE = @CODCOMPROBANTE) " &
                      "INSERT INTO OTPEDIDOCABECERA(CODOTPEDIDO, NUMOTPEDIDO, CODOT, CODCOMPROBANTE, CODSUCURSAL, CODTECNICO, FECHAMOV, " &
                             "CODMONEDA, COTIZACION1, COTIZACION2, OBSERVACION, CODUSUARIO, CODEMPRESA, FECGRA) " &
                      "VALUES(@CODIGO, @NUMERO, @CODOT, @CODCOMPROBANTE, @CODSUCURSAL, " & Tecnico & ", @FECHAMOV, " &
                             "@CODMONEDA, @COTIZACION1, @COTIZACION2, @OBSERVACION, @CODUSUARIO, @CODEMPRESA, GETDATE()) " & vbNewLine &
                      Lineas(detalle, codUsuario, codEmpresa) &
                      "UPDATE DETPC SET ULTIMO = @NUMERO " &
                       "WHERE IP = @IP AND CODEMPRESA = @CODEMPRESA AND CODSUCURSAL = @CODSUCURSAL " &
                         "AND CODCOMPROBANTE = @CODCOMPROBANTE " & vbNewLine &
                      "SELECT @CODIGO AS CODIGO, @NUMERO AS NUMERO"
                Cabecera(fechaMovimiento, codOT, codMoneda, cotizacion1, cotizacion2, observacion, codUsuario, codEmpresa)
                cmd.Parameters.AddWithValue("@IP", If(ip, ""))
                cmd.Parameters.AddWithValue("@CODSUCURSAL", codSucursal)
                cmd.Parameters.AddWithValue("@CODCOMPROBANTE", codComprobante)
                dr = cmd.ExecuteReader()
                If dr.Read() Then numero = "" & dr("NUMERO")
                dr.Close()
            End Sub)
    End Function

    ''' <summary>
    ''' Rewrites date, order, currency and rates of a material order and replaces its lines. The
    ''' branch, voucher type and number stay as stored.
    ''' </summary>
    Public Function Modificar(codigo As Int64, numero As String, codComprobante As Int64, fechaMovimiento As String,
                              codOT As Int64, codMoneda As Int64, cotizacion1 As String, cotizacion2 As String,
                              ByVal detalle As DataTable, codSucursal As Int64, codUsuario As Int64,
                              codEmpresa As Int64, observacion As String) As Boolean
        Return Transaccion("ModificarPedido", codComprobante, codOT, codSucursal, fechaMovimiento, detalle, 0, 1, 0, codUsuario, codEmpresa, observacion, numero,
            Sub()
                cmd.CommandText = "UPDATE OTPEDIDOCABECERA SET FECHAMOV = @FECHAMOV, CODOT = @CODOT, CODTECNICO = " & Tecnico & ", CODMONEDA = @CODMONEDA, " &
                             "COTIZACION1 = @COTIZACION1, COTIZACION2 = @COTIZACION2, OBSERVACION = @OBSERVACION, CODUSUARIO = @CODUSUARIO " &
                       "WHERE CODOTPEDIDO = @CODIGO " & vbNewLine &
                      "DELETE FROM OTPEDIDODETALLE WHERE CODOTPEDIDO = @CODIGO " & vbNewLine &
                      Lineas(detalle, codUsuario, codEmpresa)
                Cabecera(fechaMovimiento, codOT, codMoneda, cotizacion1, cotizacion2, observacion, codUsuario, codEmpresa)
                cmd.Parameters.AddWithValue("@CODIGO", codigo)
                cmd.ExecuteNonQuery()
            End Sub)
    End Function

    ''' <summary>
    ''' Deletes a material order and its lines.
    ''' </summary>
    Public Function Eliminar(codigo As Int64, numero As String, codComprobante As Int64, fechaMovimiento As String,
                             codOT As Int64, ByVal detalle As DataTable, codSucursal As Int64,
                             codUsuario As Int64, codEmpresa As Int64, observacion As String) As Boolean
        Return Transaccion("EliminarPedido", codComprobante, codOT, codSucursal, fechaMovimiento, detalle, 0, 0, 1, codUsuario, codEmpresa, observacion, numero,
            Sub()
                cmd.CommandText = "DELETE FROM OTPEDIDODETALLE WHERE CODOTPEDIDO = @CODIGO " & vbNewLine &
                                  "DELETE FROM OTPEDIDOCABECERA WHERE CODOTPEDIDO = @CODIGO"
                cmd.Parameters.AddWithValue("@CODIGO", codigo)
                cmd.ExecuteNonQuery()
            End Sub)
    End Function

    ''' <summary>
    ''' The company's material orders, oldest first, so a new one is the last.
    ''' </summary>
    Public Function DsRecorrerCodigo(codEmpresa As Int64) As DataTable
        Return Leer("CODIGO", "SELECT CODOTPEDIDO FROM OTPEDIDOCABECERA WHERE CODEMPRESA = @P0 ORDER BY CODOTPEDIDO", codEmpresa)
    End Function

    ''' <summary>
    ''' The header of one material order with the numbers and descriptions of its codes; dates dd/mm/yyyy.
    ''' </summary>
    Public Function DsRecorrerDescripcion(codigo As Int64) As DataTable
        Return Leer("DESCRIPCION",
              " SELECT P.CODOTPEDIDO, P.CODSUCURSAL, RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, " & vbNewLine &
              " P.CODCOMPROBANTE, RTRIM(TC.NUMTIPOCOMPRO) AS NUMCOMPROBANTE, RTRIM(TC.DESCOMPROBANTE) AS TIPOCOMPROBANTE, " & vbNewLine &
              " P.NUMOTPEDIDO AS NUMERO, CONVERT(VARCHAR(10),P.FECHAMOV,103) AS FECHAMOVIMIENTO, P.CODOT, OT.NUMOT, " & vbNewLine &
              " P.CODMONEDA, RTRIM(M.NUMMONEDA) AS NUMMONEDA, RTRIM(M.DESMONEDA) AS DESMONEDA, P.COTIZACION1, P.COTIZACION2 " & vbNewLine &
              " FROM OTPEDIDOCABECERA P " & vbNewLine &
              " INNER JOIN SUCURSAL S ON S.CODSUCURSAL = P.CODSUCURSAL " & vbNewLine &
              " INNER JOIN TIPOCOMPROBANTE TC ON TC.CODCOMPROBANTE = P.CODCOMPROBANTE " & vbNewLine &
              " INNER JOIN OTCABECERA OT ON OT.CODOT = P.CODOT " & vbNewLine &
              " INNER JOIN MONEDA M ON M.CODMONEDA = P.CODMONEDA " & vbNewLine &
              " WHERE P.CODOTPEDIDO = @P0", codigo)
    End Function

    ''' <summary>
    ''' The lines of one material order in their order, with the costs and VAT rate stored with them.
    ''' </summary>
    Public Function DsRecorrerDetalle(codigo As Int64) As DataTable
        Return Leer("DETALLE",
              " SELECT PD.CODPRODUCTO, RTRIM(P.CODIGOBARRA) AS CODIGOBARRA, RTRIM(P.DESPRODUCTO) AS DESCRIPCION, " & vbNewLine &
              " ISNULL(PD.CODMONEDA, 0) AS CODMONEDA, PD.CANTIDAD, ISNULL(PD.COSTOULTIMO, 0) AS COSTOULTIMO, " & vbNewLine &
              " ISNULL(PD.COSTOPP, 0) AS COSTOPP, ISNULL(PD.PORCENTAJEIVA, 0) AS PORCENTAJEIVA " & vbNewLine &
              " FROM OTPEDIDODETALLE PD " & vbNewLine &
              " INNER JOIN PRODUCTOS P ON P.CODPRODUCTO = PD.CODPRODUCTO " & vbNewLine &
              " WHERE PD.CODOTPEDIDO = @P0 ORDER BY PD.LINEA", codigo)
    End Function

    '================================================================================
    ' Auxiliares
    '================================================================================

    ''' <summary>
    ''' Runs cambio in a transaction and writes its audit row (voucher type and order number) in it;
    ''' a failure is shown and rolled back.
    ''' </summary>
    Private Function Transaccion(nombre As String, codComprobante As Int64, codOT As Int64, codSucursal As Int64, fechaMovimiento As String,
                                 detalle As DataTable, alta As Integer, modificacion As Integer, baja As Integer, codUsuario As Int64,
                                 codEmpresa As Int64, observacion As String, ByRef numero As String, cambio As Action) As Boolean
        Dim descripcion As String = objFuncion.Descripcion_Tabla("DESCOMPROBANTE", "TIPOCOMPROBANTE", "CODCOMPROBANTE", codComprobante, codEmpresa) &
                                    " Orden Nº = " & objFuncion.Descripcion_Tabla("NUMOT", "OTCABECERA", "CODOT", codOT, codEmpresa)
        Dim sucursal As String = objFuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codSucursal, codEmpresa)
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, nombre)
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            cambio()
            cmd.Parameters.Clear()
            objAuditoria.InsertarMovimiento(Modulo, sucursal, descripcion, numero, If(observacion, ""), "", "",
                                            fechaMovimiento, Now.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), "", "", detalle.Rows.Count,
                                            alta, modificacion, baja, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
                myTrans.Rollback(nombre)
                MsgBox(ex.ToString)
            Catch
            End Try
            Return False
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    Private Sub Cabecera(fechaMovimiento As String, codOT As Int64, codMoneda As Int64, cotizacion1 As String,
                         cotizacion2 As String, observacion As String, codUsuario As Int64, codEmpresa As Int64)
        cmd.Parameters.AddWithValue("@FECHAMOV", If(fechaMovimiento, ""))
        cmd.Parameters.AddWithValue("@CODOT", codOT)
        cmd.Parameters.AddWithValue("@CODMONEDA", codMoneda)
        cmd.Parameters.AddWithValue("@COTIZACION1", Decimal.Parse(cotizacion1, NumberStyles.Number, CultureInfo.InvariantCulture))
        cmd.Parameters.AddWithValue("@COTIZACION2", Decimal.Parse(cotizacion2, NumberStyles.Number, CultureInfo.InvariantCulture))
        cmd.Parameters.AddWithValue("@OBSERVACION", If(observacion, ""))
        cmd.Parameters.AddWithValue("@CODUSUARIO", codUsuario)
        cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
    End Sub

    ''' <summary>
    ''' One INSERT per line of detalle for the order @CODIGO, numbered 1..n. The amounts are the text
    ''' of the form's boxes, in the program's culture; a product without currency keeps none.
    ''' </summary>
    Private Function Lineas(ByVal detalle As DataTable, codUsuario As Int64, codEmpresa As Int64) As String
        Lineas = ""
        For i As Integer = 0 To detalle.Rows.Count - 1
            Dim fila As DataRow = detalle.Rows(i)
            Lineas &= "INSERT INTO OTPEDIDODETALLE(CODOTPEDIDO, LINEA, CODPRODUCTO, CANTIDAD, COSTOULTIMO, COSTOPP, PORCENTAJEIVA, CODMONEDA, CODUSUARIO, CODEMPRESA, FECGRA) " &
                      "VALUES(@CODIGO, " & i + 1 & ", @CODPRODUCTO" & i & ", @CANTIDAD" & i & ", @COSTOULTIMO" & i & ", " &
                      "@COSTOPP" & i & ", @PORCENTAJEIVA" & i & ", @CODMONEDAD" & i & ", @CODUSUARIO, @CODEMPRESA, GETDATE())" & vbNewLine
            cmd.Parameters.AddWithValue("@CODPRODUCTO" & i, fila("CODPRODUCTO"))
            cmd.Parameters.AddWithValue("@CANTIDAD" & i, Numero(fila("CANTIDAD")))
            cmd.Parameters.AddWithValue("@COSTOULTIMO" & i, Numero(fila("COSTOULTIMO")))
            cmd.Parameters.AddWithValue("@COSTOPP" & i, Numero(fila("COSTOPP")))
            cmd.Parameters.AddWithValue("@PORCENTAJEIVA" & i, Numero(fila("PORCENTAJEIVA")))
            cmd.Parameters.AddWithValue("@CODMONEDAD" & i, If(Val("" & fila("CODMONEDA")) = 0, DBNull.Value, fila("CODMONEDA")))
        Next
    End Function

    Private Function Numero(valor As Object) As Decimal
        If IsDBNull(valor) OrElse CStr(valor).Trim = "" Then Return 0
        Return Decimal.Parse(CStr(valor), NumberStyles.Number, CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' The rows of consulta with @P0 = codigo, through Funcion.Consultar, in a table of that name. A
    ''' failure is shown and the table comes back empty.
    ''' </summary>
    Private Function Leer(ByVal nombre As String, consulta As String, codigo As Int64) As DataTable
        Try
            Dim tabla As DataTable = objFuncion.Consultar(consulta, codigo).Tables(0)
            tabla.TableName = nombre
            Return tabla
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return New DataTable(nombre)
        End Try
    End Function
End Class

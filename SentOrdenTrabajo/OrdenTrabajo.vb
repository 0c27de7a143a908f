Imports System.Data.SqlClient
Imports BD.ABD
Imports Funcion.Funcion
Imports SentAuditoria.Auditoria


''' <summary>
''' Saves and reads work orders: the header in OTCABECERA, problem lines in OTPROBLEMADETALLE,
''' solution lines in OTPROBLEMASOLUCION and labour lines in OTMANOOBRA, plus the authorise, reject,
''' finish and close steps. Each writing method opens sqlc, runs its statements on cmd inside one
''' named transaction, writes the audit row through that same cmd and then commits. It returns True
''' on commit. On an error it rolls back and returns False, except Cierre, which only shows the
''' error. The reading methods fill the class's DataTables and return them.
''' </summary>
Public Class OrdenTrabajo
    ''' <summary>
    ''' Supplies the branch, voucher, client and technician descriptions written into the audit
    ''' rows. Descripcion_Tabla turns a code with no matching row into "", so the audit text then
    ''' just has an empty part.
    ''' </summary>
    Dim funcion As New Funcion.Funcion
    Dim auditoria As New SentAuditoria.Auditoria
    ''' <summary>
    ''' Every method calls Abrir before its work. Abrir returns at once when sqlc is already open,
    ''' so a connection left open by one call is reused by the next call on the same instance.
    ''' </summary>
    Dim ser As New BD.ABD
    Dim sqlc As New SqlConnection
    ''' <summary>
    ''' sqlc and cmd are shared by every method of one instance. Each method sets cmd.Connection
    ''' again, and most clear cmd.Parameters in Finally so the next call starts with none. Calls on
    ''' one instance must not overlap.
    ''' </summary>
    Dim cmd As New SqlCommand
    Dim cmd2 As SqlCommand
    ''' <summary>
    ''' Holds the transaction of the write in progress. Each writing method replaces it with a new
    ''' one, and the Rollback calls pass the same name used in BeginTransaction.
    ''' </summary>
    Dim myTrans As SqlTransaction
    ''' <summary>
    ''' Each method builds its whole SQL batch in this string before sending it. It is reset to ""
    ''' at the start of each step.
    ''' </summary>
    Dim sql As String
    Dim sql2 As String
    ''' <summary>
    ''' These tables are reused from call to call. Each reader method clears their rows and fills
    ''' them again, so a caller that keeps an earlier result sees it replaced by the next call of
    ''' the same method. Columns added by an earlier fill stay on the table.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtDescripcion As New DataTable("MOVIMIENTO")
    Dim dtDetalle As New DataTable("DETALLE")
    Dim dtSolucion As New DataTable("SOLUCION")
    Dim dtManoObra As New DataTable("MANOOBRA")
    Dim dtAutorizado As New DataTable("AUTORIZADO")
    Dim dtCierre As New DataTable("CIERRE")
    Dim dtConsulta As New DataTable("CONSULTA")
    ''' <summary>
    ''' The reader used by Insertar, sugerirprecio and OrdenesPrometidas. sugerirprecio hands it to
    ''' the caller while it is still open.
    ''' </summary>
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter
    ''' <summary>
    ''' The loop index is a field, so it is shared by every method that loops over a detail table.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' The pair of tables that ConsultaProducto returns. Cliente holds the client's type and price
    ''' list, and Producto holds the product priced on that list.
    ''' </summary>
    Class Tablas
        Public Property Cliente() As New DataTable
        Public Property Producto() As New DataTable
    End Class
    ''' <summary>
    ''' Creates an order with its problem lines in one transaction, links the warranty sale with
    ''' serial ESN to the client, and writes the audit row with flags 1,0,0. The order's CODOT and
    ''' number are computed inside the same SQL batch, so they are not returned. Only True or False
    ''' reaches the caller.
    ''' </summary>
    Public Function Insertar(ByVal fechaMovimiento As String, ByVal fechaProceso As String, ByVal codTecnico As Long, ByVal codCliente As Long, ByVal marca As String, ByVal modelo As String, ByVal ESN As String, ByVal garantia As Integer, ByVal observacion As String, ByVal detalle As DataTable, ByVal ip As String, ByVal codSucursal As Long, ByVal codComprobante As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal fechaRecepcion As String, ByVal horaRecepcion As String, ByVal fechaPrometido As String, ByVal horaPrometido As String, ByVal codProducto As Long, ByVal codTecnicoAsignado As Long, ByVal avisado As Short, ByVal codRecepcion As String, ByVal CONTACTO2 As String) As Boolean
        Dim codigoGenerado As Long
        Dim numeroGenerado As String
        ' A value of -1 is stored as 1, so ESTADO holds 1 and never -1. Any other value goes to
        ' ESTADO unchanged.
        If garantia = -1 Then
            garantia = 1
        End If
        ' A reception code of "0" means none. It is turned into the marker "NULL", which becomes
        ' DBNull when the parameter is added below.
        If codRecepcion = "0" Then codRecepcion = "NULL"

        ser.Abrir(sqlc)
        ' ReadCommitted with a named transaction. The same name is passed to Rollback in the
        ' Catch.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarOrdenTrabajo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try

            sql = ""
            ' The batch works in four steps. It takes CODOT as MAX(CODOT)+1 over every row of
            ' OTCABECERA, for example 1057 gives 1058. It takes the order number from
            ' DETPC.ULTIMO+1 for this company, branch, IP and voucher, for example 41 gives 42, or
            ' 1 when ULTIMO is NULL. It inserts the header with TOTALOT 0, then stores the new
            ' number back in ULTIMO. The final SELECT returns both values to the reader. When no
            ' DETPC row matches, the subquery yields NULL, so NUMOT is inserted as NULL and the
            ' UPDATE changes no row.
            sql = "DECLARE @EXISTE INTEGER, @CONDICION INTEGER, @NUMEROCOMPROBANTE INTEGER, @NUMORDEN INTEGER, @CODIGO AS NUMERIC(18) SET @CODIGO = (SELECT ISNULL(MAX(CODOT), 0) + 1 FROM OTCABECERA) " &
                "SET  @CONDICION = 10 " &
                "SET @NUMEROCOMPROBANTE = (SELECT ISNULL(D.ULTIMO+1,1) AS ULTIMO FROM DETPC D                           WHERE D.CODEMPRESA = " & codEmpresa & "                           AND D.CODSUCURSAL = " & codSucursal & "                           AND D.IP = @IP                           AND D.CODCOMPROBANTE = " & codComprobante & ") " &
                "INSERT INTO OTCABECERA(CODOT, CODSUCURSAL, CODCOMPROBANTE, CODTECNICO, CODCLIENTE, NUMOT, " &
                    "FECHAMOVIMIENTO, FECHAPROCESO, MARCA, MODELO, ESN, OBSERVACION, ESTADO, CODUSUARIO, CODEMPRESA, FECGRA, TOTALOT, FECHARECEPCION, HORARECEPCION, " &
                   "FECHAPROMETIDO, HORAPROMETIDO, CODPRODUCTO, CODTECNICOASIGNADO, AVISADO, CODRECEPCION, CONTACTO2) " &
                   "VALUES(@CODIGO, " & codSucursal & ", " & codComprobante & ", " & codTecnico & ", " & codCliente & ", @NUMEROCOMPROBANTE, " &
                    "@FECHAMOVIMIENTO, @FECHAPROCESO, @MARCA, @MODELO, @ESN, " &
                    "@OBSERVACION, " & garantia & ", " & codUsuario & ", " & codEmpresa & ", GETDATE(), 0, @FECHARECEPCION, @HORARECEPCION, " &
                    "@FECHAPROMETIDO, @HORAPROMETIDO, " & codProducto & ", " & codTecnicoAsignado & ", " & avisado & ", @CODRECEPCION, @CONTACTO2) " & vbCrLf &
                    "UPDATE DETPC SET ULTIMO =  @NUMEROCOMPROBANTE WHERE IP = @IP AND CODEMPRESA = " & codEmpresa & " AND CODSUCURSAL = " & codSucursal & " AND CODCOMPROBANTE = " & codComprobante & " " & vbCrLf &
                    "SELECT @CODIGO AS CODIGO, @NUMEROCOMPROBANTE AS NUMERO"
            ' A Nothing string is sent as "" rather than NULL. This holds for every text parameter
            ' below.
            cmd.Parameters.AddWithValue("@IP", If(ip, ""))
            cmd.Parameters.AddWithValue("@FECHAMOVIMIENTO", If(fechaMovimiento, ""))
            cmd.Parameters.AddWithValue("@FECHAPROCESO", If(fechaProceso, ""))
            cmd.Parameters.AddWithValue("@MARCA", If(marca, ""))
            cmd.Parameters.AddWithValue("@MODELO", If(modelo, ""))
            cmd.Parameters.AddWithValue("@ESN", If(ESN, ""))
            cmd.Parameters.AddWithValue("@OBSERVACION", If(observacion, ""))
            cmd.Parameters.AddWithValue("@FECHARECEPCION", If(fechaRecepcion, ""))
            cmd.Parameters.AddWithValue("@HORARECEPCION", If(horaRecepcion, ""))
            cmd.Parameters.AddWithValue("@FECHAPROMETIDO", If(fechaPrometido, ""))
            cmd.Parameters.AddWithValue("@HORAPROMETIDO", If(horaPrometido, ""))
            cmd.Parameters.AddWithValue("@CONTACTO2", If(CONTACTO2, ""))
            ' The "NULL" marker set above becomes DBNull, so CODRECEPCION is stored as SQL NULL.
            ' Any other code is sent as the text given.
            cmd.Parameters.AddWithValue("@CODRECEPCION", If(codRecepcion = "NULL", DBNull.Value, CObj(codRecepcion)))
            cmd.CommandText = sql
            ' The reader comes back from the batch's last SELECT. The earlier INSERT and UPDATE
            ' statements have already run in the transaction when it is returned.
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                dr.Read()
                ' These values are kept for the detail lines and the audit. The reader is closed
                ' here because cmd cannot run another command while it is open.
                codigoGenerado = dr("CODIGO")
                numeroGenerado = dr("NUMERO")
                dr.Close()
            End If
            sql = ""
            ' Builds one INSERT per problem line, numbered CODDETALLE 1..n in table order, each
            ' with its own @DESCRIPCIONi parameter. All lines go to the server as one batch. The
            ' header parameters stay on cmd, and SQL Server ignores the ones the batch does not
            ' use.
            For i = 0 To detalle.Rows.Count - 1
                sql = sql & "INSERT INTO OTPROBLEMADETALLE(CODDETALLE, CODOT, DESCRIPCION, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(" & i + 1 & ", " & codigoGenerado & ", @DESCRIPCION" & i & ", " & codUsuario & ", " & codEmpresa & ", GETDATE())" & vbCrLf
                cmd.Parameters.AddWithValue("@DESCRIPCION" & i, "" & detalle.Rows(i).Item("DESCRIPCION"))
            Next
            ' With no detail rows the batch is empty and is not sent, so the order keeps no
            ' problem lines.
            If sql <> "" Then
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End If

            sql = ""
            ' Marks the warranty sale of this serial number as sold to the order's client. It
            ' relies on @ESN still being on cmd, which is why the parameters are cleared only
            ' after this step.
            sql = "UPDATE VENTASGARANTIA SET CODCLIENTEFINAL = " & codCliente & " WHERE SERIE = @ESN"
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            ' The parameters are cleared before the audit. InsertarMovimiento puts back whatever
            ' cmd held, and this leaves it empty afterwards.
            cmd.Parameters.Clear()

            'INSERTAR AUDITORIA
            auditoria.InsertarMovimiento("Orden de Trabajo", funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codSucursal, codEmpresa), funcion.Descripcion_Tabla("DESCOMPROBANTE", "TIPOCOMPROBANTE", "CODCOMPROBANTE", codComprobante, codEmpresa) & " Cliente = " & funcion.Descripcion_Tabla("RTRIM(NOMBRE)+' '+RTRIM(APELLIDO)", "CLIENTES", "CODCLIENTE", codCliente, codEmpresa) & " Recibido por = " & funcion.Descripcion_Tabla("DESTECNICO", "OTTECNICO", "CODTECNICO", codTecnico, codEmpresa), numeroGenerado, "", "", "", fechaMovimiento, fechaProceso, "", "", detalle.Rows.Count, 1, 0, 0, codUsuario, codEmpresa, cmd)

            ' The commit covers the header, the DETPC counter, the lines, the warranty link and
            ' the audit row together.
            myTrans.Commit()
            Return True
        Catch ex As Exception
            ' The whole transaction is undone and the exception text is shown. If Rollback itself
            ' throws, for example because the connection is gone, the method still returns False.
            Try
                myTrans.Rollback("InsertarOrdenTrabajo")
                MsgBox(ex.ToString)
            Catch exRollback As Exception
                If Not (myTrans.Connection Is Nothing) Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ' Runs on success and on failure, so cmd starts the next call without parameters and
            ' the connection is closed.
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Rewrites an existing order identified by codigo and replaces its problem lines. The branch,
    ''' voucher and number are not changed. num is used only as the order number in the audit row,
    ''' which carries flags 0,1,0.
    ''' </summary>
    Public Function Modificar(ByVal codigo As Long, ByVal num As String, ByVal codComprobante As Long, ByVal fechaMovimiento As String, ByVal fechaProceso As String, ByVal codTecnico As Long, ByVal codCliente As Long, ByVal marca As String, ByVal modelo As String, ByVal ESN As String, ByVal garantia As Integer, ByVal observacion As String, ByVal detalle As DataTable, ByVal codSucursal As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal fechaRecepcion As String, ByVal horaRecepcion As String, ByVal fechaPrometido As String, ByVal horaPrometido As String, ByVal codProducto As Long, ByVal codTecnicoAsignado As Long, ByVal avisado As Short, ByVal codRecepcion As String, ByVal CONTACTO2 As String) As Boolean
        If garantia = -1 Then
            garantia = 1
        End If
        If codRecepcion = "0" Then codRecepcion = "NULL"

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarOrdenTrabajo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try


            sql = ""
            ' FECGRA is reset to now. Because DsRecorrerCodigo orders by FECGRA, an order that was
            ' just modified moves to the end of that list.
            sql = "UPDATE OTCABECERA SET FECHAMOVIMIENTO = @FECHAMOVIMIENTO, FECHAPROCESO = @FECHAPROCESO, " &
                "OBSERVACION = @OBSERVACION, MARCA = @MARCA, MODELO = @MODELO, ESN = @ESN, ESTADO = " & garantia & ", " &
                "CODTECNICO = " & codTecnico & ", CODCLIENTE = " & codCliente & ", " &
                "FECGRA = GETDATE(), FECHARECEPCION = @FECHARECEPCION, HORARECEPCION = @HORARECEPCION, " &
                   "FECHAPROMETIDO = @FECHAPROMETIDO, HORAPROMETIDO = @HORAPROMETIDO, " &
                   "CODPRODUCTO = " & codProducto & ", CODTECNICOASIGNADO = " & codTecnicoAsignado & ", AVISADO = " & avisado & ", " &
                    "CODRECEPCION = @CODRECEPCION, CONTACTO2 = @CONTACTO2 WHERE CODOT = " & codigo & ""
            cmd.Parameters.AddWithValue("@FECHAMOVIMIENTO", If(fechaMovimiento, ""))
            cmd.Parameters.AddWithValue("@FECHAPROCESO", If(fechaProceso, ""))
            cmd.Parameters.AddWithValue("@OBSERVACION", If(observacion, ""))
            cmd.Parameters.AddWithValue("@MARCA", If(marca, ""))
            cmd.Parameters.AddWithValue("@MODELO", If(modelo, ""))
            cmd.Parameters.AddWithValue("@ESN", If(ESN, ""))
            cmd.Parameters.AddWithValue("@FECHARECEPCION", If(fechaRecepcion, ""))
            cmd.Parameters.AddWithValue("@HORARECEPCION", If(horaRecepcion, ""))
            cmd.Parameters.AddWithValue("@FECHAPROMETIDO", If(fechaPrometido, ""))
            cmd.Parameters.AddWithValue("@HORAPROMETIDO", If(horaPrometido, ""))
            cmd.Parameters.AddWithValue("@CONTACTO2", If(CONTACTO2, ""))
            cmd.Parameters.AddWithValue("@CODRECEPCION", If(codRecepcion = "NULL", DBNull.Value, CObj(codRecepcion)))
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            sql = ""
            ' The old problem lines are deleted first. The lines are then re-inserted and
            ' renumbered 1..n, so removing or reordering rows in the grid is saved as is.
            sql = "DELETE FROM OTPROBLEMADETALLE WHERE CODOT = " & codigo & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            sql = ""
            ' Builds the same per-line INSERT batch as Insertar, using the existing CODOT.
            For i = 0 To detalle.Rows.Count - 1
                sql = sql & "INSERT INTO OTPROBLEMADETALLE(CODDETALLE, CODOT, DESCRIPCION, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(" & i + 1 & ", " & codigo & ", @DESCRIPCION" & i & ", " & codUsuario & ", " & codEmpresa & ", GETDATE())" & vbCrLf
                cmd.Parameters.AddWithValue("@DESCRIPCION" & i, "" & detalle.Rows(i).Item("DESCRIPCION"))
            Next
            If sql <> "" Then
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End If

            sql = ""
            ' Links the warranty sale again with the possibly changed client or serial number. It
            ' uses the @ESN parameter that is still on cmd.
            sql = "UPDATE VENTASGARANTIA SET CODCLIENTEFINAL = " & codCliente & " WHERE SERIE = @ESN"
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            'INSERTAR AUDITORIA
            auditoria.InsertarMovimiento("Orden de Trabajo", funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codSucursal, codEmpresa), funcion.Descripcion_Tabla("DESCOMPROBANTE", "TIPOCOMPROBANTE", "CODCOMPROBANTE", codComprobante, codEmpresa) & " Cliente = " & funcion.Descripcion_Tabla("RTRIM(NOMBRE)+' '+RTRIM(APELLIDO)", "CLIENTES", "CODCLIENTE", codCliente, codEmpresa) & " Recibido por = " & funcion.Descripcion_Tabla("DESTECNICO", "OTTECNICO", "CODTECNICO", codTecnico, codEmpresa), num, "", "", "", fechaMovimiento, fechaProceso, "", "", detalle.Rows.Count, 0, 1, 0, codUsuario, codEmpresa, cmd)

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarOrdenTrabajo")
            Catch exRollback As Exception
                If Not (myTrans.Connection Is Nothing) Then
                    Return False
                End If
            End Try
            Return False
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Deletes an order's problem lines and its header in one transaction, then writes the audit
    ''' row with flags 0,0,1. detalle is only used for the line count in the audit.
    ''' </summary>
    Public Function Eliminar(ByVal codigo As Long, ByVal num As String, ByVal codComprobante As Long, ByVal fechaMovimiento As String, ByVal fechaProceso As String, ByVal codTecnico As Long, ByVal codCliente As Long, ByVal detalle As DataTable, ByVal codSucursal As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarOrdenTrabajo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try

            sql = ""
            ' The lines go before the header, so no OTPROBLEMADETALLE row is left pointing at the
            ' removed CODOT.
            sql = "DELETE FROM OTPROBLEMADETALLE WHERE CODOT = " & codigo & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            sql = ""
            sql = "DELETE FROM OTCABECERA WHERE CODOT = " & codigo & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            'INSERTAR AUDITORIA
            auditoria.InsertarMovimiento("Orden de Trabajo", funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codSucursal, codEmpresa), funcion.Descripcion_Tabla("DESCOMPROBANTE", "TIPOCOMPROBANTE", "CODCOMPROBANTE", codComprobante, codEmpresa) & " Cliente = " & funcion.Descripcion_Tabla("RTRIM(NOMBRE)+' '+RTRIM(APELLIDO)", "CLIENTES", "CODCLIENTE", codCliente, codEmpresa) & " Recibido por = " & funcion.Descripcion_Tabla("DESTECNICO", "OTTECNICO", "CODTECNICO", codTecnico, codEmpresa), num, "", "", "", fechaMovimiento, fechaProceso, "", "", detalle.Rows.Count, 0, 0, 1, codUsuario, codEmpresa, cmd)

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarOrdenTrabajo")
            Catch exRollback As Exception
                If Not (myTrans.Connection Is Nothing) Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Replaces all solution lines of an order and stores the total, the solution date, the client
    ''' report, the assigned technician and two exchange rates on the header. The rates default to 0
    ''' when not given. The audit row is written with flags 1,0,0 even when earlier lines are
    ''' replaced.
    ''' </summary>
    Public Function InsertarSolucion(ByVal codigo As Long, ByVal num As String, ByVal codComprobante As Long, ByVal detalle As DataTable, ByVal fechaMovimiento As String, ByVal fechaProceso As String, ByVal codTecnico As Long, ByVal codCliente As Long, ByVal codSucursal As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal total As String, ByVal fechaSolucion As String, ByVal informeCliente As String, ByVal codTecnicoAsignado As Short, Optional ByVal cotizacion1 As Decimal = 0, Optional ByVal cotizacion2 As Decimal = 0) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarSolucion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try

            sql = ""
            ' Earlier solution lines are removed first, so the new set replaces them and is
            ' numbered again from 1.
            sql = "DELETE FROM OTPROBLEMASOLUCION WHERE CODOT = " & codigo & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            sql = ""
            Dim precio, cantidad, porcentajeIVA, codmoneda, codproducto As String

            i = 0
            ' Each grid cell is read as text through implicit conversion. Numbers are then turned
            ' from the grid's format into one with "." as the decimal point before they are sent
            ' as parameters.
            While i <= detalle.Rows.Count - 1
                'CAMBIAR EL FORMATO DE MONEDA EN EL PRECIO
                codproducto = detalle.Rows(i).Item("CODPRODUCTO")
                codmoneda = detalle.Rows(i).Item("CODMONEDA")
                precio = detalle.Rows(i).Item("PRECIO")
                ' The thousands dots are dropped and the decimal comma becomes a point, for
                ' example "1.234,50" becomes "1234,50" and then "1234.50". A value that already
                ' uses "." as its decimal point would lose it in the first step.
                precio = precio.Replace(".", "")
                precio = precio.Replace(",", ".")
                cantidad = detalle.Rows(i).Item("CANTIDAD")
                cantidad = cantidad.Replace(".", "")
                cantidad = cantidad.Replace(",", ".")
                ' A code of "0" means no product or no currency. It becomes the marker "NULL" and
                ' then DBNull when the parameter is added.
                If codproducto = "0" Then codproducto = "NULL"
                If codmoneda = "0" Then codmoneda = "NULL"

                'CAMBIAR EL FORMATO PORCENTAJE
                porcentajeIVA = detalle.Rows(i).Item("PORCENTAJEIVA")
                ' Only the comma is replaced for the percentage, so "22,5" becomes "22.5".
                ' Thousand separators are not expected here.
                porcentajeIVA = porcentajeIVA.Replace(",", ".")

                sql = sql & "INSERT INTO OTPROBLEMASOLUCION(CODDETALLE, CODOT, DESCRIPCION, PRECIO, PORCENTAJEIVA, CODMONEDA, CODUSUARIO, CODEMPRESA, FECGRA, CODPRODUCTO, CANTIDAD) " &
                    "VALUES(" & i + 1 & ", " & codigo & ", @DESCRIPCION" & i & ", @PRECIO" & i & ", @PORCENTAJEIVA" & i & ", @CODMONEDA" & i & ", " & codUsuario & ", " & codEmpresa & ", GETDATE(), @CODPRODUCTO" & i & ", @CANTIDAD" & i & ")" & vbCrLf
                cmd.Parameters.AddWithValue("@DESCRIPCION" & i, "" & detalle.Rows(i).Item("DESCRIPCION"))
                cmd.Parameters.AddWithValue("@PRECIO" & i, precio)
                cmd.Parameters.AddWithValue("@PORCENTAJEIVA" & i, porcentajeIVA)
                ' The "NULL" marker becomes SQL NULL. Solution lines stored with no currency are
                ' later left out by DsRecorrerSolucion, whose join to MONEDA is INNER.
                cmd.Parameters.AddWithValue("@CODMONEDA" & i, If(codmoneda = "NULL", DBNull.Value, CObj(codmoneda)))
                cmd.Parameters.AddWithValue("@CODPRODUCTO" & i, If(codproducto = "NULL", DBNull.Value, CObj(codproducto)))
                cmd.Parameters.AddWithValue("@CANTIDAD" & i, cantidad)
                i = i + 1
            End While
            If sql <> "" Then
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End If

            sql = ""
            ' The header update runs after the lines, as a separate command in the same
            ' transaction. The line parameters are still on cmd when it runs.
            sql = " UPDATE OTCABECERA SET TOTALOT = @TOTAL, FECHASOLUCION = @FECHASOLUCION, " &
                " CODTECNICOASIGNADO = " & codTecnicoAsignado & ", " &
                " INFORMECLIENTE = @INFORMECLIENTE, COTIZACION1 = @COTIZACION1 ,COTIZACION2 = @COTIZACION2 WHERE CODOT = " & codigo & ""
            ' total is sent exactly as the caller gives it, without the separator conversion
            ' applied to the line prices.
            cmd.Parameters.AddWithValue("@TOTAL", total)
            cmd.Parameters.AddWithValue("@FECHASOLUCION", If(fechaSolucion, ""))
            cmd.Parameters.AddWithValue("@INFORMECLIENTE", If(informeCliente, ""))
            cmd.Parameters.AddWithValue("@COTIZACION1", cotizacion1)
            cmd.Parameters.AddWithValue("@COTIZACION2", cotizacion2)
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            'INSERTAR AUDITORIA
            auditoria.InsertarMovimiento("Solución de Orden de Trabajo", funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codSucursal, codEmpresa), funcion.Descripcion_Tabla("DESCOMPROBANTE", "TIPOCOMPROBANTE", "CODCOMPROBANTE", codComprobante, codEmpresa) & " Cliente = " & funcion.Descripcion_Tabla("RTRIM(NOMBRE)+' '+RTRIM(APELLIDO)", "CLIENTES", "CODCLIENTE", codCliente, codEmpresa) & " Técnico = " & funcion.Descripcion_Tabla("DESTECNICO", "OTTECNICO", "CODTECNICO", codTecnico, codEmpresa), num, "", "", "", fechaMovimiento, fechaProceso, "", "", detalle.Rows.Count, 1, 0, 0, codUsuario, codEmpresa, cmd)

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarSolucion")
            Catch exRollback As Exception
                If Not (myTrans.Connection Is Nothing) Then
                    Return False
                End If
            End Try
            Return False
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Replaces every labour line of an order and writes them all under codTecnico, then writes the
    ''' audit row with flags 1,0,0.
    ''' </summary>
    Public Function InsertarManoObra(ByVal codigo As Long, ByVal detalle As DataTable, ByVal num As String, ByVal codComprobante As Long, ByVal fechaMovimiento As String, ByVal fechaProceso As String, ByVal codTecnico As Long, ByVal codSucursal As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarManoObra")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try


            sql = ""
            ' All labour lines of the order are removed, not only those of codTecnico. Every line
            ' re-inserted below gets codTecnico.
            sql = "DELETE FROM OTMANOOBRA WHERE CODOT = " & codigo & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            Dim hora, importe As String
            Dim estado As Byte

            sql = ""
            i = 0
            ' HORA and IMPORTE go through the same conversion as the prices, for example
            ' "1.500,00" becomes "1500.00". FECHA is sent as the text in the row.
            While i <= detalle.Rows.Count - 1
                hora = detalle.Rows(i).Item("HORA")
                hora = hora.Replace(".", "")
                hora = hora.Replace(",", ".")
                importe = detalle.Rows(i).Item("IMPORTE")
                importe = importe.Replace(".", "")
                importe = importe.Replace(",", ".")
                ' The grid's ESTADO text "No" is stored as 0. Any other value, including an empty
                ' one, is stored as 1.
                If detalle.Rows(i).Item("ESTADO") = "No" Then
                    estado = 0
                Else : estado = 1
                End If
                ' codTecnico, estado and the user and company codes are written into the text.
                ' Only the description, hours, amount and date are parameters.
                sql = sql & "INSERT INTO OTMANOOBRA(CODDETALLE, CODOT, CODTECNICO, DESCRIPCION, HORASTRAB, IMPORTE, FECHAMOV, ESTADO, CODUSUARIO, CODEMPRESA, FECGRA) " &
                    "VALUES(" & i + 1 & ", " & codigo & ", " & codTecnico & ", @DESCRIPCION" & i & ", @HORA" & i & ", @IMPORTE" & i & ", @FECHA" & i & ", " & estado & ", " & codUsuario & ", " & codEmpresa & ", GETDATE())" & vbCrLf
                cmd.Parameters.AddWithValue("@DESCRIPCION" & i, "" & detalle.Rows(i).Item("DESCRIPCION"))
                cmd.Parameters.AddWithValue("@HORA" & i, hora)
                cmd.Parameters.AddWithValue("@IMPORTE" & i, importe)
                cmd.Parameters.AddWithValue("@FECHA" & i, "" & detalle.Rows(i).Item("FECHA"))
                i = i + 1
            End While
            If sql <> "" Then
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End If
            cmd.Parameters.Clear()

            'INSERTAR AUDITORIA
            auditoria.InsertarMovimiento("Mano de Obra por Técnico", funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codSucursal, codEmpresa), funcion.Descripcion_Tabla("DESCOMPROBANTE", "TIPOCOMPROBANTE", "CODCOMPROBANTE", codComprobante, codEmpresa) & " Técnico = " & funcion.Descripcion_Tabla("DESTECNICO", "OTTECNICO", "CODTECNICO", codTecnico, codEmpresa), num, "", "", "", fechaMovimiento, fechaProceso, "", "", detalle.Rows.Count, 1, 0, 0, codUsuario, codEmpresa, cmd)

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarManoObra")
            Catch exRollback As Exception
                If Not (myTrans.Connection Is Nothing) Then
                    Return False
                End If
            End Try
            Return False
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Deletes every solution line of the order and writes the audit row with flags 0,0,1. The
    ''' header's total and solution date are left as they are.
    ''' </summary>
    Public Function EliminarSolucion(ByVal codigo As Long, ByVal num As String, ByVal codComprobante As Long, ByVal detalle As DataTable, ByVal fechaMovimiento As String, ByVal fechaProceso As String, ByVal codTecnico As Long, ByVal codCliente As Long, ByVal codSucursal As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarSolucion")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try

            sql = ""
            sql = "DELETE FROM OTPROBLEMASOLUCION WHERE CODOT = " & codigo & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            'INSERTAR AUDITORIA
            auditoria.InsertarMovimiento("Solución de Orden de Trabajo", funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codSucursal, codEmpresa), funcion.Descripcion_Tabla("DESCOMPROBANTE", "TIPOCOMPROBANTE", "CODCOMPROBANTE", codComprobante, codEmpresa) & " Cliente = " & funcion.Descripcion_Tabla("RTRIM(NOMBRE)+' '+RTRIM(APELLIDO)", "CLIENTES", "CODCLIENTE", codCliente, codEmpresa) & " Técnico = " & funcion.Descripcion_Tabla("DESTECNICO", "OTTECNICO", "CODTECNICO", codTecnico, codEmpresa), num, "", "", "", fechaMovimiento, fechaProceso, "", "", detalle.Rows.Count, 0, 0, 1, codUsuario, codEmpresa, cmd)

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarSolucion")
            Catch exRollback As Exception
                If Not (myTrans.Connection Is Nothing) Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Deletes only the labour lines of one technician on the order. The audit row names that
    ''' technician and carries flags 0,0,1.
    ''' </summary>
    Public Function EliminarManoObra(ByVal codigo As Long, ByVal tecnico As Long, ByVal num As String, ByVal codComprobante As Long, ByVal detalle As DataTable, ByVal fechaMovimiento As String, ByVal fechaProceso As String, ByVal codSucursal As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarManoObra")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try

            sql = ""
            ' The filter on CODTECNICO keeps the other technicians' lines. InsertarManoObra, by
            ' contrast, replaces them all.
            sql = "DELETE FROM OTMANOOBRA WHERE CODOT = " & codigo & " AND CODTECNICO = " & tecnico & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            'INSERTAR AUDITORIA
            auditoria.InsertarMovimiento("Mano de Obra por Técnico", funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codSucursal, codEmpresa), funcion.Descripcion_Tabla("DESCOMPROBANTE", "TIPOCOMPROBANTE", "CODCOMPROBANTE", codComprobante, codEmpresa) & " Técnico = " & funcion.Descripcion_Tabla("DESTECNICO", "OTTECNICO", "CODTECNICO", tecnico, codEmpresa), num, "", "", "", fechaMovimiento, fechaProceso, "", "", detalle.Rows.Count, 0, 0, 1, codUsuario, codEmpresa, cmd)

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarManoObra")
            Catch exRollback As Exception
                If Not (myTrans.Connection Is Nothing) Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Returns the CODOT of every order of the company in FECGRA order. Modificar resets FECGRA, so
    ''' this order follows the last save, not creation. An error is swallowed and leaves the table
    ''' as filled so far, possibly empty.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal codEmpresa As Long) As DataTable
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        da = New SqlDataAdapter
        sql = ""
        sql = "SELECT CODOT FROM OTCABECERA WHERE CODEMPRESA = " & codEmpresa & " ORDER BY FECGRA"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCodigo
    End Function
    ''' <summary>
    ''' Loads one order for display: the header, the branch, voucher, technicians, client, product
    ''' and reception, the state dates and the linked quote and sale. It gives one row, or none when
    ''' the order lacks its branch, voucher, receiving technician or client, because those joins are
    ''' INNER.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal codigo As Long) As DataTable
        dtDescripcion.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' @CONTACTO takes a DESNOMBRECONTACTO2 of the order's client through TOP 1 with no ORDER
        ' BY, or "" when there is none. The CONTACTO column uses the reception's contact when it
        ' is not blank and @CONTACTO otherwise. Dates come back as dd/mm/yyyy, or "No" when NULL,
        ' and missing hours come back as "00:00:00".
        sql = " DECLARE @CONTACTO VARCHAR(60) " &
                " SET @CONTACTO = (SELECT TOP 1 ISNULL(NC.DESNOMBRECONTACTO2, '') " &
                " FROM OTCABECERA OT " &
                " INNER JOIN CLIENTES CL ON CL.CODCLIENTE = OT.CODCLIENTE " &
                " LEFT OUTER JOIN NOMBRECONTACTO2 NC ON NC.CODCLIENTE = CL.CODCLIENTE " &
                " WHERE OT.CODOT = " & codigo & ") " &
                " SELECT S.CODSUCURSAL, " &
                " RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, " &
                " RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, " &
                " TC.CODCOMPROBANTE, " &
                " RTRIM(TC.NUMTIPOCOMPRO) AS NUMCOMPROBANTE, " &
                " RTRIM(TC.DESCOMPROBANTE) AS TIPOCOMPROBANTE, " &
                " OT.NUMOT AS NUMERO, " &
                " T.CODTECNICO, " &
                " RTRIM(T.NUMTECNICO) AS NUMTECNICO, " &
                " RTRIM(T.DESTECNICO) AS DESTECNICO, " &
                " CL.CODCLIENTE, CL.MAYORISTA, CL.CODLISTA, " &
                " RTRIM(CL.NUMCLIENTE) AS NUMCLIENTE, " &
                " RTRIM(CL.APELLIDO) + ' ' + RTRIM(CL.NOMBRE) AS DESCLIENTE, " &
                " RTRIM(CL.TELEFONO) AS TELEFONO, " &
                " CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103) AS FECHAMOVIMIENTO, " &
                " CONVERT(VARCHAR(10), OT.FECHAPROCESO, 103) AS FECHAPROCESO, " &
                " ISNULL(CONVERT(VARCHAR(10), OT.FECHAAUTORI, 103), 'No') AS FECHAAUTORIZACION, " &
                " ISNULL(CONVERT(VARCHAR(10), OT.FECHAFIN, 103), 'No') AS FECHAFIN, " &
                " ISNULL(CONVERT(VARCHAR(10), OT.FECHACIERRE, 103), 'No') AS FECHACIERRE, " &
                " ISNULL(CONVERT(VARCHAR(10), OT.FECHARECHAZADO, 103), 'No') AS FECHARECHAZADO, " &
                " ISNULL(CONVERT(VARCHAR(10), OT.FECHASOLUCION, 103), 'No') AS FECHASOLUCION, " &
                " RTRIM(OT.OBSERVACION) AS OBSERVACION, " &
                " OT.MARCA, OT.MODELO, OT.ESN, ISNULL(OT.ESTADO, 0) AS GARANTIA, " &
                " ISNULL(OT.TOTALOT,0) AS TOTAL, " &
                " ISNULL(CONVERT(VARCHAR(10), OT.FECHARECEPCION, 103), 'No') AS FECHARECEPCION, " &
                " ISNULL(OT.HORARECEPCION, '00:00:00') AS HORARECEPCION, " &
                " ISNULL(CONVERT(VARCHAR(10), OT.FECHAPROMETIDO, 103), 'No') AS FECHAPROMETIDO, " &
                " ISNULL(OT.HORAPROMETIDO, '00:00:00') AS HORAPROMETIDO, " &
                " ISNULL(OT.CODPRODUCTO, 0) AS CODPRODUCTO, " &
                " RTRIM (P.CODIGOBARRA) AS CODIGOBARRA, RTRIM(P.DESPRODUCTO) AS DESPRODUCTO, " &
                " ISNULL(OT.CODTECNICOASIGNADO, 0) AS CODTECNICOASIGNADO, " &
                " RTRIM(TA.NUMTECNICO) AS NUMTECNICOASIGNADO, RTRIM(TA.DESTECNICO) AS DESTECNICOASIGNADO, " &
                " OT.AVISADO, RTRIM(OT.INFORMECLIENTE) AS INFORMECLIENTE, " &
                " ISNULL(OT.CODRECEPCION, 0) AS CODRECEPCION, " &
                " RTRIM(R.NUMRECEPCION) AS NUMRECEPCION, " &
                " ISNULL(CONTACTO2, '') AS CONTACTO2, " &
                " CASE ISNULL(RTRIM(R.CONTACTO), '') WHEN '' THEN RTRIM(@CONTACTO) ELSE RTRIM(R.CONTACTO) END AS CONTACTO, " &
                " 'Presup: ' + CONVERT(varchar, ISNULL(PR.NUMPRESUPUESTO, 0)) + ' ' + ISNULL(CONVERT(varchar, FECHAPRESUPUESTO), 0) + " &
                " '   Venta: ' + ISNULL(V.NUMVENTA, 0) + ' ' + ISNULL(CONVERT(varchar, V.FECHAVENTA), 0) AS COMPROBANTESASOCIADOS " &
                " FROM OTCABECERA OT INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL " &
                " INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE " &
                " INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO " &
                " INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE " &
                " LEFT OUTER JOIN PRODUCTOS P ON OT.CODPRODUCTO = P.CODPRODUCTO " &
                " LEFT OUTER JOIN OTTECNICO TA ON TA.CODTECNICO = OT.CODTECNICOASIGNADO " &
                " LEFT OUTER JOIN OTRECEPCION R ON R.CODRECEPCION = OT.CODRECEPCION " &
                " Left OUTER JOIN PRESUPUESTOVENTAS PR On OT.CODPRESUPUESTO = PR.CODPRESUPUESTO " &
                " Left OUTER JOIN VENTAS V ON PR.CODVENTA = V.CODVENTA " &
                " WHERE OT.CODOT = " & codigo & ""
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDescripcion)
        Catch ex As Exception
            ' On an error the exception is shown and the table is returned as filled so far, often
            ' empty. Callers therefore see no row rather than an exception.
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDescripcion
    End Function
    ''' <summary>
    ''' Returns the order's problem descriptions in CODDETALLE order, which is the order Insertar
    ''' and Modificar gave them.
    ''' </summary>
    Public Function DsRecorrerDetalle(ByVal codigo As Long) As DataTable
        dtDetalle.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = " SELECT OTPD.DESCRIPCION " &
                " FROM OTPROBLEMADETALLE OTPD " &
                " WHERE OTPD.CODOT = " & codigo & " " &
                " ORDER BY OTPD.CODDETALLE"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDetalle)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDetalle
    End Function
    ''' <summary>
    ''' Returns the solution lines with the currency and product codes. Lines with no currency are
    ''' missing from the result, since MONEDA is joined with INNER JOIN. A line without a product
    ''' shows CODPRODUCTO 0 and an empty CODIGOBARRA.
    ''' </summary>
    Public Function DsRecorrerSolucion(ByVal codigo As Long) As DataTable
        dtSolucion.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = " SELECT OTPS.DESCRIPCION, " &
                " M.CODMONEDA, RTRIM(M.NUMMONEDA) AS MONEDA, RTRIM(M.DESMONEDA) AS DESMONEDA, " &
                " OTPS.PORCENTAJEIVA, OTPS.PRECIO, ISNULL(PRO.CODPRODUCTO, 0) AS CODPRODUCTO, " &
                " ISNULL(RTRIM(PRO.CODIGOBARRA), '') AS CODIGOBARRA, OTPS.CANTIDAD " &
                " FROM OTPROBLEMASOLUCION OTPS INNER JOIN MONEDA M ON OTPS.CODMONEDA = M.CODMONEDA " &
                " LEFT OUTER JOIN PRODUCTOS PRO ON RTRIM(PRO.CODPRODUCTO) = RTRIM(OTPS.CODPRODUCTO) " &
                " WHERE OTPS.CODOT = " & codigo & " " &
                " ORDER BY OTPS.CODDETALLE"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtSolucion)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtSolucion
    End Function
    ''' <summary>
    ''' Returns every technician's labour lines with the aliases HORA, IMPORTE, FECHA (dd/mm/yyyy)
    ''' and DESCRIPCION. These are the column names InsertarManoObra reads back.
    ''' </summary>
    Public Function DsRecorrerManoObra(ByVal codigo As Long) As DataTable
        dtManoObra.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = " SELECT T.CODTECNICO, RTRIM(T.NUMTECNICO) AS NUMTECNICO, RTRIM(T.DESTECNICO) AS DESTECNICO, " &
                " RTRIM(OTMO.DESCRIPCION) AS DESCRIPCION, " &
                " OTMO.IMPORTE, CONVERT(VARCHAR(10), OTMO.FECHAMOV, 103) AS FECHA, " &
                " OTMO.HORASTRAB AS HORA, OTMO.ESTADO " &
                " FROM OTMANOOBRA OTMO INNER JOIN OTTECNICO T ON OTMO.CODTECNICO = T.CODTECNICO " &
                " WHERE OTMO.CODOT = " & codigo & " " &
                " ORDER BY OTMO.CODDETALLE"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtManoObra)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtManoObra
    End Function
    ''' <summary>
    ''' Returns the order only while it waits for authorisation: it has a solution date but neither
    ''' an authorisation date nor a closing date. It adds the columns AUTORIZADO and RECHAZADO set
    ''' to 0, for the grid to tick before calling Autorizacion.
    ''' </summary>
    Public Function DsRecorrerAutorizacion(ByVal orden As Long) As DataTable
        dtAutorizado.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' The filter is on one CODOT, so the ORDER BY changes nothing for a single row.
        sql = " SELECT " & vbCrLf &
            " S.CODSUCURSAL, " & vbCrLf &
            " RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, " & vbCrLf &
            " RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, " & vbCrLf &
            " TC.CODCOMPROBANTE, " & vbCrLf &
            " RTRIM(TC.NUMTIPOCOMPRO) AS NUMCOMPROBANTE, " & vbCrLf &
            " RTRIM(TC.DESCOMPROBANTE) AS TIPOCOMPROBANTE, " & vbCrLf &
            " OT.CODOT, OT.NUMOT AS NUMOT, " & vbCrLf &
            " T.CODTECNICO, " & vbCrLf &
            " RTRIM(T.NUMTECNICO) AS NUMTECNICO, " & vbCrLf &
            " RTRIM(T.DESTECNICO) AS DESTECNICO, " & vbCrLf &
            " CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103) AS FECHAMOVIMIENTO, " & vbCrLf &
            " CONVERT(VARCHAR(10), OT.FECHAPROCESO, 103) AS FECHAPROCESO, " & vbCrLf &
            " RTRIM(OT.OBSERVACION) AS OBSERVACION, " & vbCrLf &
            " MARCA, MODELO, ESN, ISNULL(OT.ESTADO, 0) AS GARANTIA,  " & vbCrLf &
            " 0 AS AUTORIZADO, 0 AS RECHAZADO " & vbCrLf &
            " FROM OTCABECERA OT " & vbCrLf &
            " INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL " & vbCrLf &
            " INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE " & vbCrLf &
            " INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO " & vbCrLf &
            " WHERE OT.CODOT = " & orden & " " & vbCrLf &
            " AND OT.FECHAAUTORI IS NULL AND OT.FECHASOLUCION IS NOT NULL AND OT.FECHACIERRE IS NULL " & vbCrLf &
            " ORDER BY CAST(FECHAMOVIMIENTO AS DATETIME), NUMCOMPROBANTE, NUMOT "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtAutorizado)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtAutorizado
    End Function
    ''' <summary>
    ''' For each row of detail, authorises or rejects the order it names, all in one batch and one
    ''' transaction, then writes one audit row. The audit row lists the affected order numbers and
    ''' counts all rows of detail, ticked or not.
    ''' </summary>
    Public Function Autorizacion(ByVal detalle As DataTable, ByVal codCliente As Long, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "AutorizarOrdenTrabajo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            Dim num As String
            ' Each ticked row gets its own @CODOTi parameter, so several orders can be handled in
            ' one batch.
            For i = 0 To detalle.Rows.Count - 1
                ' AUTORIZADO is checked first, so a row with both ticks counts as authorised. A
                ' row with neither tick adds nothing.
                If detalle.Rows(i).Item("AUTORIZADO") = 1 Then
                    sql = sql & " UPDATE OTCABECERA SET FECHAAUTORI = GETDATE(), USUAUTORI = " & codUsuario & " WHERE CODOT = @CODOT" & i & " " & vbCrLf
                    ' VB's + puts the Nothing of num together with "  " before the number is
                    ' appended, so orders 15 and 16 give "  15  16".
                    num = num + "  " & detalle.Rows(i).Item("NUMOT")
                    ' Right after the authorisation date is set, the stored procedure runs for the
                    ' same order. It is part of the transaction, so its failure rolls back the
                    ' authorisation as well.
                    sql = sql & " EXEC PresupuestoDeOrdenTrabajo @codOT = @CODOT" & i & " "
                    cmd.Parameters.AddWithValue("@CODOT" & i, detalle.Rows(i).Item("CODOT"))
                ElseIf detalle.Rows(i).Item("RECHAZADO") = 1 Then
                    sql = sql & " UPDATE OTCABECERA " & _
                         " SET FECHARECHAZADO = GETDATE(), USURECHAZADO = " & codUsuario & ", ESTADORECHAZADO = 1 " & _
                         " WHERE CODOT = @CODOT" & i & " " & vbCrLf
                    num = num + "  " & detalle.Rows(i).Item("NUMOT")
                    cmd.Parameters.AddWithValue("@CODOT" & i, detalle.Rows(i).Item("CODOT"))
                End If
            Next
            ' When no row is ticked nothing is sent, but the audit row below is still written and
            ' committed.
            If sql <> "" Then
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End If
            cmd.Parameters.Clear()

            'INSERTAR AUDITORIA
            auditoria.InsertarMovimiento("Autorizar Orden de Trabajo", "", " Cliente = " & funcion.Descripcion_Tabla("RTRIM(NOMBRE)+' '+RTRIM(APELLIDO)", "CLIENTES", "CODCLIENTE", codCliente, codEmpresa) & " Número de Orden = " & num, "", "", "", "", "", "", "", "", detalle.Rows.Count, 1, 0, 0, codUsuario, codEmpresa, cmd)

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("AutorizarOrdenTrabajo")
            Catch exRollback As Exception
                If Not (myTrans.Connection Is Nothing) Then
                    Return False
                End If
            End Try
            Return False
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function
    ''' <summary>
    ''' Returns the order only while it is authorised or rejected and not yet closed. It adds
    ''' FINALIZADO and ENTREGADO, both the text 'FALSE', for the grid to change before calling
    ''' Cierre.
    ''' </summary>
    Public Function DsRecorrerCierre(ByVal orden As Long) As DataTable
        dtCierre.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        sql = " SELECT " & vbCrLf &
            " S.CODSUCURSAL, " & vbCrLf &
            " RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, " & vbCrLf &
            " RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, " & vbCrLf &
            " TC.CODCOMPROBANTE, " & vbCrLf &
            " RTRIM(TC.NUMTIPOCOMPRO) AS NUMCOMPROBANTE, " & vbCrLf &
            " RTRIM(TC.DESCOMPROBANTE) AS TIPOCOMPROBANTE, " & vbCrLf &
            " OT.CODOT, OT.NUMOT AS NUMOT, " & vbCrLf &
            " T.CODTECNICO, " & vbCrLf &
            " RTRIM(T.NUMTECNICO) AS NUMTECNICO, " & vbCrLf &
            " RTRIM(T.DESTECNICO) AS DESTECNICO, " & vbCrLf &
            " CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103) AS FECHAMOVIMIENTO, " & vbCrLf &
            " CONVERT(VARCHAR(10), OT.FECHAPROCESO, 103) AS FECHAPROCESO, " & vbCrLf &
            " RTRIM(OT.OBSERVACION) AS OBSERVACION, " & vbCrLf &
            " MARCA, MODELO, ESN, ISNULL(OT.ESTADO, 0) AS GARANTIA,  " & vbCrLf &
            " 'FALSE' AS FINALIZADO, 'FALSE' AS ENTREGADO " & vbCrLf &
            " FROM OTCABECERA OT " & vbCrLf &
            " INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL " & vbCrLf &
            " INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE " & vbCrLf &
            " INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO " & vbCrLf &
            " WHERE OT.CODOT = " & orden & " " & vbCrLf &
            " AND (OT.FECHAAUTORI IS NOT NULL OR OT.FECHARECHAZADO IS NOT NULL) AND OT.FECHACIERRE IS NULL " & vbCrLf &
            " ORDER BY CAST(FECHAMOVIMIENTO AS DATETIME), NUMCOMPROBANTE, NUMOT "
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCierre)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtCierre
    End Function
    ''' <summary>
    ''' Marks the ticked orders as finished and, when also delivered, as closed, then writes one
    ''' audit row listing their numbers. On an error the exception is shown and the method ends at
    ''' the final Return False. No Rollback is called on this path.
    ''' </summary>
    Public Function Cierre(ByVal detalle As DataTable, ByVal codCliente As Long, ByVal codUsuario As Long, ByVal CodEmpresa As Long) As Boolean
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "CerrarOrdenTrabajo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        Try
            sql = ""
            Dim num As String
            For i = 0 To detalle.Rows.Count - 1
                ' Only rows marked FINALIZADO are processed. ENTREGADO on a row that is not
                ' finished does nothing.
                If detalle.Rows(i).Item("FINALIZADO") = True Then
                    cmd.Parameters.AddWithValue("@CODOT" & i, detalle.Rows(i).Item("CODOT"))
                    ' The FECHAFIN IS NULL guard keeps the first finishing date and user when an
                    ' order is finished again.
                    sql = sql & " UPDATE OTCABECERA " & _
                         " SET FECHAFIN = GETDATE(), " & _
                         " ESTADOFIN = 1, USUFIN = " & codUsuario & " " & _
                         " WHERE CODOT = @CODOT" & i & " AND " & vbCrLf & _
                         " FECHAFIN IS NULL " & vbCrLf
                    ' Closing is added only for finished rows and uses the same @CODOTi parameter.
                    ' FECHACIERRE IS NULL likewise keeps an earlier closing date.
                    If detalle.Rows(i).Item("ENTREGADO") = True Then
                        sql = sql & " UPDATE OTCABECERA " & _
                           " SET FECHACIERRE = GETDATE(), " & _
                           " ESTADOCIERRE = 1, USUCIERRE = " & codUsuario & " " & _
                           " WHERE CODOT = @CODOT" & i & " AND " & vbCrLf & _
                           " FECHACIERRE IS NULL " & vbCrLf
                    End If
                    ' Builds the same two-space separated list of order numbers as Autorizacion,
                    ' for the audit text.
                    num = num + "  " & detalle.Rows(i).Item("NUMOT")
                End If
            Next
            If sql <> "" Then
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End If
            cmd.Parameters.Clear()

            'INSERTAR AUDITORIA
            auditoria.InsertarMovimiento("Cerrar Orden de Trabajo", "", " Cliente = " & funcion.Descripcion_Tabla("RTRIM(NOMBRE)+' '+RTRIM(APELLIDO)", "CLIENTES", "CODCLIENTE", codCliente, CodEmpresa) & " Número de Orden = " & num, "", "", "", "", "", "", "", "", detalle.Rows.Count, 1, 0, 0, codUsuario, CodEmpresa, cmd)

            myTrans.Commit()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Lists the company's orders with their branch, voucher, technician and client. condicion is
    ''' appended word for word after the company filter, so it must be empty or start with AND, for
    ''' example " AND OT.CODCLIENTE = 5".
    ''' </summary>
    Public Function DsRecorrerConsulta(ByVal condicion As String, ByVal codEmpresa As Long) As DataTable
        dtConsulta.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' Authorisation and closing dates read "No" while NULL. Rows come sorted by branch,
        ' voucher and order number.
        sql = " SELECT S.CODSUCURSAL, " & _
            " RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, " & _
            " RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, " & _
            " TC.CODCOMPROBANTE, " & _
            " RTRIM(TC.NUMTIPOCOMPRO) AS NUMCOMPROBANTE, " & _
            " RTRIM(TC.DESCOMPROBANTE) AS TIPOCOMPROBANTE, " & _
            " OT.CODOT AS CODIGO, OT.NUMOT AS NUMERO, " & _
            " T.CODTECNICO, " & _
            " RTRIM(T.NUMTECNICO) AS NUMTECNICO, " & _
            " RTRIM(T.DESTECNICO) AS DESTECNICO, " & _
            " CL.CODCLIENTE, " & _
            " RTRIM(CL.NUMCLIENTE) AS NUMCLIENTE, " & _
            " RTRIM(CL.APELLIDO)+' '+RTRIM(CL.NOMBRE) AS DESCLIENTE, " & _
            " CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103) AS FECHAMOVIMIENTO, " & _
            " CONVERT(VARCHAR(10), OT.FECHAPROCESO, 103) AS FECHAPROCESO, " & _
            " ISNULL(CONVERT(VARCHAR(10), OT.FECHAAUTORI, 103), 'No') AS FECHAAUTORIZACION, " & _
            " ISNULL(CONVERT(VARCHAR(10), OT.FECHACIERRE, 103), 'No') AS FECHACIERRE, " & _
            " RTRIM(OT.OBSERVACION) AS OBSERVACION, " & _
            " MARCA, MODELO, ESN, ISNULL(OT.ESTADO, 0) AS GARANTIA " & _
            " FROM OTCABECERA OT INNER JOIN SUCURSAL S ON OT.CODSUCURSAL = S.CODSUCURSAL " & _
            " INNER JOIN TIPOCOMPROBANTE TC ON OT.CODCOMPROBANTE = TC.CODCOMPROBANTE " & _
            " INNER JOIN OTTECNICO T ON OT.CODTECNICO = T.CODTECNICO " & _
            " INNER JOIN CLIENTES CL ON OT.CODCLIENTE = CL.CODCLIENTE " & _
            " WHERE OT.CODEMPRESA = " & codEmpresa & " " & condicion & _
            " ORDER BY NUMSUCURSAL, NUMCOMPROBANTE, NUMERO"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtConsulta)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtConsulta
    End Function
    ''' <summary>
    ''' Returns an open reader with the sale price of the product on price list listaprecio. The
    ''' caller reads it and must close it before this instance runs another command. The connection
    ''' stays open, and the next Abrir on the instance reuses it.
    ''' </summary>
    Public Function sugerirprecio(ByVal listaprecio As Long, ByVal codproducto As Long) As SqlDataReader
        ser.Abrir(sqlc)
        sql = ""
        ' PRECIO is PRECIOVENTA, or 0 when NULL. PRECIOBRUTO is PRECIOVENTA times the COHEFICIENTE
        ' of the product's IVA row, for example 100 × 1.22 gives 122. DECIMALES comes from the
        ' price's currency.
        sql = "SELECT ISNULL(PRE.PRECIOVENTA,0) AS PRECIO, PRE.PRECIOVENTA * I.COHEFICIENTE AS PRECIOBRUTO, M.DECIMALES FROM PRECIO PRE INNER JOIN TIPOCLIENTE TCLI ON PRE.CODTIPOCLIENTE = TCLI.CODTIPOCLIENTE INNER JOIN PRODUCTOS PR ON PR.CODPRODUCTO = PRE.CODPRODUCTO INNER JOIN IVA I ON I.CODIVA = PR.CODIVA INNER JOIN MONEDA M ON M.CODMONEDA = PRE.CODMONEDA WHERE PRE.CODPRODUCTO = " & codproducto & " AND CODLISTA = " & listaprecio
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            dr = cmd.ExecuteReader()
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally

        End Try
        ' If ExecuteReader failed, the error has been shown and dr is returned as it stood before,
        ' either Nothing or the reader of an earlier call.
        Return dr
    End Function
    ''' <summary>
    ''' Counts the orders promised for fecha_prometido (dd/mm/yyyy) that are not yet closed, across
    ''' every CODEMPRESA. It returns 0 when the query fails.
    ''' </summary>
    Public Function OrdenesPrometidas(ByVal fecha_prometido As String) As Integer
        ser.Abrir(sqlc)
        sql = ""
        ' The date is compared as dd/mm/yyyy text, style 103, so fecha_prometido must use that
        ' exact form, for example "05/03/2024" and not "5/3/2024".
        sql = "SELECT COUNT(*) AS CANTIDAD FROM OTCABECERA WHERE CONVERT(VARCHAR(10), FECHAPROMETIDO, 103)= @FECHAPROMETIDO AND FECHACIERRE IS NULL"
        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@FECHAPROMETIDO", If(fecha_prometido, ""))
            dr = cmd.ExecuteReader()
            ' COUNT(*) always returns one row. When the read or the query fails, execution falls
            ' out of the function, which then returns the Integer default 0.
            If dr.Read() Then
                Return dr("CANTIDAD")
            End If
        Catch ex As Exception
        Finally
            cmd.Parameters.Clear()
            dr.Close()
        End Try
    End Function
    ''' <summary>
    ''' Loads the client's price list, then the product's description, VAT, family, currency and
    ''' price on that list. It returns both tables in a new Tablas object.
    ''' </summary>
    Public Function ConsultaProducto(ByVal codCliente As Integer, ByVal codProducto As Integer) As Tablas
        ser.Abrir(sqlc)
        Dim tabla As New Tablas
        Dim lista As String
        Try
            sql = ""
            ' The client's row goes to Cliente, and its CODLISTA chooses the list used for the
            ' product query.
            sql = " SELECT C.CODTIPOCLIENTE, C.CODLISTA CODLISTA " & _
                " FROM CLIENTES C WHERE CODCLIENTE = " & codCliente
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(tabla.Cliente)

            ' Takes the list from the first client row. When the client does not exist, Rows(0)
            ' throws, the error is shown below, and Producto is returned empty.
            lista = tabla.Cliente.Rows(0).Item("CODLISTA")

            sql = ""
            ' The condition on TL.CODLISTA drops the rows where the outer joins found no price on
            ' that list. A product with no price on the client's list therefore gives an empty
            ' Producto.
            sql = " SELECT P.DESPRODUCTO, P.ACTUALIZARSTOCK, P.CODIVA, I.NUMIVA, TL.CODMONEDA, M.NUMMONEDA, F.DESFAMILIA, F.CODFAMILIA, PR.PRECIOVENTA PRECIO " & _
                " FROM PRODUCTOS P " & _
                " LEFT OUTER JOIN FAMILIA F ON P.CODFAMILIA = F.CODFAMILIA " & _
                " LEFT OUTER JOIN PRECIO PR ON P.CODPRODUCTO = PR.CODPRODUCTO " & _
                " LEFT OUTER JOIN TIPOLISTA TL ON PR.CODLISTA = TL.CODLISTA " & _
                " LEFT OUTER JOIN MONEDA M ON TL.CODMONEDA = M.CODMONEDA " & _
                " LEFT OUTER JOIN IVA I ON P.CODIVA = I.CODIVA " & _
                " WHERE P.CODPRODUCTO = " & codProducto & " AND TL.CODLISTA = " & lista
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(tabla.Producto)
        Catch ex As Exception
            ' On an error the message is shown and whatever was already filled is returned.
            ' Callers must therefore check the row counts of both tables.
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return tabla
    End Function

End Class

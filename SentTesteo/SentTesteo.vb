' Records test orders for products assigned to a technician (header in TESTEO, lines in
' TESTEODETALLE), the later test results (lines in TESTEODETALLE_OBS plus a test date on the
' header), and reads both back for display. Each write method follows the same order: open the
' shared connection, start a named ReadCommitted transaction, bind the shared command to it, run
' the SQL, write an audit movement through that same command, then commit. Any exception rolls
' back and shows a message box. The connection, command, transaction, reader, adapter, loop
' counter and result tables are instance fields, so one instance runs one operation at a time and
' each method resets what it uses.
Option Strict Off
#Region "imports"
Imports System
Imports System.Data.SqlClient
Imports System.Data
Imports BD.ABD
Imports Funcion.Funcion
Imports SentAuditoria.Auditoria
#End Region

Public Class SentTesteo
    '================================================================================
    ' Definicion 
    '================================================================================

    Private objFuncion As New Global.Funcion.Funcion()
    ''' <summary>
    ''' Writes the audit movement at the end of every write method; it receives the command, so it
    ''' is called while that command is still bound to the open transaction.
    ''' </summary>
    Private objAuditoria As New Global.SentAuditoria.Auditoria()
    ''' <summary>
    ''' Opens and closes the shared connection sqlc; every method calls Abrir first and Cerrar in
    ''' its Finally block.
    ''' </summary>
    Private ser As New Global.BD.ABD
    ''' <summary>
    ''' Result tables live for the whole instance: each read method clears only their rows and
    ''' returns the same object, so a caller that keeps an earlier result sees it change on the next
    ''' read.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    Dim dtDescripcion As New DataTable("MOVIMIENTO")
    ''' <summary>
    ''' Shared by DsRecorrerDetalleTesteo and DsRecorrerDetalleOrdenTesteo. Only rows are cleared,
    ''' so Fill keeps adding the other query's missing columns, and after both have run the table
    ''' holds the columns of both.
    ''' </summary>
    Dim dtDetalle As New DataTable("DETALLE")
    ''' <summary>
    ''' One command reused by every method. Its parameters are cleared after each execution and
    ''' again in every Finally, so numbered parameters from one batch never reach the next
    ''' statement.
    ''' </summary>
    Private cmd As New SqlCommand
    Private sqlc As New SqlConnection
    ''' <summary>
    ''' Set again by each write method; Commit, Rollback and the command binding must all use the
    ''' transaction started in that same call.
    ''' </summary>
    Private myTrans As SqlTransaction
    Private sql As String
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter
    ''' <summary>
    ''' Field used as the row counter in every detail loop; its value also builds the parameter
    ''' suffixes and the LINEA numbers.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Este metodo inserta una orden de testeo.
    ''' </summary>
    ''' <param name="codTecnico">Codigo del tecnico asignado</param>
    ''' <param name="fechaAsignada">fecha de asignación de tareas</param>
    ''' <param name="fechaFin">Fecha limite para realizar la tarea</param>
    ''' <param name="ip">Ip de la computadora</param>
    ''' <param name="codSucursal">Codigo de la sucursal</param>
    ''' <param name="codComprobante">Codigo del comprobante</param>
    ''' <param name="codUsuario">Codigo usuario que efectuo la transaccion</param>
    ''' <param name="codEmpresa">Codigo de la empresa</param>
    ''' <param name="detalle">Detalle de la orden</param>
    ''' <returns>Devuelve Verdadero si se hizo correctamente, 
    ''' Falso sino.</returns>
    Public Function InsertarOrdenTesteo(
            codTecnico As Int64, fechaAsignada As String,
            fechaFin As String, ip As String,
            codSucursal As Int64, codComprobante As Int64,
            codUsuario As Int64, codEmpresa As Int64,
            ByVal detalle As DataTable) As Boolean


        ' Filled from the first batch's result and written as a literal into every detail INSERT,
        ' so the lines point at the header created in the same transaction.
        Dim codigo As Int64
        Dim numero As String

        ' BeginTransaction needs an open connection, so Abrir must come first.
        ser.Abrir(sqlc)
        ' The name given here is the one passed to Rollback in the Catch block; both must stay the
        ' same.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarOrdenTesteo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        ' Assigning to the function name sets the result returned if the Try block finishes; only
        ' the Catch path returns False.
        InsertarOrdenTesteo = True
        Try

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Aqui insertamos en la tabla testeo cabecera 
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            sql = ""
            ' One batch does four steps in order: new CODTESTEO = highest existing + 1 (41 becomes
            ' 42, an empty table gives 1); order number = DETPC.ULTIMO + 1 for this company,
            ' branch, IP and voucher type (a NULL ULTIMO gives 1); insert the header; write the
            ' number back to ULTIMO so the next order on that station continues from it; and
            ' return both values. If no DETPC row matches, the subquery yields NULL, @NUMORDEN is
            ' NULL and the UPDATE changes no row.
            sql = "DECLARE @CODIGO AS INTEGER, @NUMORDEN INTEGER " &
                    "SET @CODIGO = (SELECT ISNULL(MAX(CODTESTEO),0) + 1 " &
                                        "FROM TESTEO) " &
                    "SET @NUMORDEN = (SELECT ISNULL(D.ULTIMO+1,1) AS ULTIMO " &
                                           "FROM DETPC D " &
                                          "WHERE D.CODEMPRESA = " & codEmpresa &
                                            " AND D.CODSUCURSAL = " & codSucursal &
                                            " AND D.IP = @IP" &
                                            " AND D.CODCOMPROBANTE = " & codComprobante & ") " &
                    "INSERT INTO TESTEO(" &
                           "CODTESTEO, CODCOMPROBANTE, " &
                           "CODEMPRESA, CODSUCURSAL, " &
                           "CODTECNICO,  NUMTESTEO, " &
                            "FECHAASIGNADA, FECHAFIN, " &
                           "FECGRA, CODUSUARIO) " &
                    "VALUES(@CODIGO, " & codComprobante & ", " &
                           "" & codEmpresa & ", " & codSucursal & ", " &
                    "" & codTecnico & ", @NUMORDEN, " &
                    "@FECHAASIGNADA, @FECHAFIN, " &
                   "GETDATE(), " & codUsuario & ") " & vbNewLine &
                    "UPDATE DETPC SET ULTIMO = @NUMORDEN " &
                        "WHERE " &
                        "IP = @IP " &
                        "AND CODEMPRESA = " & codEmpresa & " " &
                        "AND CODSUCURSAL = " & codSucursal & " " &
                        "AND CODCOMPROBANTE = " & codComprobante & " " & vbNewLine &
                     "SELECT @CODIGO AS CODIGO, @NUMORDEN AS NUMERO"
            cmd.CommandText = sql
            ' If() turns a Nothing argument into an empty string, because a parameter holding
            ' Nothing is not sent to the server.
            cmd.Parameters.AddWithValue("@IP", If(ip, ""))
            cmd.Parameters.AddWithValue("@FECHAASIGNADA", If(fechaAsignada, ""))
            cmd.Parameters.AddWithValue("@FECHAFIN", If(fechaFin, ""))
            ' ExecuteReader runs the whole batch; the INSERT and UPDATE run before the final
            ' SELECT produces the single row read below.
            dr = cmd.ExecuteReader()
            ' Parameters are cleared right away, because the detail loop adds numbered ones to the
            ' same command.
            cmd.Parameters.Clear()
            ' The reader is closed inside this block, and it must be closed before the command
            ' runs again on the same connection.
            If dr.HasRows = True Then
                dr.Read()
                codigo = dr("CODIGO")
                numero = dr("NUMERO")
                dr.Close()
            End If


            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Aqui insertamos en la tabla testeo detalle 
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            sql = ""
            ' Every detail row becomes one INSERT in a single batch; the row index i gives unique
            ' parameter names (@CODPRODUCTO0, @CODPRODUCTO1, ...) and LINEA = i + 1, so lines are
            ' numbered from 1 in grid order.
            For i = 0 To detalle.Rows.Count - 1
                Dim cantidad As String = detalle.Rows(i).Item("CANTIDAD")
                ' CANTIDAD is taken as comma-decimal text with dots as thousands marks: "1.234,56"
                ' becomes "1234,56" and then "1234.56", which the invariant parse reads as
                ' 1234.56. Any dot is always dropped, so "2.5" parses as 25.
                cantidad = cantidad.Replace(".", "").Replace(",", ".")
                ' Only the header code and line number are put into the text; product, quantity
                ' and remark travel as parameters.
                sql = sql & "INSERT INTO TESTEODETALLE(" &
                      "LINEA, CODTESTEO, CODPRODUCTO, " &
                      "CANTIDADASIGNADA, OBSERVACION) " &
                 "VALUES(" & i + 1 & ", " & codigo & ", " &
                 "@CODPRODUCTO" & i & ", @CANTIDAD" & i & ", @OBSERVACION" & i & ")" & vbNewLine
                cmd.Parameters.AddWithValue("@CODPRODUCTO" & i, detalle.Rows(i).Item("CODPRODUCTO"))
                cmd.Parameters.AddWithValue("@CANTIDAD" & i, Decimal.Parse(cantidad, Globalization.CultureInfo.InvariantCulture))
                ' Concatenating with "" turns a DBNull remark into an empty string before it is
                ' bound.
                cmd.Parameters.AddWithValue("@OBSERVACION" & i, "" & detalle.Rows(i).Item("OBSERVACION"))
            Next

            ' With an empty detail table sql stays empty; the command is still executed with that
            ' text.
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            ' The movement text joins the branch lookup with the voucher lookup, then " Recibido
            ' por = " and the technician lookup, each done by key and company. The document number
            ' is the order number read back above. The three numeric flags are 1, 0, 0 here and in
            ' InsertarTesteo, 0, 1, 0 in both modify methods and 0, 0, 1 in both delete methods.
            objAuditoria.InsertarMovimiento("Orden de Testeo", objFuncion.Descripcion_Tabla("DESSUCURSAL",
                                                                                           "SUCURSAL",
                                                                                           "CODSUCURSAL",
                                                                                           codSucursal,
                                                                                           codEmpresa),
                                         objFuncion.Descripcion_Tabla("DESCOMPROBANTE",
                                                                                           "TIPOCOMPROBANTE",
                                                                                           "CODCOMPROBANTE",
                                                                                           codComprobante,
                                                                                           codEmpresa) & " Recibido por = " & objFuncion.Descripcion_Tabla("DESTECNICO",
                                                                                           "OTTECNICO",
                                                                                           "CODTECNICO",
                                                                                           codTecnico,
                                                                                           codEmpresa),
                                         numero, "", "", "", fechaAsignada,
                                         Now.ToShortDateString, "", "", detalle.Rows.Count,
                                         1, 0, 0,
                                         codUsuario, codEmpresa, cmd)


            ' Header, DETPC counter, lines and audit become visible together only here; any
            ' earlier exception leaves none of them in place.
            myTrans.Commit()

        Catch ex As Exception
            ' Rollback is in its own Try so that a failed rollback, for example on a connection
            ' that has already dropped, does not escape the method.
            Try
                myTrans.Rollback("InsertarOrdenTesteo")
                MsgBox(ex.ToString)
            Catch
                ' Both branches end in False: this one returns at once, otherwise control falls
                ' through to the Return below.
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ' Runs on success and failure alike, leaving the shared command empty and the
            ' connection closed for the next call.
            cmd.Parameters.Clear()
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Records test results for an existing order: sets its test date and adds one
    ''' TESTEODETALLE_OBS row per detail row, all in one transaction with the audit movement. It
    ''' adds rows without deleting earlier ones, so ModificarTesteo is the call for saving changes
    ''' to a test that already has results.
    ''' </summary>
    Public Function InsertarTesteo(
            codOrdenTesteo As Int64, fechaTesteo As String,
            ByVal detalle As DataTable,
            codSucursal As Int64, codEmpresa As Int64,
            codComprobante As Int64, codUsuario As Int64,
            codTecnico As Int64, numTesteo As String) As Boolean
        ser.Abrir(sqlc)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarTesteo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        InsertarTesteo = True
        Try
            sql = ""
            ' The order code is written into the text; only the date goes as a parameter, and
            ' Nothing becomes an empty string.
            sql = "UPDATE TESTEO SET FECHATESTEO = @FECHATESTEO WHERE CODTESTEO = " & codOrdenTesteo
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@FECHATESTEO", If(fechaTesteo, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Aqui insertamos en la tabla testeo detalle 
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            sql = ""
            ' Same batching as the order lines: one INSERT per row, parameters suffixed with i,
            ' LINEA = i + 1, and FECGRA set by the server to the save time.
            For i = 0 To detalle.Rows.Count - 1
                Dim cantidad As String = detalle.Rows(i).Item("CANTIDAD")
                cantidad = cantidad.Replace(".", "").Replace(",", ".")
                ' An empty failure code is stored as NULL rather than empty text; with Option
                ' Strict Off the comparison with "" is resolved at run time on the cell value.
                Dim cod_motivo As Object = If(detalle.Rows(i).Item("CODMOTIVO_FALLA") = "", DBNull.Value, detalle.Rows(i).Item("CODMOTIVO_FALLA"))
                ' ESTADO and the failure code come straight from the row; CANTIDAD goes through
                ' the same comma-to-dot conversion as in the order methods.
                sql = sql & "INSERT INTO TESTEODETALLE_OBS(" &
                      "LINEA, CODTESTEO, CODPRODUCTO, " &
                      "CANTIDAD, OBSERVACION, ESTADO, CODMOTIVO_FALLA, FECGRA) " &
                 "VALUES(" & i + 1 & ", " & codOrdenTesteo & ", " &
                 "@CODPRODUCTO" & i & ", @CANTIDAD" & i & ", @OBSERVACION" & i & ", " &
                 "@ESTADO" & i & ", @CODMOTIVO_FALLA" & i & ", GETDATE())" & vbNewLine
                cmd.Parameters.AddWithValue("@CODPRODUCTO" & i, detalle.Rows(i).Item("CODPRODUCTO"))
                cmd.Parameters.AddWithValue("@CANTIDAD" & i, Decimal.Parse(cantidad, Globalization.CultureInfo.InvariantCulture))
                cmd.Parameters.AddWithValue("@OBSERVACION" & i, "" & detalle.Rows(i).Item("OBSERVACION"))
                cmd.Parameters.AddWithValue("@ESTADO" & i, detalle.Rows(i).Item("ESTADO"))
                cmd.Parameters.AddWithValue("@CODMOTIVO_FALLA" & i, cod_motivo)
            Next

            ' All result rows go in one round trip; if any INSERT fails, the Catch block rolls
            ' back the date change too.
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            ' Audited under "Testeo" with the test number given by the caller and the test date as
            ' the reference date.
            objAuditoria.InsertarMovimiento("Testeo", objFuncion.Descripcion_Tabla("DESSUCURSAL",
                                                                                           "SUCURSAL",
                                                                                           "CODSUCURSAL",
                                                                                           codSucursal,
                                                                                           codEmpresa),
                                         objFuncion.Descripcion_Tabla("DESCOMPROBANTE",
                                                                                           "TIPOCOMPROBANTE",
                                                                                           "CODCOMPROBANTE",
                                                                                           codComprobante,
                                                                                           codEmpresa) & " Recibido por = " & objFuncion.Descripcion_Tabla("DESTECNICO",
                                                                                           "OTTECNICO",
                                                                                           "CODTECNICO",
                                                                                           codTecnico,
                                                                                           codEmpresa),
                                         numTesteo, "", "", "", fechaTesteo,
                                         Now.ToShortDateString, "", "", detalle.Rows.Count,
                                         1, 0, 0,
                                         codUsuario, codEmpresa, cmd)


            ' Date, result rows and audit commit together.
            myTrans.Commit()

        Catch ex As Exception
            Try
                myTrans.Rollback("InsertarTesteo")
                MsgBox(ex.ToString)
            Catch
                If myTrans.Connection IsNot Nothing Then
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
    ''' Saves a test that already has results: updates the test date and inserts only the rows added
    ''' since the last save. Rows already stored keep their database values, so edits to them are
    ''' not written here.
    ''' </summary>
    Public Function ModificarTesteo(codigo As Int64, fechaTesteo As String,
                                       ByVal detalle As DataTable,
                                       codSucursal As Int64, codEmpresa As Int64, codComprobante As Int64,
                                       codUsuario As Int64, codTecnico As Int64, numtesteo As String) As Boolean
        ser.Abrir(sqlc)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarTesteo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        ModificarTesteo = True
        Try

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Actualizamos a tabla testeo 
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            sql = ""
            ' Only FECHATESTEO changes on the header; technician, dates and assigned lines stay as
            ' they are.
            sql = " UPDATE TESTEO SET FECHATESTEO = @FECHATESTEO " &
                   " WHERE CODTESTEO = " & codigo
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@FECHATESTEO", If(fechaTesteo, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()


            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Insertamos a tabla testeo detalle 
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            sql = ""
            ' The loop runs over every row, but the guard below lets only unsaved rows build SQL.
            For i = 0 To detalle.Rows.Count - 1

                If ("" & detalle.Rows(i).Item("FECGRA")) = "" Then
                    Dim cantidad As String = detalle.Rows(i).Item("CANTIDAD")
                    cantidad = cantidad.Replace(".", "").Replace(",", ".")
                    Dim cod_motivo As Object = If(detalle.Rows(i).Item("CODMOTIVO_FALLA") = "", DBNull.Value, detalle.Rows(i).Item("CODMOTIVO_FALLA"))
                    ' Same INSERT shape as InsertarTesteo, so rows saved either way read back the
                    ' same through DsRecorrerDetalleTesteo.
                    sql = sql & "INSERT INTO TESTEODETALLE_OBS(" &
                          "LINEA, CODTESTEO, CODPRODUCTO, " &
                          "CANTIDAD, OBSERVACION, ESTADO, CODMOTIVO_FALLA, FECGRA) " &
                     "VALUES(" & i + 1 & ", " & codigo & ", " &
                     "@CODPRODUCTO" & i & ", @CANTIDAD" & i & ", @OBSERVACION" & i & " ," &
                     "@ESTADO" & i & ", @CODMOTIVO_FALLA" & i & ", GETDATE())" & vbNewLine
                    cmd.Parameters.AddWithValue("@CODPRODUCTO" & i, detalle.Rows(i).Item("CODPRODUCTO"))
                    cmd.Parameters.AddWithValue("@CANTIDAD" & i, Decimal.Parse(cantidad, Globalization.CultureInfo.InvariantCulture))
                    cmd.Parameters.AddWithValue("@OBSERVACION" & i, "" & detalle.Rows(i).Item("OBSERVACION"))
                    cmd.Parameters.AddWithValue("@ESTADO" & i, detalle.Rows(i).Item("ESTADO"))
                    cmd.Parameters.AddWithValue("@CODMOTIVO_FALLA" & i, cod_motivo)
                End If
            Next

            ' If every row already has FECGRA, there is nothing to insert and only the date changes.
            If sql <> "" Then
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End If
            ' Cleared even when nothing ran, because the loop adds no parameters without building
            ' SQL as well.
            cmd.Parameters.Clear()

            ' Flags 0, 1, 0 set this movement apart from the insert in InsertarTesteo, which sends
            ' the same "Testeo" label.
            objAuditoria.InsertarMovimiento("Testeo", objFuncion.Descripcion_Tabla("DESSUCURSAL",
                                                                                           "SUCURSAL",
                                                                                           "CODSUCURSAL",
                                                                                           codSucursal,
                                                                                           codEmpresa),
                                         objFuncion.Descripcion_Tabla("DESCOMPROBANTE",
                                                                                           "TIPOCOMPROBANTE",
                                                                                           "CODCOMPROBANTE",
                                                                                           codComprobante,
                                                                                           codEmpresa) & " Recibido por = " & objFuncion.Descripcion_Tabla("DESTECNICO",
                                                                                           "OTTECNICO",
                                                                                           "CODTECNICO",
                                                                                           codTecnico,
                                                                                           codEmpresa),
                                         numtesteo, "", "", "", fechaTesteo,
                                         Now.ToShortDateString, "", "", detalle.Rows.Count,
                                         0, 1, 0,
                                         codUsuario, codEmpresa, cmd)


            myTrans.Commit()

        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarTesteo")
                MsgBox(ex.ToString)
            Catch
                If myTrans.Connection IsNot Nothing Then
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
    ''' Updates an order header (technician, assigned and due dates, user and save time) and, unless
    ''' sinDetalle is True, replaces its whole list of assigned lines. Result rows in
    ''' TESTEODETALLE_OBS are not touched.
    ''' </summary>
    Public Function ModificarOrdenTesteo(codigo As Int64, codTecnico As Int64,
                                        fechaAsignada As String, fechaFin As String,
                                      codUsuario As Int64, ByVal detalle As DataTable,
                                      codEmpresa As Int64, codSucursal As Int64,
                                      numtesteo As String, codComprobante As Int64,
                                      sinDetalle As Boolean) As Boolean
        ser.Abrir(sqlc)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarOrdenTesteo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        ModificarOrdenTesteo = True
        Try

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Actualizamos a tabla testeo 

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            sql = ""
            ' FECGRA is reset to the server time on every edit, which moves the order later in the
            ' FECGRA order used by DsRecorrerCodigo.
            sql = " UPDATE TESTEO SET FECHAFIN = @FECHAFIN , " &
                             "CODTECNICO = " & codTecnico & ",  " &
                             "FECHAASIGNADA = @FECHAASIGNADA, " &
                             " FECGRA = GETDATE(), " &
                             "CODUSUARIO = " & codUsuario & "  WHERE CODTESTEO = " & codigo
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@FECHAFIN", If(fechaFin, ""))
            cmd.Parameters.AddWithValue("@FECHAASIGNADA", If(fechaAsignada, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()


            ' When sinDetalle is True only the header changes and the stored lines stay as they
            ' are; the audit still records detalle.Rows.Count.
            If sinDetalle Then

            Else


                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                'Eliminamos a tabla testeodetalle 
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                sql = "DELETE FROM TESTEODETALLE WHERE CODTESTEO = " & codigo
                ' Old lines are deleted before the new ones are inserted, so LINEA can restart at
                ' 1 without clashing with the earlier numbering.
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()


                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                'Insertamos a tabla testeo detalle 
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                sql = ""
                ' Rebuilds every line from the table with the same parameter naming and quantity
                ' conversion as InsertarOrdenTesteo; an empty table after the delete leaves the
                ' order with no lines.
                For i = 0 To detalle.Rows.Count - 1
                    Dim cantidad As String = detalle.Rows(i).Item("CANTIDAD")
                    cantidad = cantidad.Replace(".", "").Replace(",", ".")
                    sql = sql & "INSERT INTO TESTEODETALLE(LINEA, CODTESTEO, CODPRODUCTO, " &
                                        "CANTIDADASIGNADA, OBSERVACION) " &
                                  "VALUES(" & i + 1 & ", " & codigo & ", " &
                                    "@CODPRODUCTO" & i & ", @CANTIDAD" & i & ", @OBSERVACION" & i & ")" & vbNewLine
                    cmd.Parameters.AddWithValue("@CODPRODUCTO" & i, detalle.Rows(i).Item("CODPRODUCTO"))
                    cmd.Parameters.AddWithValue("@CANTIDAD" & i, Decimal.Parse(cantidad, Globalization.CultureInfo.InvariantCulture))
                    cmd.Parameters.AddWithValue("@OBSERVACION" & i, "" & detalle.Rows(i).Item("OBSERVACION"))
                Next

                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
                cmd.Parameters.Clear()
            End If

            ' Audited as a modification (0, 1, 0) with the assigned date as the reference date.
            objAuditoria.InsertarMovimiento("Testeo", objFuncion.Descripcion_Tabla("DESSUCURSAL",
                                                                                           "SUCURSAL",
                                                                                           "CODSUCURSAL",
                                                                                           codSucursal,
                                                                                           codEmpresa),
                                         objFuncion.Descripcion_Tabla("DESCOMPROBANTE",
                                                                                           "TIPOCOMPROBANTE",
                                                                                           "CODCOMPROBANTE",
                                                                                           codComprobante,
                                                                                           codEmpresa) & " Recibido por = " & objFuncion.Descripcion_Tabla("DESTECNICO",
                                                                                           "OTTECNICO",
                                                                                           "CODTECNICO",
                                                                                           codTecnico,
                                                                                           codEmpresa),
                                         numtesteo, "", "", "", fechaAsignada,
                                         Now.ToShortDateString, "", "", detalle.Rows.Count,
                                         0, 1, 0,
                                         codUsuario, codEmpresa, cmd)


            myTrans.Commit()

        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarOrdenTesteo")
                MsgBox(ex.ToString)
            Catch
                If myTrans.Connection IsNot Nothing Then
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
    ''' Deletes an order: lines first, then the header, then the audit movement, in one transaction.
    ''' Rows in TESTEODETALLE_OBS for the same code are not deleted here.
    ''' </summary>
    Public Function EliminarOrdenTesteo(codigo As Int64, codTecnico As Int64,
                                      fechaAsignada As String, ByVal detalle As DataTable,
                                      codSucursal As Int64, codComprobante As Int64,
                                      codUsuario As Int64, codEmpresa As Int64) As Boolean
        ser.Abrir(sqlc)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarOrdenTesteo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        EliminarOrdenTesteo = True
        ' Not assigned before it is passed to the audit call, so the movement is sent Nothing as
        ' the document number.
        Dim numorden As String
        Try

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Eliminamos a tabla testeodetalle 
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            sql = "DELETE FROM TESTEODETALLE WHERE CODTESTEO = " & codigo
            ' Lines go first, so the header is never gone while lines still refer to its code.
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Eliminamos a tabla testeo 
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            sql = "DELETE FROM TESTEO WHERE CODTESTEO = " & codigo
            ' If the code matches no header, both DELETEs affect no rows, and the audit and commit
            ' still run, returning True.
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            ' Uses " Asignado a = " instead of " Recibido por = " before the technician name, and
            ' the delete flags 0, 0, 1.
            objAuditoria.InsertarMovimiento("Testeo", objFuncion.Descripcion_Tabla("DESSUCURSAL",
                                                                                           "SUCURSAL",
                                                                                           "CODSUCURSAL",
                                                                                           codSucursal,
                                                                                           codEmpresa),
                                         objFuncion.Descripcion_Tabla("DESCOMPROBANTE",
                                                                                           "TIPOCOMPROBANTE",
                                                                                           "CODCOMPROBANTE",
                                                                                           codComprobante,
                                                                                           codEmpresa) & " Asignado a = " & objFuncion.Descripcion_Tabla("DESTECNICO",
                                                                                           "OTTECNICO",
                                                                                           "CODTECNICO",
                                                                                           codTecnico,
                                                                                           codEmpresa),
                                         numorden, "", "", "", fechaAsignada,
                                         Now.ToShortDateString, "", "", detalle.Rows.Count,
                                         0, 0, 1,
                                         codUsuario, codEmpresa, cmd)


            myTrans.Commit()

        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarOrdenTesteo")
                MsgBox(ex.ToString)
            Catch
                If myTrans.Connection IsNot Nothing Then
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
    ''' Removes a test's results while keeping the order: deletes all its TESTEODETALLE_OBS rows and
    ''' clears FECHATESTEO, so the order reads as untested again.
    ''' </summary>
    Public Function EliminarTesteo(codigo As Int64, codTecnico As Int64,
                                   fechaAsignada As String, ByVal detalle As DataTable,
                                   codSucursal As Int64, codComprobante As Int64,
                                   codUsuario As Int64, codEmpresa As Int64) As Boolean
        ser.Abrir(sqlc)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarTesteo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans
        EliminarTesteo = True
        ' Passed to the audit call without being assigned, so the document number is Nothing there
        ' as well.
        Dim n_orden As String
        Try

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Eliminamos a tabla testeodetallen_obs
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            sql = "DELETE FROM TESTEODETALLE_OBS WHERE CODTESTEO = " & codigo
            ' Every result row of the order is removed, both the first save and any rows added
            ' later by ModificarTesteo.
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'Actualizamos a tabla testeo 
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            sql = "UPDATE TESTEO SET FECHATESTEO = NULL WHERE CODTESTEO = " & codigo
            ' NULL here comes back as an empty string from DsRecorrerDescripcion, whose ISNULL
            ' covers FECHATESTEO.
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            ' Same movement shape as EliminarOrdenTesteo, with the delete flags 0, 0, 1.
            objAuditoria.InsertarMovimiento("Testeo", objFuncion.Descripcion_Tabla("DESSUCURSAL",
                                                                                           "SUCURSAL",
                                                                                           "CODSUCURSAL",
                                                                                           codSucursal,
                                                                                           codEmpresa),
                                         objFuncion.Descripcion_Tabla("DESCOMPROBANTE",
                                                                                           "TIPOCOMPROBANTE",
                                                                                           "CODCOMPROBANTE",
                                                                                           codComprobante,
                                                                                           codEmpresa) & " Asignado a = " & objFuncion.Descripcion_Tabla("DESTECNICO",
                                                                                           "OTTECNICO",
                                                                                           "CODTECNICO",
                                                                                           codTecnico,
                                                                                           codEmpresa),
                                         n_orden, "", "", "", fechaAsignada,
                                         Now.ToShortDateString, "", "", detalle.Rows.Count,
                                         0, 0, 1,
                                         codUsuario, codEmpresa, cmd)


            myTrans.Commit()

        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarTesteo")
                MsgBox(ex.ToString)
            Catch
                If myTrans.Connection IsNot Nothing Then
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
    ''' Returns every order code of a company, oldest save first. It needs no transaction, and any
    ''' error is ignored, so a failed query returns whatever rows were filled before the failure,
    ''' possibly none.
    ''' </summary>
    Public Function DsRecorrerCodigo(codEmpresa As Int64) As DataTable
        dtCodigo.Rows.Clear()
        ser.Abrir(sqlc)
        da = New SqlDataAdapter()
        sql = ""
        ' Ordered by FECGRA, which ModificarOrdenTesteo refreshes, so an edited order moves to the
        ' end.
        sql = "SELECT CODTESTEO FROM TESTEO WHERE CODEMPRESA = " & codEmpresa & " ORDER BY FECGRA "

        Try
            ' The command may still hold a transaction from an earlier write; once that write has
            ' committed or rolled back the transaction no longer has a connection, and the command
            ' runs without one.
            cmd.Connection = sqlc
            cmd.CommandText = sql

            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
        Finally
            ser.Cerrar(sqlc)
        End Try
        ' The same DataTable instance is returned on every call.
        Return dtCodigo
    End Function

    ''' <summary>
    ''' Loads the header of one order with the numbers and names of its voucher type, branch and
    ''' technician, to fill a form.
    ''' </summary>
    Public Function DsRecorrerDescripcion(codigo As Int64) As DataTable
        dtDescripcion.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' Dates use style 103 (dd/mm/yyyy) so the form gets display text; FECHATESTEO is an empty
        ' string until results are saved. The inner joins mean an order whose voucher type, branch
        ' or technician has no matching row returns no header at all.
        sql = " SELECT R.CODTESTEO, R.CODCOMPROBANTE, RTRIM(TC.NUMTIPOCOMPRO) AS NUMTIPOCOMPRO, " & vbNewLine &
                " RTRIM(TC.DESCOMPROBANTE) AS DESCOMPROBANTE," & vbNewLine &
                " R.CODSUCURSAL, RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL, " & vbNewLine &
                " RTRIM(S.DESSUCURSAL) DESSUCURSAL, R.CODTECNICO, RTRIM(T.NUMTECNICO) AS NUMTECNICO, " & vbNewLine &
                " RTRIM(T.DESTECNICO) AS DESTECNICO, R.NUMTESTEO, CONVERT(VARCHAR(10),R.FECHAASIGNADA,103) AS FECHAASIGNADA," & vbNewLine &
                " CONVERT(VARCHAR(10),R.FECHAFIN,103) AS FECHAFIN, ISNULL(CONVERT(VARCHAR(10),R.FECHATESTEO,103), '') AS FECHATESTEO " & vbNewLine &
                " FROM TESTEO R " & vbNewLine &
                " INNER JOIN TIPOCOMPROBANTE TC ON TC.CODCOMPROBANTE = R.CODCOMPROBANTE " & vbNewLine &
                " INNER JOIN SUCURSAL S ON S.CODSUCURSAL = R.CODSUCURSAL " & vbNewLine &
                " INNER JOIN OTTECNICO T ON T.CODTECNICO = R.CODTECNICO " & vbNewLine &
                " WHERE R.CODTESTEO = " & codigo & ""

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql

            da = New SqlDataAdapter(cmd)
            da.Fill(dtDescripcion)
        Catch ex As Exception
            ' Unlike DsRecorrerCodigo, this method shows the error, then returns the cleared or
            ' partly filled table.
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dtDescripcion
    End Function

    ''' <summary>
    ''' Loads the saved test results of one order in line order, with product barcode and name and
    ''' the failure reason when there is one.
    ''' </summary>
    Public Function DsRecorrerDetalleTesteo(codigo As Int64) As DataTable
        dtDetalle.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' FECGRA is selected so ModificarTesteo can tell stored rows from new ones; NULL failure
        ' fields come back as empty strings, which is what the empty-code test in the write
        ' methods expects.
        sql = " SELECT RD.CODPRODUCTO, RTRIM(P.CODIGOBARRA) AS CODIGOBARRA, " & vbNewLine &
                " ISNULL(RTRIM(P.DESPRODUCTO), '') AS DESPRODUCTO, RD.CANTIDAD CANTIDAD, RD.ESTADO ESTADO,  " & vbNewLine &
                " ISNULL(RD.OBSERVACION, '') OBSERVACION, ISNULL(M.DESMOTIVO_FALLA, '') DESMOTIVO_FALLA, ISNULL(RTRIM(M.NUMMOTIVO_FALLA), '') NUMMOTIVO_FALLA,  " & vbNewLine &
                " ISNULL(CONVERT(VARCHAR(20),M.CODMOTIVO_FALLA), '') CODMOTIVO_FALLA, ISNULL(RD.FECGRA, '') FECGRA" & vbNewLine &
                " FROM TESTEODETALLE_OBS RD  " & vbNewLine &
                " INNER JOIN PRODUCTOS P ON P.CODPRODUCTO = RD.CODPRODUCTO  " & vbNewLine &
                " LEFT JOIN MOTIVO_FALLA M ON RD.CODMOTIVO_FALLA = M.CODMOTIVO_FALLA " & vbNewLine &
                " WHERE RD.CODTESTEO = " & codigo & " " &
                " ORDER BY RD.LINEA "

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
    ''' Loads the assigned lines of one order in line order, renaming CANTIDADASIGNADA to CANTIDAD
    ''' so the same column name feeds InsertarOrdenTesteo and ModificarOrdenTesteo when the grid is
    ''' saved again.
    ''' </summary>
    Public Function DsRecorrerDetalleOrdenTesteo(codigo As Int64) As DataTable
        dtDetalle.Rows.Clear()
        ser.Abrir(sqlc)
        sql = ""
        ' The product name has no ISNULL here, unlike the result query, so a missing name comes
        ' back as DBNull.
        sql = "SELECT RD.CODPRODUCTO, RTRIM(P.CODIGOBARRA) AS CODIGOBARRA, RTRIM(P.DESPRODUCTO) AS DESPRODUCTO, RD.CANTIDADASIGNADA CANTIDAD, RD.OBSERVACION " &
                "FROM [TESTEODETALLE] RD " &
                "INNER JOIN PRODUCTOS P ON P.CODPRODUCTO = RD.CODPRODUCTO " &
                "WHERE RD.CODTESTEO = " & codigo & " " &
                "ORDER BY RD.LINEA"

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
        ' Returns the dtDetalle instance also used by DsRecorrerDetalleTesteo, so calling one of
        ' the two replaces the rows the other returned.
        Return dtDetalle
    End Function

End Class

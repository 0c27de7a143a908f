''' <summary>
''' Writes the audit row of each change. The row goes through the caller's command, so it joins the
''' caller's transaction and is kept or rolled back with the change it records. The command's text
''' and parameters are given back as they were.
''' </summary>
Public Class Auditoria

    ''' <summary>
    ''' A movement (an order, a test, ...): alta, modificacion and baja are 1,0,0 for a new one,
    ''' 0,1,0 for a change and 0,0,1 for a deletion.
    ''' </summary>
    Public Sub InsertarMovimiento(ByVal modulo As String, ByVal sucursal As String, ByVal descripcion As String, ByVal numero As String, ByVal dato1 As String, ByVal dato2 As String, ByVal dato3 As String, ByVal fechaMovimiento As String, ByVal fechaProceso As String, ByVal dato4 As String, ByVal dato5 As String, ByVal cantidadLineas As Integer, ByVal alta As Integer, ByVal modificacion As Integer, ByVal baja As Integer, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal cmd As SqlCommand)
        Ejecutar(cmd, "INSERT INTO AUDITORIAMOVIMIENTO(MODULO, SUCURSAL, DESCRIPCION, NUMERO, DATO1, DATO2, DATO3, FECHAMOVIMIENTO, FECHAPROCESO, DATO4, DATO5, CANTIDADLINEAS, ALTA, MODIFICACION, BAJA, CODUSUARIO, CODEMPRESA, FECGRA) " &
                 "VALUES(@MODULO, @SUCURSAL, @DESCRIPCION, @NUMERO, @DATO1, @DATO2, @DATO3, @FECHAMOVIMIENTO, @FECHAPROCESO, @DATO4, @DATO5, @CANTIDADLINEAS, @ALTA, @MODIFICACION, @BAJA, @CODUSUARIO, @CODEMPRESA, GETDATE())",
                 "@MODULO", modulo, "@SUCURSAL", sucursal, "@DESCRIPCION", descripcion, "@NUMERO", numero, "@DATO1", dato1, "@DATO2", dato2, "@DATO3", dato3,
                 "@FECHAMOVIMIENTO", fechaMovimiento, "@FECHAPROCESO", fechaProceso, "@DATO4", dato4, "@DATO5", dato5, "@CANTIDADLINEAS", cantidadLineas,
                 "@ALTA", alta, "@MODIFICACION", modificacion, "@BAJA", baja, "@CODUSUARIO", codUsuario, "@CODEMPRESA", codEmpresa)
    End Sub

    ''' <summary>
    ''' A record of a master table (a branch, a failure reason, ...), with the same flags.
    ''' </summary>
    Public Sub InsertarTabla(ByVal modulo As String, ByVal codigo As String, ByVal descripcion As String, ByVal alta As Integer, ByVal modificacion As Integer, ByVal baja As Integer, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal cmd As SqlCommand)
        Ejecutar(cmd, "INSERT INTO AUDITORIATABLA(MODULO, CODIGO, DESCRIPCION, ALTA, MODIFICACION, BAJA, CODUSUARIO, CODEMPRESA, FECGRA) " &
                 "VALUES(@MODULO, @CODIGO, @DESCRIPCION, @ALTA, @MODIFICACION, @BAJA, @CODUSUARIO, @CODEMPRESA, GETDATE())",
                 "@MODULO", modulo, "@CODIGO", codigo, "@DESCRIPCION", descripcion, "@ALTA", alta, "@MODIFICACION", modificacion, "@BAJA", baja,
                 "@CODUSUARIO", codUsuario, "@CODEMPRESA", codEmpresa)
    End Sub

    ''' <summary>
    ''' Runs sql on cmd with the pairs of name and value (Nothing becomes ''), then puts the
    ''' command's own text and parameters back. A failure reaches the caller, who rolls back.
    ''' </summary>
    Private Sub Ejecutar(ByVal cmd As SqlCommand, ByVal sql As String, ByVal ParamArray pares() As Object)
        Dim texto As String = cmd.CommandText
        Dim parametros(cmd.Parameters.Count - 1) As SqlParameter
        cmd.Parameters.CopyTo(parametros, 0)
        cmd.Parameters.Clear()
        Try
            cmd.CommandText = sql
            For i As Integer = 0 To pares.Length - 1 Step 2
                cmd.Parameters.AddWithValue(pares(i), If(pares(i + 1), ""))
            Next
            cmd.ExecuteNonQuery()
        Finally
            cmd.Parameters.Clear()
            cmd.Parameters.AddRange(parametros)
            cmd.CommandText = texto
        End Try
    End Sub
End Class

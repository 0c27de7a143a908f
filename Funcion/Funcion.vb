''' <summary>
''' Helpers that the forms and the data classes share: the look-up of one value in a table, the
''' checks of the codes typed in a form, the default currency and its rates, and the access control
''' of the menus. Each call opens and closes its own connection through BD.ABD, so it reads apart
''' from a transaction that the caller may hold open.
''' </summary>
Public Class Funcion
    Private ser As New BD.ABD

    ''' <summary>
    ''' A TextBox that carries the description of its code (lbl) and the FECGRA of the line it edits.
    ''' </summary>
    Public Class txt_new
        Inherits TextBox
        Public lbl As New Label
        Public fecgra As New Label
    End Class

#Region "Consultas"
    ''' <summary>
    ''' Runs one query; the values go in as @P0, @P1, ... in the order given.
    ''' </summary>
    Public Function Consultar(ByVal sql As String, ByVal ParamArray valores() As Object) As DataSet
        Dim sqlc As New SqlConnection
        Dim ds As New DataSet
        ser.Abrir(sqlc)
        Try
            Dim cmd As New SqlCommand(sql, sqlc)
            For i As Integer = 0 To valores.Length - 1
                cmd.Parameters.AddWithValue("@P" & i, If(valores(i), DBNull.Value))
            Next
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(ds)
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' The value of campo in the first row where clave = valor (and CODEMPRESA = codEmpresa when one
    ''' is given), or DBNull when no row matches. The query stays on one line with the parts in this
    ''' order, so a caller may end clave with "--" to cut the rest, or open campo with "''), (" to
    ''' read a column without RTRIM.
    ''' </summary>
    Private Function Valor(ByVal campo As String, ByVal tabla As String, ByVal clave As String, ByVal dato As Object, ByVal codEmpresa As Object) As Object
        Dim sql As String = "SELECT RTRIM(" & campo & ") AS VALOR FROM " & tabla & " WHERE " & clave & " = @P0"
        If codEmpresa IsNot Nothing Then sql = sql & " AND CODEMPRESA = @P1"
        Dim resultado As DataTable = Consultar(sql, dato, codEmpresa).Tables(0)
        If resultado.Rows.Count = 0 Then Return DBNull.Value
        Return resultado.Rows(0)("VALOR")
    End Function

    Public Function Descripcion_Tabla(ByVal campo As String, ByVal tabla As String, ByVal clave As String, ByVal dato As Object, ByVal codEmpresa As Long) As String
        Return "" & Valor(campo, tabla, clave, dato, codEmpresa)
    End Function

    ''' <summary>
    ''' Descripcion_Tabla for a table without CODEMPRESA.
    ''' </summary>
    Public Function Descripcion_Tabla2(ByVal campo As String, ByVal tabla As String, ByVal clave As String, ByVal dato As Object) As String
        Return "" & Valor(campo, tabla, clave, dato, Nothing)
    End Function

    ''' <summary>
    ''' The value as a whole number; 0 when no row matches or the value is NULL.
    ''' </summary>
    Public Function Validar_Tabla(ByVal campo As String, ByVal tabla As String, ByVal clave As String, ByVal dato As Object, ByVal codEmpresa As Long) As Long
        Return CLng(Val("" & Valor(campo, tabla, clave, dato, codEmpresa)))
    End Function

    ''' <summary>
    ''' True when a row matches and its value is not NULL.
    ''' </summary>
    Public Function Validar_Tabla_cod_string(ByVal campo As String, ByVal tabla As String, ByVal clave As String, ByVal dato As Object, ByVal codEmpresa As Long) As Boolean
        Return Not IsDBNull(Valor(campo, tabla, clave, dato, codEmpresa))
    End Function

    ''' <summary>
    ''' The value as a number; 0 when no row matches. Without codEmpresa the table needs no CODEMPRESA.
    ''' </summary>
    Public Function Numero_Tabla(ByVal campo As String, ByVal tabla As String, ByVal clave As String, ByVal dato As Object, Optional ByVal codEmpresa As Object = Nothing) As Decimal
        Return CDec(Val("" & Valor(campo, tabla, clave, dato, codEmpresa)))
    End Function
#End Region

#Region "Validaciones de codigos"
    ''' <summary>
    ''' While boton (the form's Grabar) is enabled, finds the number typed in texto: when it exists
    ''' the code goes to texto.Tag and the description to etiqueta, and "0" is returned; otherwise
    ''' texto, its Tag and etiqueta are cleared and the message is returned. An empty texto clears
    ''' the Tag and etiqueta and returns "0".
    ''' </summary>
    Public Function validacion_codigo_tabla_dependiente(ByVal boton As Button, ByVal texto As TextBox, ByVal etiqueta As Label, ByVal campoCodigo As String, ByVal tabla As String, ByVal campoDescripcion As String, ByVal campoNumero As String, ByVal codEmpresa As Long) As String
        If Not boton.Enabled Then Return "0"
        If texto.Text.Trim = "" Then
            texto.Tag = 0
            etiqueta.Text = ""
            Return "0"
        End If
        Dim resultado As DataTable = Consultar("SELECT " & campoCodigo & " AS CODIGO, RTRIM(" & campoDescripcion & ") AS DESCRIPCION FROM " & tabla & " WHERE " & campoNumero & " = @P0 AND CODEMPRESA = @P1", texto.Text.Trim, codEmpresa).Tables(0)
        If resultado.Rows.Count = 0 Then
            texto.Text = ""
            texto.Tag = 0
            etiqueta.Text = ""
            Return "El código ingresado no existe"
        End If
        texto.Tag = resultado.Rows(0)("CODIGO")
        etiqueta.Text = "" & resultado.Rows(0)("DESCRIPCION")
        Return "0"
    End Function

    Public Function validacion_codigo_tabla_dependiente(ByVal boton As Button, ByVal texto As txt_new, ByVal campoCodigo As String, ByVal tabla As String, ByVal campoDescripcion As String, ByVal campoNumero As String, ByVal codEmpresa As Long) As String
        Return validacion_codigo_tabla_dependiente(boton, texto, texto.lbl, campoCodigo, tabla, campoDescripcion, campoNumero, codEmpresa)
    End Function

    ''' <summary>
    ''' A bound of a range: shows the description of the number typed in texto, or returns a message
    ''' when it does not exist. An empty texto is no bound and returns "0".
    ''' </summary>
    Public Function descripcion_rango(ByVal texto As TextBox, ByVal etiqueta As Label, ByVal campoNumero As String, ByVal tabla As String, ByVal campoDescripcion As String, ByVal codEmpresa As Long) As String
        etiqueta.Text = ""
        If texto.Text.Trim = "" Then Return "0"
        Dim descripcion As Object = Valor(campoDescripcion, tabla, campoNumero, texto.Text.Trim, codEmpresa)
        If IsDBNull(descripcion) Then Return "El código ingresado no existe"
        etiqueta.Text = descripcion
        Return "0"
    End Function

    ''' <summary>
    ''' While boton is enabled, a number typed in codigo for a new record must not belong to another
    ''' record (campoCodigo other than codigo.Tag): then codigo is cleared and the message returned.
    ''' </summary>
    Public Function crear_validated_codigo(ByVal boton As Button, ByVal codigo As TextBox, ByVal descripcion As TextBox, ByVal campoCodigo As String, ByVal tabla As String, ByVal campoNumero As String, ByVal codEmpresa As Long) As String
        If Not boton.Enabled OrElse codigo.Text.Trim = "" Then Return "0"
        Dim resultado As DataTable = Consultar("SELECT " & campoCodigo & " AS CODIGO FROM " & tabla & " WHERE " & campoNumero & " = @P0 AND CODEMPRESA = @P1 AND " & campoCodigo & " <> @P2", codigo.Text.Trim, codEmpresa, CLng(Val("" & codigo.Tag))).Tables(0)
        If resultado.Rows.Count = 0 Then Return "0"
        codigo.Text = ""
        codigo.Focus()
        Return "El código ingresado ya existe"
    End Function
#End Region

#Region "Monedas"
    ''' <summary>
    ''' Table "Table" with the row of campoPrioridad = 1 (the default) in the columns campoCodigo,
    ''' campoNumero and campoDescripcion.
    ''' </summary>
    Public Function Predeterminado(ByVal campoCodigo As String, ByVal campoNumero As String, ByVal campoDescripcion As String, ByVal tabla As String, ByVal codEmpresa As Long, ByVal campoPrioridad As String) As DataSet
        Return Consultar("SELECT " & campoCodigo & " AS " & campoCodigo & ", RTRIM(" & campoNumero & ") AS " & campoNumero & ", RTRIM(" & campoDescripcion & ") AS " & campoDescripcion & " FROM " & tabla & " WHERE CODEMPRESA = @P0 AND " & campoPrioridad & " = 1", codEmpresa)
    End Function

    ''' <summary>
    ''' The sale rates of codMoneda on fecha (dd/mm/yyyy).
    ''' </summary>
    Public Function Moneda_Cotizacion(ByVal codEmpresa As Long, ByVal codMoneda As Object, ByVal fecha As String) As DataSet
        Return Consultar("SELECT COTIZACION1VENTA, COTIZACION2VENTA, MONEDA1, MONEDA2 FROM COTIZACION WHERE CODEMPRESA = @P0 AND CODMONEDA = @P1 AND CONVERT(VARCHAR(10), FECHA, 103) = @P2", codEmpresa, codMoneda, If(fecha, ""))
    End Function

    ''' <summary>
    ''' The sale rates loaded for fecha (dd/mm/yyyy), in the two currencies they are given in.
    ''' </summary>
    Public Function Moneda_Cotizacion2(ByVal codEmpresa As Long, ByVal fecha As String) As DataSet
        Return Consultar("SELECT COTIZACION1VENTA AS Cotizacion1Venta, COTIZACION2VENTA AS Cotizacion2Venta, MONEDA1, MONEDA2 FROM COTIZACION WHERE CODEMPRESA = @P0 AND CONVERT(VARCHAR(10), FECHA, 103) = @P1 ORDER BY CODMONEDA", codEmpresa, If(fecha, ""))
    End Function

    ''' <summary>
    ''' True when the default currency (PRIORIDAD 1) has decimals.
    ''' </summary>
    Public Function DecimalPrincipal(ByVal codEmpresa As Long) As Boolean
        Dim resultado As DataTable = Consultar("SELECT DECIMALES FROM MONEDA WHERE CODEMPRESA = @P0 AND PRIORIDAD = 1", codEmpresa).Tables(0)
        Return resultado.Rows.Count > 0 AndAlso Val("" & resultado.Rows(0)("DECIMALES")) <> 0
    End Function
#End Region

#Region "Control de acceso"
    ''' <summary>
    ''' The MODULOUSUARIO row that lets the user into the module (named by its DESMODULO) of the
    ''' system in the company; no row means no right.
    ''' </summary>
    Private Function Permisos(ByVal modulo As String, ByVal numSistema As Integer, ByVal codUsuario As Long, ByVal tablaModulos As String, ByVal tablaUsuario As String, ByVal tablaSistemas As String, ByVal tablaModuloUsuario As String, ByVal codEmpresa As Long) As DataTable
        Return Consultar("SELECT MU.CODMODULO, MU.BOTON1, MU.BOTON2, MU.BOTON3, MU.BOTON4, MU.BOTON5, MU.BOTON6, MU.BOTON7, MU.BOTON8, MU.BOTON9 FROM " & tablaModuloUsuario & " MU INNER JOIN " & tablaModulos & " M ON M.CODMODULO = MU.CODMODULO INNER JOIN " & tablaSistemas & " S ON S.NUMSISTEMA = M.NUMSISTEMA INNER JOIN " & tablaUsuario & " U ON U.CODUSUARIO = MU.CODUSUARIO WHERE M.DESMODULO = @P0 AND M.NUMSISTEMA = @P1 AND MU.CODUSUARIO = @P2 AND MU.CODEMPRESA = @P3", If(modulo, ""), numSistema, codUsuario, codEmpresa).Tables(0)
    End Function

    ''' <summary>
    ''' The module's code when the user may enter it, 0 when not.
    ''' </summary>
    Public Function Entrar_OpciondeMenu(ByVal codUsuario As Long, ByVal modulo As String, ByVal codEmpresa As Long, ByVal numSistema As Integer) As Integer
        Dim permiso As DataTable = Permisos(modulo, numSistema, codUsuario, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", codEmpresa)
        If permiso.Rows.Count = 0 Then Return 0
        Return CInt(permiso.Rows(0)("CODMODULO"))
    End Function

    ''' <summary>
    ''' Hides each button whose BOTONn (n = its place in botones) is not 1, all of them when the user
    ''' has no right to the module; False when the user has no right to the module.
    ''' </summary>
    Private Function Otorgar(ByVal modulo As String, ByVal numSistema As Integer, ByVal codUsuario As Long, ByVal tablaModulos As String, ByVal tablaUsuario As String, ByVal tablaSistemas As String, ByVal tablaModuloUsuario As String, ByVal codEmpresa As Long, ByVal ParamArray botones() As Control) As Boolean
        Dim permiso As DataTable = Permisos(modulo, numSistema, codUsuario, tablaModulos, tablaUsuario, tablaSistemas, tablaModuloUsuario, codEmpresa)
        For i As Integer = 0 To botones.Length - 1
            If permiso.Rows.Count = 0 OrElse Val("" & permiso.Rows(0)("BOTON" & (i + 1))) <> 1 Then botones(i).Visible = False
        Next
        Return permiso.Rows.Count > 0
    End Function

    Public Function Otorgarpermisos_(ByVal modulo As String, ByVal numSistema As Integer, ByVal codUsuario As Long, ByVal tablaModulos As String, ByVal tablaUsuario As String, ByVal tablaSistemas As String, ByVal tablaModuloUsuario As String, ByVal codEmpresa As Long) As Boolean
        Return Otorgar(modulo, numSistema, codUsuario, tablaModulos, tablaUsuario, tablaSistemas, tablaModuloUsuario, codEmpresa)
    End Function

    Public Function Otorgarpermisos_reportes(ByVal modulo As String, ByVal numSistema As Integer, ByVal codUsuario As Long, ByVal tablaModulos As String, ByVal tablaUsuario As String, ByVal tablaSistemas As String, ByVal tablaModuloUsuario As String, ByVal cmdMostrar As Control, ByVal codEmpresa As Long) As Boolean
        Return Otorgar(modulo, numSistema, codUsuario, tablaModulos, tablaUsuario, tablaSistemas, tablaModuloUsuario, codEmpresa, cmdMostrar)
    End Function

    Public Function Otorgarpermisos_sin_reporte(ByVal modulo As String, ByVal numSistema As Integer, ByVal codUsuario As Long, ByVal tablaModulos As String, ByVal tablaUsuario As String, ByVal tablaSistemas As String, ByVal tablaModuloUsuario As String, ByVal boton1 As Control, ByVal boton2 As Control, ByVal boton3 As Control, ByVal boton4 As Control, ByVal boton5 As Control, ByVal boton6 As Control, ByVal boton7 As Control, ByVal boton8 As Control, ByVal codEmpresa As Long) As Boolean
        Return Otorgar(modulo, numSistema, codUsuario, tablaModulos, tablaUsuario, tablaSistemas, tablaModuloUsuario, codEmpresa, boton1, boton2, boton3, boton4, boton5, boton6, boton7, boton8)
    End Function

    Public Function Otorgarpermisos_sin_reporte_anular(ByVal modulo As String, ByVal numSistema As Integer, ByVal codUsuario As Long, ByVal tablaModulos As String, ByVal tablaUsuario As String, ByVal tablaSistemas As String, ByVal tablaModuloUsuario As String, ByVal boton1 As Control, ByVal boton2 As Control, ByVal boton3 As Control, ByVal boton4 As Control, ByVal boton5 As Control, ByVal boton6 As Control, ByVal boton7 As Control, ByVal boton8 As Control, ByVal boton9 As Control, ByVal codEmpresa As Long) As Boolean
        Return Otorgar(modulo, numSistema, codUsuario, tablaModulos, tablaUsuario, tablaSistemas, tablaModuloUsuario, codEmpresa, boton1, boton2, boton3, boton4, boton5, boton6, boton7, boton8, boton9)
    End Function
#End Region
End Class

''' <summary>
''' The program's folder.
''' </summary>
Public Class Sistema
    ''' <summary>
    ''' The folder of the program, with a closing separator when conBarra is True.
    ''' </summary>
    Public Function AppPath(ByVal conBarra As Boolean) As String
        Dim carpeta As String = Application.StartupPath.TrimEnd(IO.Path.DirectorySeparatorChar)
        If conBarra Then carpeta = carpeta & IO.Path.DirectorySeparatorChar
        Return carpeta
    End Function
End Class

''' <summary>
''' The search list that every lookup field opens ("*" key). Buscar_Tabla leaves the chosen row
''' in the Campo_* fields; a list closed without a choice leaves key 0 and empty texts, which is
''' what the callers test.
''' </summary>
Public Module MdBuscador

    Public Campo_clave_tablas As Long
    Public Campo_numero_tablas As String = ""
    Public Campo_descripcion_tablas As String = ""

    ''' <summary>
    ''' Shows the rows of <paramref name="tabla"/> that meet <paramref name="condicion"/> and lets
    ''' the user pick one.
    ''' </summary>
    ''' <param name="tabla">The FROM: a table, or tables with their joins and aliases.</param>
    ''' <param name="campoDescripcion">Column or expression returned in Campo_descripcion_tablas.</param>
    ''' <param name="campoClave">Key column returned in Campo_clave_tablas.</param>
    ''' <param name="campoNumero">Column or expression returned in Campo_numero_tablas (the number
    ''' the user types in the field).</param>
    ''' <param name="titulo">Caption of the list.</param>
    ''' <param name="condicion">WHERE ending in "CODEMPRESA = ", to which the company is appended;
    ''' empty means "CODEMPRESA = " (single tables).</param>
    ''' <param name="opcion1">Empty in every call; not used.</param>
    ''' <param name="opcion2">Empty in every call; not used.</param>
    ''' <param name="campo1">Extra column shown (empty: none), with its header titulo1; the same
    ''' for campo2..campo4.</param>
    ''' <param name="opcion3">Empty in every call; not used.</param>
    Public Sub Buscar_Tabla(ByVal tabla As String, ByVal campoDescripcion As String, ByVal campoClave As String,
                            ByVal campoNumero As String, ByVal titulo As String, ByVal condicion As String,
                            ByVal opcion1 As String, ByVal opcion2 As String,
                            ByVal campo1 As String, ByVal titulo1 As String, ByVal campo2 As String, ByVal titulo2 As String,
                            ByVal campo3 As String, ByVal titulo3 As String, ByVal campo4 As String, ByVal titulo4 As String,
                            ByVal opcion3 As String)
        Dim campos() As String = {campo1, campo2, campo3, campo4}
        Dim titulos() As String = {titulo1, titulo2, titulo3, titulo4}
        Dim encabezados As New List(Of String)
        Dim sql As String
        Dim dt As DataTable

        Campo_clave_tablas = 0
        Campo_numero_tablas = ""
        Campo_descripcion_tablas = ""
        If condicion.Trim = "" Then condicion = "CODEMPRESA = "

        sql = "SELECT " & campoClave & " AS CLAVE, " & campoNumero & " AS NUMERO, " & campoDescripcion & " AS DESCRIPCION"
        For i As Integer = 0 To 3
            If campos(i).Trim <> "" Then
                encabezados.Add(titulos(i))
                sql = sql & ", " & campos(i) & " AS CAMPO" & encabezados.Count
            End If
        Next
        sql = sql & " FROM " & tabla & " WHERE " & condicion & EmpCodigo

        Try
            dt = LeerTabla(sql)
        Catch ex As Exception
            Mensaje(ex.Message)
            Exit Sub
        End Try

        Dim frm As New frmBuscador(titulo, dt, encabezados)
        If frm.ShowDialog() = DialogResult.OK Then
            Campo_clave_tablas = CLng(frm.Elegida("CLAVE"))
            Campo_numero_tablas = Trim(frm.Elegida("NUMERO").ToString)
            Campo_descripcion_tablas = Trim(frm.Elegida("DESCRIPCION").ToString)
        End If
        frm.Dispose()
    End Sub

End Module

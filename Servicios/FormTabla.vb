''' <summary>
''' The record screen of a master table, kept as Sucursal keeps branches: navigation, search, new,
''' modify (save and cancel) and delete, each change with its audit row in the same transaction.
''' A named screen (Pais, Monedas, ...) is a subclass that gives the table and its fields. A record
''' is named by Clave (an integer expression) and, in a table without its own key (compuesta),
''' also by Numero; otherwise Clave is the key column, made as MAX + 1 when a record is saved.
''' </summary>
Public Class FormTabla
    Inherits Form

    Friend WithEvents cmdNuevo, cmdModificar, cmdGrabar, cmdCancelar, cmdEliminar As Button
    Friend WithEvents cmdPrimero, cmdAnterior, cmdSiguiente, cmdUltimo, cmdBuscar As Button

    Protected Enum TipoCampo
        Texto
        Numero
        Fecha
        Marca
        Busqueda
    End Enum

    ''' <summary>
    ''' A field: its column, caption and control; Falta is the message when it is left empty ("" if
    ''' it may be); EsClave marks the fields that name the record (fixed while it is modified). A
    ''' Busqueda keeps the picked key in the Tag of its box, the description in Etiqueta. A field
    ''' kept in another table is read through its Lectura and saved by the subclass (Aparte).
    ''' </summary>
    Protected Class Campo
        Public Columna, Titulo, Falta, Tabla, CampoClave, CampoNumero, CampoDescripcion, Lectura As String
        Public Tipo As TipoCampo
        Public EsClave As Boolean
        Public Control As Control
        Public Etiqueta As Label
    End Class

    Protected Modulo, Tabla, Clave, Numero, Descripcion, Orden As String
    Protected Compuesta, PorEmpresa As Boolean
    ' An extra column of the search list and its caption.
    Protected Extra, TituloExtra As String
    Protected Campos As New List(Of Campo)
    Protected codClave As Long
    Protected codNumero As String = ""
    Private dtCodigo As DataTable
    Private posicion As Integer
    Private auditoria As New SentAuditoria.Auditoria

    ''' <summary>
    ''' A table with its own key (clave, numero and descripcion are columns) gets the code and
    ''' description fields that Sucursal checks; a compuesta one gives its expressions and fields.
    ''' </summary>
    Public Sub New(ByVal modulo As String, ByVal tabla As String, ByVal clave As String, ByVal numero As String, ByVal descripcion As String,
                   Optional ByVal compuesta As Boolean = False, Optional ByVal tituloDescripcion As String = "Descripción")
        Me.Modulo = modulo : Me.Tabla = tabla : Me.Clave = clave : Me.Compuesta = compuesta
        Me.Numero = If(compuesta, numero, "RTRIM(" & numero & ")") : Me.Descripcion = descripcion
        Orden = clave
        PorEmpresa = clave <> "CODEMPRESA"
        Name = String.Intern(Me.GetType().Name)
        Text = modulo
        KeyPreview = True
        cmdNuevo = Boton("Nuevo", 0) : cmdModificar = Boton("Modificar", 1) : cmdGrabar = Boton("Grabar", 2)
        cmdCancelar = Boton("Cancelar", 3) : cmdEliminar = Boton("Eliminar", 4) : cmdPrimero = Boton("Primero", 5)
        cmdAnterior = Boton("Anterior", 6) : cmdSiguiente = Boton("Siguiente", 7) : cmdUltimo = Boton("Ultimo", 8) : cmdBuscar = Boton("Buscar", 9)
        If Not compuesta Then
            Agregar(TipoCampo.Texto, numero, "Código", "Ingrese un código", True)
            Agregar(TipoCampo.Texto, descripcion, tituloDescripcion, "Ingrese una Descripción")
        End If
    End Sub

    ''' <summary>
    ''' The buttons stand in two columns on the right, as in Sucursal.
    ''' </summary>
    Private Function Boton(ByVal texto As String, ByVal i As Integer) As Button
        Boton = New Button With {.Name = "cmd" & texto, .Text = "&" & texto, .Size = New Size(96, 23), .Location = New Point(537 + 95 * (i \ 5), 16 + 24 * (i Mod 5))}
        Controls.Add(Boton)
    End Function

    ''' <summary>
    ''' Adds a field below the last one; a Busqueda names the table it picks from ('*' opens the
    ''' list) with its key, number and description columns.
    ''' </summary>
    Protected Sub Agregar(ByVal tipo As TipoCampo, ByVal columna As String, ByVal titulo As String, Optional ByVal falta As String = "",
                          Optional ByVal esClave As Boolean = False, Optional ByVal tabla As String = "", Optional ByVal campoClave As String = "",
                          Optional ByVal campoNumero As String = "", Optional ByVal campoDescripcion As String = "", Optional ByVal lectura As String = Nothing)
        Dim c As New Campo With {.Tipo = tipo, .Columna = columna, .Titulo = titulo, .Falta = falta, .EsClave = esClave, .Tabla = tabla,
                                 .CampoClave = campoClave, .CampoNumero = campoNumero, .CampoDescripcion = campoDescripcion, .Lectura = lectura}
        Dim y As Integer = 16 + 24 * Campos.Count
        Controls.Add(New Label With {.Text = titulo, .Location = New Point(-8, y), .Size = New Size(160, 20), .TextAlign = ContentAlignment.MiddleRight})
        If tipo = TipoCampo.Marca Then
            c.Control = New CheckBox With {.Location = New Point(160, y), .Size = New Size(20, 20)}
        Else
            c.Control = New TextBox With {.Location = New Point(160, y), .Size = New Size(If(tipo = TipoCampo.Texto, 368, 100), 20)}
        End If
        c.Control.Name = columna
        Controls.Add(c.Control)
        AddHandler c.Control.KeyPress, AddressOf Campo_KeyPress
        If tipo = TipoCampo.Busqueda Then
            c.Etiqueta = New Label With {.Name = "lbl" & columna, .Location = New Point(264, y), .Size = New Size(264, 20)}
            Controls.Add(c.Etiqueta)
            AddHandler c.Control.Validated, AddressOf Busqueda_Validated
        End If
        Campos.Add(c)
        ClientSize = New Size(740, Math.Max(140, y + 40))
    End Sub

#Region "Load y botones"
    Private Sub _Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Limpiar()
        AsignarEventos(Me)
        HabilitarBotones(True)
        VerificarDatos(True)
        Mover(0)
    End Sub

    Private Sub Boton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNuevo.Click, cmdModificar.Click, cmdGrabar.Click,
            cmdCancelar.Click, cmdEliminar.Click, cmdPrimero.Click, cmdAnterior.Click, cmdSiguiente.Click, cmdUltimo.Click, cmdBuscar.Click
        If sender Is cmdNuevo Then
            HabilitarBotones(False)
            Limpiar()
            Campos(0).Control.Focus()
        ElseIf sender Is cmdModificar Then
            ' The fields that name the record stay as loaded: the update is keyed by them.
            HabilitarBotones(False)
            Fijar(True)
            cmdGrabar.Text = "&Grabar Mod."
        ElseIf sender Is cmdGrabar Then
            Grabar()
        ElseIf sender Is cmdCancelar Then
            ' A new record given up shows the record of the navigation again.
            Terminar()
            If codClave = 0 Then Mover(posicion) Else Mostrar(codClave, codNumero)
        ElseIf sender Is cmdEliminar Then
            Borrar()
        ElseIf sender Is cmdPrimero Then
            Mover(0)
        ElseIf sender Is cmdAnterior Then
            Mover(posicion - 1)
        ElseIf sender Is cmdSiguiente Then
            Mover(posicion + 1)
        ElseIf sender Is cmdUltimo Then
            Mover(Integer.MaxValue)
        ElseIf sender Is cmdBuscar Then
            ' A record picked is shown without moving the position of the navigation.
            Buscar_Tabla(Tabla, Descripcion, Clave, Numero, "Buscar " & Modulo, If(PorEmpresa, "", "CODEMPRESA > 0 OR CODEMPRESA = "), "", "",
                         If(Extra, ""), If(TituloExtra, ""), "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then Mostrar(Campo_clave_tablas, Campo_numero_tablas)
        End If
    End Sub

    ''' <summary>
    ''' Edit mode (False) enables only save and cancel.
    ''' </summary>
    Private Sub HabilitarBotones(ByVal habilitar As Boolean)
        For Each b As Button In {cmdNuevo, cmdModificar, cmdEliminar, cmdPrimero, cmdAnterior, cmdSiguiente, cmdUltimo, cmdBuscar}
            b.Enabled = habilitar
        Next
        cmdGrabar.Enabled = Not habilitar
        cmdCancelar.Enabled = Not habilitar
    End Sub

    Private Sub Fijar(ByVal fijo As Boolean)
        For Each c As Campo In Campos
            If c.EsClave AndAlso TypeOf c.Control Is TextBox Then CType(c.Control, TextBox).ReadOnly = fijo
        Next
    End Sub

    Private Sub Terminar()
        Fijar(False)
        HabilitarBotones(True)
        cmdGrabar.Text = "&Grabar"
        cmdNuevo.Focus()
        VerificarDatos(True)
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = ChrW(Keys.Escape) Then Close()
    End Sub

    ''' <summary>
    ''' Enter goes to the next field; '*' in a Busqueda opens its list.
    ''' </summary>
    Private Sub Campo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim c As Campo = Campos.Find(Function(x) x.Control Is sender)
        If e.KeyChar = vbCr Then
            SelectNextControl(c.Control, True, True, False, True)
            e.Handled = True
        ElseIf e.KeyChar = "*"c And c.Tipo = TipoCampo.Busqueda Then
            e.Handled = True
            If CType(c.Control, TextBox).ReadOnly Then Exit Sub
            Buscar_Tabla(c.Tabla, c.CampoDescripcion, c.CampoClave, c.CampoNumero, "Buscar " & c.Titulo, "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                c.Control.Tag = Campo_clave_tablas
                c.Control.Text = Campo_numero_tablas
                c.Etiqueta.Text = Campo_descripcion_tablas
            End If
        End If
    End Sub

    Private Sub Busqueda_Validated(ByVal sender As Object, ByVal e As EventArgs)
        Dim c As Campo = Campos.Find(Function(x) x.Control Is sender)
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, CType(c.Control, TextBox), c.Etiqueta, c.CampoClave, c.Tabla, c.CampoDescripcion, c.CampoNumero, EmpCodigo))
    End Sub
#End Region

#Region "Registro en pantalla"
    Private Sub Limpiar()
        codClave = 0 : codNumero = ""
        For Each c As Campo In Campos
            If TypeOf c.Control Is CheckBox Then CType(c.Control, CheckBox).Checked = False Else c.Control.Text = ""
            c.Control.Tag = 0
            If c.Etiqueta IsNot Nothing Then c.Etiqueta.Text = ""
        Next
    End Sub

    ''' <summary>
    ''' The list of records is read again after each change (as Sucursal's CargarDatos).
    ''' </summary>
    Private Sub VerificarDatos(ByVal cargar As Boolean)
        If cargar OrElse dtCodigo Is Nothing Then dtCodigo = Lista()
    End Sub

    ''' <summary>
    ''' Shows the record at position i of the list, kept within it.
    ''' </summary>
    Private Sub Mover(ByVal i As Integer)
        VerificarDatos(False)
        If dtCodigo.Rows.Count = 0 Then Exit Sub
        posicion = Math.Max(0, Math.Min(i, dtCodigo.Rows.Count - 1))
        Dim fila As DataRow = dtCodigo.Rows(posicion)
        Mostrar(CLng(fila(0)), If(dtCodigo.Columns.Count > 1, "" & fila(1), ""))
    End Sub

    Private Sub Mostrar(ByVal clave As Long, ByVal numero As String)
        Dim dt As DataTable = Leer(clave, numero)
        Limpiar()
        If dt.Rows.Count = 0 Then Exit Sub
        codClave = clave : codNumero = numero
        For Each c As Campo In Campos
            Dim valor As Object = dt.Rows(0)(c.Columna)
            Select Case c.Tipo
                Case TipoCampo.Marca
                    CType(c.Control, CheckBox).Checked = Val("" & valor) = 1
                Case TipoCampo.Busqueda
                    c.Control.Tag = Val("" & valor)
                    c.Control.Text = funcion.Descripcion_Tabla(c.CampoNumero, c.Tabla, c.CampoClave, c.Control.Tag, EmpCodigo)
                    c.Etiqueta.Text = funcion.Descripcion_Tabla(c.CampoDescripcion, c.Tabla, c.CampoClave, c.Control.Tag, EmpCodigo)
                Case Else
                    c.Control.Text = "" & valor
            End Select
        Next
    End Sub

    ''' <summary>
    ''' The value that a field saves: a number for Numero, 1/0 for Marca, the key or NULL for
    ''' Busqueda, the text (dd/mm/yyyy for Fecha, NULL when empty) otherwise.
    ''' </summary>
    Protected Function Valor(ByVal c As Campo) As Object
        Dim numero As Decimal
        Select Case c.Tipo
            Case TipoCampo.Marca : Return If(CType(c.Control, CheckBox).Checked, 1, 0)
            Case TipoCampo.Busqueda : Return If(Val("" & c.Control.Tag) = 0, DBNull.Value, CLng(Val("" & c.Control.Tag)))
            Case TipoCampo.Numero
                Decimal.TryParse(c.Control.Text, numero)
                Return numero
            Case TipoCampo.Fecha : Return If(c.Control.Text.Trim = "", DBNull.Value, c.Control.Text.Trim)
        End Select
        Return c.Control.Text.Trim
    End Function

    ''' <summary>
    ''' What the audit row records of a field: the description of a Busqueda, else its text.
    ''' </summary>
    Protected Function Dato(ByVal i As Integer) As String
        Return If(Campos(i).Etiqueta Is Nothing, Campos(i).Control.Text.Trim, Campos(i).Etiqueta.Text)
    End Function
#End Region

#Region "Grabar y eliminar"
    Private Sub Grabar()
        For Each c As Campo In Campos
            If c.Falta <> "" AndAlso ("" & Valor(c)).Trim = "" Then
                Mensaje(c.Falta)
                c.Control.Focus()
                Exit Sub
            End If
        Next
        ' The caption tells the mode, as in Sucursal: "&Grabar" inserts, "&Grabar Mod." updates.
        If cmdGrabar.Text = "&Grabar" Then
            If Existe() Then
                Mensaje("El código ingresado ya existe")
                Exit Sub
            End If
            If Insertar() Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                Exit Sub
            End If
            Terminar()
            Mover(Integer.MaxValue)
        Else
            If Modificar() Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
                Exit Sub
            End If
            Terminar()
        End If
    End Sub

    Private Sub Borrar()
        If codClave = 0 Then
            cmdNuevo.Focus()
            Exit Sub
        End If
        Dim pregunta As New frmMensaje
        pregunta.lblMensaje.Text = "¿Está seguro de eliminar este registro?"
        ' Only Yes deletes.
        If pregunta.ShowDialog() = DialogResult.Yes Then
            If Eliminar() Then
                Limpiar()
                VerificarDatos(True)
                Mover(posicion)
                Mensaje("Registro Eliminado")
            Else
                Mensaje("Registro no fue Eliminado")
            End If
        End If
        cmdNuevo.Focus()
    End Sub
#End Region

#Region "Datos"
    Protected Function Filtro() As String
        Return Clave & " = @CLAVE" & If(Compuesta, " AND " & Numero & " = @NUMERO", "") & If(PorEmpresa, " AND CODEMPRESA = @EMP", "")
    End Function

    ''' <summary>
    ''' Runs sql with @EMP, @USU, @CLAVE, @NUMERO and @C0, @C1, ... (the fields' values); a command
    ''' given runs it inside its transaction, and then returns no rows.
    ''' </summary>
    Private Function Ejecutar(ByVal sql As String, Optional ByVal cmd As SqlCommand = Nothing) As DataTable
        Dim ser As New BD.ABD
        Dim sqlc As New SqlConnection
        Dim dt As New DataTable
        If cmd Is Nothing Then
            ser.Abrir(sqlc)
            cmd = New SqlCommand(sql, sqlc)
        End If
        Try
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@EMP", EmpCodigo)
            cmd.Parameters.AddWithValue("@USU", UsuCodigo)
            cmd.Parameters.AddWithValue("@CLAVE", codClave)
            cmd.Parameters.AddWithValue("@NUMERO", codNumero)
            For i As Integer = 0 To Campos.Count - 1
                cmd.Parameters.AddWithValue("@C" & i, Valor(Campos(i)))
            Next
            If cmd.Transaction Is Nothing Then Call New SqlDataAdapter(cmd).Fill(dt) Else cmd.ExecuteNonQuery()
        Finally
            ser.Cerrar(sqlc)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Runs the change and its audit row (alta, modificacion, baja) in one transaction.
    ''' </summary>
    Protected Function Cambiar(ByVal sql As String, ByVal alta As Integer, ByVal modificacion As Integer, ByVal baja As Integer) As Boolean
        Dim ser As New BD.ABD
        Dim sqlc As New SqlConnection
        ser.Abrir(sqlc)
        Dim cmd As New SqlCommand With {.Connection = sqlc, .Transaction = sqlc.BeginTransaction(IsolationLevel.ReadCommitted)}
        Try
            Ejecutar(sql, cmd)
            cmd.Parameters.Clear()
            auditoria.InsertarTabla(Modulo, Dato(0), Dato(1), alta, modificacion, baja, UsuCodigo, EmpCodigo, cmd)
            cmd.Transaction.Commit()
            Return True
        Catch ex As Exception
            Try
                cmd.Transaction.Rollback()
            Catch
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    ''' <summary>
    ''' Whether a record of the company already has the values of the fields that name it.
    ''' </summary>
    Private Function Existe() As Boolean
        Dim condicion As String = If(PorEmpresa, "CODEMPRESA = @EMP", "1 = 1")
        For i As Integer = 0 To Campos.Count - 1
            If Campos(i).EsClave Then condicion &= " AND " & Expresion(Campos(i)) & " = @C" & i
        Next
        Return CInt(Ejecutar("SELECT COUNT(*) FROM " & Tabla & " WHERE " & condicion).Rows(0)(0)) > 0
    End Function

    Private Function Expresion(ByVal c As Campo) As String
        If c.Lectura IsNot Nothing Then Return c.Lectura
        Select Case c.Tipo
            Case TipoCampo.Texto : Return "RTRIM(" & c.Columna & ")"
            Case TipoCampo.Fecha : Return "CONVERT(VARCHAR(10), " & c.Columna & ", 103)"
        End Select
        Return c.Columna
    End Function

    ''' <summary>
    ''' The records of the company: their Clave (and Numero) in order.
    ''' </summary>
    Protected Overridable Function Lista() As DataTable
        Return Ejecutar("SELECT " & Clave & " AS CLAVE, " & Numero & " AS NUMERO FROM " & Tabla &
                        If(PorEmpresa, " WHERE CODEMPRESA = @EMP", "") & " ORDER BY " & Orden)
    End Function

    ''' <summary>
    ''' One row with a column for each field.
    ''' </summary>
    Protected Overridable Function Leer(ByVal clave As Long, ByVal numero As String) As DataTable
        codClave = clave : codNumero = numero
        Dim columnas As New List(Of String)
        For Each c As Campo In Campos
            columnas.Add(Expresion(c) & " AS " & c.Columna)
        Next
        Return Ejecutar("SELECT " & String.Join(", ", columnas) & " FROM " & Tabla & " WHERE " & Filtro())
    End Function

    Protected Overridable Function Insertar() As Boolean
        Dim columnas As New List(Of String), valores As New List(Of String)
        For i As Integer = 0 To Campos.Count - 1
            If Campos(i).Lectura Is Nothing Then columnas.Add(Campos(i).Columna) : valores.Add("@C" & i)
        Next
        columnas.Add("CODUSUARIO") : valores.Add("@USU")
        If PorEmpresa Then columnas.Add("CODEMPRESA") : valores.Add("@EMP")
        Dim sql As String = ""
        If Not Compuesta Then
            ' The key is MAX + 1 over the whole table, in the same batch.
            sql = "DECLARE @CODIGO AS NUMERIC(18) SET @CODIGO = (SELECT ISNULL(MAX(" & Clave & "), 0) + 1 FROM " & Tabla & ") "
            columnas.Insert(0, Clave) : valores.Insert(0, "@CODIGO")
        End If
        Return Cambiar(sql & "INSERT INTO " & Tabla & "(" & String.Join(", ", columnas) & ", FECGRA) VALUES(" & String.Join(", ", valores) & ", GETDATE())" & Aparte("@CODIGO"), 1, 0, 0)
    End Function

    Protected Overridable Function Modificar() As Boolean
        Dim valores As New List(Of String)
        For i As Integer = 0 To Campos.Count - 1
            If Not Campos(i).EsClave AndAlso Campos(i).Lectura Is Nothing Then valores.Add(Campos(i).Columna & " = @C" & i)
        Next
        Return Cambiar("UPDATE " & Tabla & " SET " & String.Join(", ", valores) & ", CODUSUARIO = @USU, FECGRA = GETDATE() WHERE " & Filtro() & Aparte("@CLAVE"), 0, 1, 0)
    End Function

    ''' <summary>
    ''' What a subclass saves besides the row, in the same batch (the fields with a Lectura): codigo
    ''' is the record's key, @CODIGO for a new one.
    ''' </summary>
    Protected Overridable Function Aparte(ByVal codigo As String) As String
        Return ""
    End Function

    Protected Overridable Function Eliminar() As Boolean
        Return Cambiar("DELETE FROM " & Tabla & " WHERE " & Filtro(), 0, 0, 1)
    End Function
#End Region
End Class

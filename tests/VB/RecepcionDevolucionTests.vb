Imports System.Globalization

''' <summary>
''' Receptions and returns of materials through their data parts (SentRecepcion,
''' sentDevolucionMateriales), against the SQL Server stand-in named in ElriVo.xml.
''' </summary>
Public Class RecepcionDevolucionTests
    ''' <summary>
    ''' Inserts a row of company 1 under the next free key of the table and returns that key.
    ''' </summary>
    Private Function Alta(tabla As String, clave As String, columnas As String, ParamArray valores() As Object) As Long
        ' The next key is MAX + 1 over the whole table, not only company 1, and ISNULL makes it 1
        ' on an empty table. For example, keys 1 to 4 already present yield 5.
        Dim codigo As Long = CLng(Consultar("SELECT ISNULL(MAX(" & clave & "), 0) + 1 FROM " & tabla).Rows(0)(0))
        ' For three values this builds ", @P1, @P2, @P3". The key takes @P0 and the values follow
        ' in order, so the names listed in columnas must match valores one for one.
        Dim marcas As String = String.Concat(Enumerable.Range(1, valores.Length).Select(Function(i) ", @P" & i))
        ' The key is put ahead of valores so each parameter index lines up with its marker: @P0 is
        ' the key and @P1 is the first value.
        Consultar("INSERT INTO " & tabla & "(" & clave & ", " & columnas & ", CODEMPRESA) VALUES(@P0" & marcas & ", 1)",
                  New Object() {codigo}.Concat(valores).ToArray())
        Return codigo
    End Function

    ''' <summary>
    ''' Reads the last number used by a voucher type in DETPC for company 1, branch 1 and machine
    ''' '1'. Tests call it before an insert to predict the number and again afterwards to see that
    ''' it advanced exactly once. A missing DETPC row makes Rows(0) throw.
    ''' </summary>
    Private Function Ultimo(codComprobante As Integer) As Integer
        Return CInt(Consultar("SELECT ULTIMO FROM DETPC WHERE CODEMPRESA = 1 AND CODSUCURSAL = 1 AND IP = '1' AND CODCOMPROBANTE = @P0", codComprobante).Rows(0)(0))
    End Function

    ''' <summary>
    ''' Quantities and amounts go as the forms' boxes show them, in the program's culture.
    ''' </summary>
    Private Shared Function Texto(valor As Decimal) As String
        ' N2 gives two decimals with the current culture's separators, so 1500 becomes 1,500.00
        ' under en-US. The data parts therefore receive text exactly as a box would hold it.
        Return valor.ToString("N2", CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' The reception lines as Recepcion's MakeTableDetalle builds them: (product, quantity, fault).
    ''' </summary>
    Private Shared Function LineasRecepcion(ParamArray lineas()() As Object) As DataTable
        ' Only LINEA and CODPRODUCTO are Long and every other column is String, so quantity and
        ' fault travel as text.
        Dim tabla As New DataTable("dtDetalle")
        For Each columna As String In {"LINEA", "CODPRODUCTO", "CODIGOBARRA", "DESPRODUCTO", "CANTIDAD", "FALLA", "OBSERVACION"}
            tabla.Columns.Add(columna, If(columna = "LINEA" OrElse columna = "CODPRODUCTO", GetType(Long), GetType(String)))
        Next
        For i As Integer = 0 To lineas.Length - 1
            ' LINEA counts from 1 in argument order. Each inner array must hold product, quantity
            ' and fault in that order. Barcode, description and observation stay empty.
            tabla.Rows.Add(i + 1, lineas(i)(0), "", "", Texto(CDec(lineas(i)(1))), lineas(i)(2), "")
        Next
        Return tabla
    End Function

    ''' <summary>
    ''' The return lines as DevolucionMateriales' MakeTableDetalle builds them.
    ''' </summary>
    Private Shared Function LineasDevolucion(producto As Long, cantidad As Decimal) As DataTable
        Dim tabla As New DataTable("dtDetalle")
        For Each columna As String In {"LIN", "CODPRODUCTO", "CODIGOBARRA", "DESCRIPCION", "CODMONEDA", "COSTOULTIMO", "COSTOPP", "CANTIDAD", "PORCENTAJEIVA", "ESTADO"}
            ' LIN, CODPRODUCTO and CODMONEDA are Long. Costs, quantity and VAT are text, formatted
            ' by Texto.
            tabla.Columns.Add(columna, If({"LIN", "CODPRODUCTO", "CODMONEDA"}.Contains(columna), GetType(Long), GetType(String)))
        Next
        ' There is always one line, in currency 1 with last cost 1500, average cost 1400 and VAT
        ' 10. These match the product registered in the return test. Nine values are given for ten
        ' columns, so ESTADO stays DBNull.
        tabla.Rows.Add(1, producto, "", "", 1, Texto(1500D), Texto(1400D), Texto(cantidad), Texto(10D))
        Return tabla
    End Function

    ' A reception takes the next number of its voucher type's DETPC row, keeps its header and lines,
    ' keeps its number when modified and is gone when deleted; each step leaves its audit row.
    <Fact>
    Public Sub RecepcionSeNumeraModificaYElimina()
        Dim tecnico As Long = Alta("OTTECNICO", "CODTECNICO", "NUMTECNICO, DESTECNICO, RECEPCION", "R1", "RECEPCIONISTA", 1)
        Dim cliente As Long = Alta("CLIENTES", "CODCLIENTE", "NUMCLIENTE, APELLIDO, NOMBRE, TELEFONO", "C1", "PEREZ", "JUAN", "021555")
        Dim producto As Long = Alta("PRODUCTOS", "CODPRODUCTO", "CODIGOBARRA, DESPRODUCTO", "TV1", "TELEVISOR")
        ' The expected number is taken before inserting. If ULTIMO for type 1 is 41, the reception
        ' must get 42 and ULTIMO must then read 42.
        Dim numero As Integer = Ultimo(1) + 1
        Dim sent As New SentRecepcion.SentRecepcion

        Dim detalle As DataTable = LineasRecepcion({producto, 2.5D, "NO ENCIENDE"}, {producto, 1D, "PANTALLA ROTA"})
        Assert.True(sent.Insertar(tecnico, cliente, "05/03/2024", detalle, "1", 1, 1, 1, 1, "MARIA"))
        Assert.Equal(numero, Ultimo(1))
        ' The new reception's key is read as the last row of the list DsRecorrerCodigo gives for
        ' code 1.
        Dim codigo As Long = CLng(sent.DsRecorrerCodigo(1).Rows.Cast(Of DataRow)().Last()("CODRECEPCION"))
        Dim cabecera As DataRow = sent.DsRecorrerDescripcion(codigo).Rows(0)
        Assert.Equal(numero, CInt(cabecera("NUMRECEPCION")))
        ' The header is checked for the date text, the customer as surname then name, phone,
        ' contact, technician description and voucher abbreviation.
        Assert.Equal({"05/03/2024", "PEREZ JUAN", "021555", "MARIA", "RECEPCIONISTA", "REC"},
                     {cabecera("FECHARECEPCION"), cabecera("DESCLIENTE"), cabecera("TELEFONO"), cabecera("CONTACTO"), cabecera("DESTECNICO"), cabecera("NUMTIPOCOMPRO")})
        Dim lineas As DataTable = sent.DsRecorrerDetalle(codigo)
        Assert.Equal({2.5D, 1D}, lineas.Rows.Cast(Of DataRow)().Select(Function(r) CDec(r("CANTIDAD"))).ToArray())
        Assert.Equal({"NO ENCIENDE", "PANTALLA ROTA"}, lineas.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("FALLA"))).ToArray())

        ' The same number is passed as text along with a single line. Afterwards the two original
        ' lines must be replaced by one line of 3, and ULTIMO must not move.
        Assert.True(sent.Modificar(codigo, CStr(numero), tecnico, cliente, "06/03/2024", LineasRecepcion({producto, 3D, "NO CARGA"}), "1", 1, 1, 1, 1, "ANA"))
        cabecera = sent.DsRecorrerDescripcion(codigo).Rows(0)
        Assert.Equal({CObj(numero), "06/03/2024", "ANA"}, {CObj(CInt(cabecera("NUMRECEPCION"))), cabecera("FECHARECEPCION"), cabecera("CONTACTO")})
        lineas = sent.DsRecorrerDetalle(codigo)
        Assert.Equal(3D, CDec(lineas.Rows.Cast(Of DataRow).Single()("CANTIDAD")))
        Assert.Equal(numero, Ultimo(1))

        ' Eliminar receives the lines just read back. Both header and detail must then come back
        ' empty.
        Assert.True(sent.Eliminar(codigo, tecnico, cliente, "06/03/2024", lineas, "1", 1, 1, 1, 1))
        Assert.Equal(0, sent.DsRecorrerDescripcion(codigo).Rows.Count)
        Assert.Equal(0, sent.DsRecorrerDetalle(codigo).Rows.Count)
        ' Audit rows are summed by module and number, so one insert, one modify and one delete
        ' give 1, 1, 1. Receptions from earlier runs carry lower numbers and are not counted.
        Dim auditoria As DataRow = Consultar("SELECT SUM(ALTA) AS A, SUM(MODIFICACION) AS M, SUM(BAJA) AS B FROM AUDITORIAMOVIMIENTO " &
                                             "WHERE MODULO = 'Recepción' AND NUMERO = @P0", CStr(numero)).Rows(0)
        Assert.Equal({1, 1, 1}, {CInt(auditoria("A")), CInt(auditoria("M")), CInt(auditoria("B"))})
    End Sub

    ' A return against a material order takes its number from DETPC; what it returns is what
    ' DevolucionMateriales subtracts from the ordered quantity (its own look-up), before and after
    ' the return is modified and deleted.
    <Fact>
    Public Sub DevolucionDeUnPedidoSeNumeraModificaYElimina()
        Dim funcion As New Funcion.Funcion
        ' The product's currency, VAT code and two costs are the ones LineasDevolucion repeats on
        ' its line.
        Dim producto As Long = Alta("PRODUCTOS", "CODPRODUCTO", "CODIGOBARRA, DESPRODUCTO, CODMONEDA, CODIVA, ULTIMOCOSTO, COSTOPP", "CAB1", "CABLE", 1, 1, 1500D, 1400D)
        Dim orden As Long = Alta("OTCABECERA", "CODOT", "NUMOT, CODSUCURSAL, CODCOMPROBANTE", 1, 1, 2)
        ' Request number 77, of voucher 5, hangs from the order just created. The following insert
        ' gives it one line of 5 units of the product.
        Dim pedido As Long = Alta("OTPEDIDOCABECERA", "CODOTPEDIDO", "NUMOTPEDIDO, CODOT, CODCOMPROBANTE, CODSUCURSAL, FECHAMOV", 77, orden, 5, 1, "01/04/2024")
        Consultar("INSERT INTO OTPEDIDODETALLE(CODOTPEDIDO, LINEA, CODPRODUCTO, CANTIDAD, CODEMPRESA) VALUES(@P0, 1, @P1, 5, 1)", pedido, producto)
        ' The look-up runs again on each call, so every assertion sees the total currently
        ' returned of this product on this request. That total is 0 when there is no return.
        Dim devuelto As Func(Of Decimal) =
            Function() Val(funcion.Descripcion_Tabla("''),ISNULL(SUM(OTDD.CANTIDAD),0", "OTDEVOLUCIONCABECERA OTDC INNER JOIN OTDEVOLUCIONDETALLE OTDD ON OTDC.CODOTDEVOLUCION = OTDD.CODOTDEVOLUCION INNER JOIN OTPEDIDOCABECERA OTPC ON OTPC.CODOTPEDIDO = OTDC.CODOTPEDIDO", "OTDC.CODOTPEDIDO = " & pedido & " AND OTDD.CODPRODUCTO = " & producto & " --", "", 1))
        Dim numero As Integer = Ultimo(6) + 1
        Dim sent As New sentDevolucionMateriales.DevolucionMateriales

        ' The rate goes in as the text 7500.5 and must come back as 7500.5 in COTIZACION2.
        Assert.True(sent.Insertar("10/04/2024", pedido, 1, "1", "7500.5", LineasDevolucion(producto, 2D), "1", 1, 6, 1, 1, ""))
        Assert.Equal(numero, Ultimo(6))
        Dim codigo As Long = CLng(sent.DsRecorrerCodigo(1).Rows.Cast(Of DataRow)().Last()("CODOTDEVOLUCION"))
        Dim cabecera As DataRow = sent.DsRecorrerDescripcion(codigo).Rows(0)
        Assert.Equal({CObj(numero), 77, "10/04/2024", "DM", "GUARANIES", 7500.5D},
                     {CObj(CInt(cabecera("NUMERO"))), CInt(cabecera("NUMOTPEDIDO")), cabecera("FECHAMOVIMIENTO"), cabecera("NUMCOMPROBANTE"), cabecera("DESMONEDA"), CDec(cabecera("COTIZACION2"))})
        Dim linea As DataRow = sent.DsRecorrerDetalle(codigo).Rows(0)
        Assert.Equal({2D, 1500D, 1400D, 10D}, {CDec(linea("CANTIDAD")), CDec(linea("COSTOULTIMO")), CDec(linea("COSTOPP")), CDec(linea("PORCENTAJEIVA"))})
        Assert.Equal(2D, devuelto())

        ' Modificar takes its arguments in a different order from Insertar: number and voucher
        ' type come right after the key. Raising the quantity from 2 to 3 must move the returned
        ' total to 3.
        Assert.True(sent.Modificar(codigo, CStr(numero), 6, "11/04/2024", pedido, 1, "1", "7600", LineasDevolucion(producto, 3D), 1, 1, 1, ""))
        cabecera = sent.DsRecorrerDescripcion(codigo).Rows(0)
        Assert.Equal({CObj(numero), "11/04/2024", 7600D}, {CObj(CInt(cabecera("NUMERO"))), cabecera("FECHAMOVIMIENTO"), CDec(cabecera("COTIZACION2"))})
        Assert.Equal(3D, devuelto())
        Assert.Equal(numero, Ultimo(6))

        ' After deletion, no return row is left for the request, so the returned total must drop
        ' back to 0.
        Assert.True(sent.Eliminar(codigo, CStr(numero), 6, "11/04/2024", pedido, LineasDevolucion(producto, 3D), 1, 1, 1, ""))
        Assert.Equal(0, sent.DsRecorrerDescripcion(codigo).Rows.Count)
        Assert.Equal(0D, devuelto())
    End Sub
End Class

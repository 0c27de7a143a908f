''' <summary>
''' The master-data screens that the menus open: each names its table and fields for FormTabla.
''' </summary>
Public Class Empresa
    Inherits FormTabla
    Public Sub New()
        ' The arguments are the screen title, the table, then three columns. Later screens pass
        ' SQL expressions in those three places, so they are placed into queries as text and not
        ' only used as names.
        MyBase.New("Empresa", "EMPRESA", "CODEMPRESA", "NUMEMPRESA", "DESEMPRESA")
    End Sub
End Class

Public Class Madre
    Inherits FormTabla
    Public Sub New()
        MyBase.New("Madre", "MADRE", "CODMADRE", "NUMMADRE", "DESMADRE")
    End Sub
End Class

Public Class Cliente
    Inherits FormTabla
    Public Sub New()
        ' tituloDescripcion sets the heading for the third column, which here is APELLIDO.
        MyBase.New("Cliente", "CLIENTES", "CODCLIENTE", "NUMCLIENTE", "APELLIDO", tituloDescripcion:="Apellido")
        ' Extra and TituloExtra name a further column and its heading. NOMBRE is also added as an
        ' editable field on the next line.
        Extra = "NOMBRE" : TituloExtra = "Nombre"
        Agregar(TipoCampo.Texto, "NOMBRE", "Nombre")
        Agregar(TipoCampo.Texto, "TELEFONO", "Teléfono")
        Agregar(TipoCampo.Texto, "NUMCEDULA", "Cédula")
        Agregar(TipoCampo.Texto, "RUC", "RUC")
        Agregar(TipoCampo.Fecha, "FECHAINGRESO", "Fecha de Ingreso")
        Agregar(TipoCampo.Marca, "MAYORISTA", "Mayorista")
        Agregar(TipoCampo.Marca, "CLIENTEEXENTO", "Exento")
        ' A Busqueda field takes its column, title and message, then a flag, then the looked-up
        ' table with its three columns. The flag is False here and True for the fields that name a
        ' row in Cotizacion and RangodeComprobantes.
        Agregar(TipoCampo.Busqueda, "CODLISTA", "Lista de Precios", "Ingrese una Lista de Precios", False, "TIPOLISTA", "CODLISTA", "NUMLISTA", "DESLISTA")
        Agregar(TipoCampo.Busqueda, "CODTIPOCLIENTE", "Tipo de Cliente", "Ingrese un Tipo de Cliente", False, "TIPOCLIENTE", "CODTIPOCLIENTE", "NUMTIPOCLIENTE", "DESTIPOCLIENTE")
    End Sub
End Class

Public Class Producto
    Inherits FormTabla
    Public Sub New()
        ' For products the second column is CODIGOBARRA.
        MyBase.New("Producto", "PRODUCTOS", "CODPRODUCTO", "CODIGOBARRA", "DESPRODUCTO")
        Extra = "CODIGOORIGINAL" : TituloExtra = "Código Original"
        Agregar(TipoCampo.Texto, "CODIGOORIGINAL", "Código Original")
        Agregar(TipoCampo.Fecha, "FECHAINGRESO", "Fecha de Ingreso")
        Agregar(TipoCampo.Busqueda, "CODMARCA", "Marca", "Ingrese una Marca", False, "MARCA", "CODMARCA", "NUMMARCA", "DESMARCA")
        Agregar(TipoCampo.Busqueda, "CODFAMILIA", "Familia", "Ingrese una Familia", False, "FAMILIA", "CODFAMILIA", "NUMFAMILIA", "DESFAMILIA")
        Agregar(TipoCampo.Busqueda, "CODIVA", "IVA", "", False, "IVA", "CODIVA", "NUMIVA", "DESIVA")
        Agregar(TipoCampo.Busqueda, "CODMONEDA", "Moneda", "", False, "MONEDA", "CODMONEDA", "NUMMONEDA", "DESMONEDA")
        Agregar(TipoCampo.Marca, "ACTUALIZARSTOCK", "Actualiza Stock")
        Agregar(TipoCampo.Marca, "PRODUCTOACTIVO", "Activo")
        Agregar(TipoCampo.Numero, "ULTIMOCOSTO", "Último Costo")
        Agregar(TipoCampo.Numero, "COSTOPP", "Costo Promedio")
        Agregar(TipoCampo.Numero, "punto_producto", "Punto de Pedido")
        ' The sale price in a price list (PRECIO), shown for the first list that has one.
        Const lista As String = "(SELECT MIN(CODLISTA) FROM PRECIO WHERE CODPRODUCTO = PRODUCTOS.CODPRODUCTO)"
        ' The tenth argument, like lectura below, gives the SQL used to read this field: the
        ' lowest CODLISTA that has a PRECIO row for the product. For example, prices in lists 3
        ' and 5 show list 3, and no prices give NULL.
        Agregar(TipoCampo.Busqueda, "CODLISTA", "Lista de Precios", "Ingrese una Lista de Precios", False, "TIPOLISTA", "CODLISTA", "NUMLISTA", "DESLISTA", lista)
        ' lectura fetches the price from PRECIO for that same list. For example, with lists 3 and
        ' 5 it reads list 3's price, and a product with no price reads NULL.
        Agregar(TipoCampo.Numero, "PRECIOVENTA", "Precio de Venta",
                lectura:="(SELECT PRECIOVENTA FROM PRECIO WHERE CODPRODUCTO = PRODUCTOS.CODPRODUCTO AND CODLISTA = " & lista & ")")
    End Sub

    ''' <summary>
    ''' The price of the list (@C13, @C14) in the list's currency, under the first client type (the
    ''' join of OrdenTrabajo.sugerirprecio); a new product also gets its stock row, CANTIDAD 0, in
    ''' each branch of the company.
    ''' </summary>
    Protected Overrides Function Aparte(ByVal codigo As String) As String
        ' On each save, the DELETE and then the INSERT replace the price for list @C13 with @C14.
        ' The currency is taken from TIPOLISTA, and the client type is the lowest one. If
        ' TIPOLISTA has no row for @C13, the SELECT inserts nothing. The codigo text is pasted
        ' into the SQL as it stands.
        Aparte = " DELETE FROM PRECIO WHERE CODPRODUCTO = " & codigo & " AND CODLISTA = @C13" &
            " INSERT INTO PRECIO (CODPRODUCTO, CODLISTA, CODTIPOCLIENTE, CODMONEDA, PRECIOVENTA, CODUSUARIO, CODEMPRESA, FECGRA)" &
            " SELECT " & codigo & ", CODLISTA, (SELECT MIN(CODTIPOCLIENTE) FROM TIPOCLIENTE), CODMONEDA, @C14, @USU, @EMP, GETDATE() FROM TIPOLISTA WHERE CODLISTA = @C13"
        ' Stock rows are added only when codigo is the literal @CODIGO: one row for each SUCURSAL
        ' of company @EMP, each with CANTIDAD 0. For example, three branches give three rows. Any
        ' other codigo gets only the price statements.
        If codigo = "@CODIGO" Then
            Aparte &= " INSERT INTO PRODUCTOSUCURSAL (CODPRODUCTO, CODSUCURSAL, CANTIDAD, CODUSUARIO, CODEMPRESA, FECGRA)" &
                " SELECT @CODIGO, CODSUCURSAL, 0, @USU, @EMP, GETDATE() FROM SUCURSAL WHERE CODEMPRESA = @EMP"
        End If
    End Function

    ''' <summary>
    ''' Its prices and stock rows go with it, so that a new product that takes its key again
    ''' (MAX + 1) starts without them.
    ''' </summary>
    Protected Overrides Function Eliminar() As Boolean
        ' One batch deletes the PRECIO and PRODUCTOSUCURSAL rows for @CLAVE, then the PRODUCTOS
        ' row picked by Filtro(). Cambiar's result is returned as it is.
        Return Cambiar("DELETE FROM PRECIO WHERE CODPRODUCTO = @CLAVE DELETE FROM PRODUCTOSUCURSAL WHERE CODPRODUCTO = @CLAVE DELETE FROM PRODUCTOS WHERE " & Filtro(), 0, 0, 1)
    End Function
End Class

Public Class Tecnico
    Inherits FormTabla
    Public Sub New()
        ' The title is not the table name OTTECNICO. RECEPCION is a check-mark field on each
        ' technician.
        MyBase.New("Técnico - Recepción", "OTTECNICO", "CODTECNICO", "NUMTECNICO", "DESTECNICO")
        Agregar(TipoCampo.Marca, "RECEPCION", "Técnico de Recepción")
    End Sub
End Class

Public Class Pais
    Inherits FormTabla
    Public Sub New()
        MyBase.New("País", "PAIS", "CODPAIS", "NUMPAIS", "DESPAIS")
    End Sub
End Class

Public Class Departamento
    Inherits FormTabla
    Public Sub New()
        MyBase.New("Departamento", "DEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "DESDEPARTAMENTO")
        ' The lookups chain PAIS, DEPARTAMENTO, CIUDAD and ZONA, so each level picks a row of the
        ' level above.
        Agregar(TipoCampo.Busqueda, "CODPAIS", "País", "", False, "PAIS", "CODPAIS", "NUMPAIS", "DESPAIS")
    End Sub
End Class

Public Class Ciudad
    Inherits FormTabla
    Public Sub New()
        MyBase.New("Ciudad", "CIUDAD", "CODCIUDAD", "NUMCIUDAD", "DESCIUDAD")
        Agregar(TipoCampo.Busqueda, "CODDEPARTAMENTO", "Departamento", "", False, "DEPARTAMENTO", "CODDEPARTAMENTO", "NUMDEPARTAMENTO", "DESDEPARTAMENTO")
    End Sub
End Class

Public Class Zona
    Inherits FormTabla
    Public Sub New()
        MyBase.New("Zona", "ZONA", "CODZONA", "NUMZONA", "DESZONA")
        Agregar(TipoCampo.Busqueda, "CODCIUDAD", "Ciudad", "", False, "CIUDAD", "CODCIUDAD", "NUMCIUDAD", "DESCIUDAD")
    End Sub
End Class

Public Class TipoComprobante
    Inherits FormTabla
    Public Sub New()
        MyBase.New("Tipo de Comprobante", "TIPOCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "DESCOMPROBANTE")
    End Sub
End Class

Public Class Monedas
    Inherits FormTabla
    Public Sub New()
        MyBase.New("Moneda", "MONEDA", "CODMONEDA", "NUMMONEDA", "DESMONEDA")
        ' DECIMALES and PRIORIDAD are plain numeric fields of each currency.
        Agregar(TipoCampo.Numero, "DECIMALES", "Decimales")
        Agregar(TipoCampo.Numero, "PRIORIDAD", "Prioridad")
    End Sub
End Class

''' <summary>
''' The rate of a currency on a date (one per currency and date), in the two currencies MONEDA1
''' and MONEDA2: what Funcion.Moneda_Cotizacion reads.
''' </summary>
Public Class Cotizacion
    Inherits FormTabla
    Public Sub New()
        ' The second column is FECHA as text in style 103, which is dd/mm/yyyy. The third is the
        ' trimmed currency name, read by a subquery. The sixth argument, True, appears only here
        ' and in RangodeComprobantes, where a row is named by more than one field.
        MyBase.New("Cotización de Monedas", "COTIZACION", "CODMONEDA", "CONVERT(VARCHAR(10), FECHA, 103)",
                   "(SELECT RTRIM(M.DESMONEDA) FROM MONEDA M WHERE M.CODMONEDA = COTIZACION.CODMONEDA)", True)
        ' Orden sorts the list by date first, then by currency.
        Orden = "FECHA, CODMONEDA"
        Extra = "COTIZACION1VENTA" : TituloExtra = "Cotización"
        ' FECHA and CODMONEDA are the two fields flagged True, matching one rate per currency and
        ' date.
        Agregar(TipoCampo.Fecha, "FECHA", "Fecha", "Ingrese una fecha", True)
        Agregar(TipoCampo.Busqueda, "CODMONEDA", "Moneda", "Ingrese una moneda", True, "MONEDA", "CODMONEDA", "NUMMONEDA", "DESMONEDA")
        Agregar(TipoCampo.Numero, "COTIZACION1VENTA", "Cotización 1 Venta")
        ' MONEDA1 and MONEDA2 each look up MONEDA and give the currencies of COTIZACION1VENTA and
        ' COTIZACION2VENTA.
        Agregar(TipoCampo.Busqueda, "MONEDA1", "En Moneda", "", False, "MONEDA", "CODMONEDA", "NUMMONEDA", "DESMONEDA")
        Agregar(TipoCampo.Numero, "COTIZACION2VENTA", "Cotización 2 Venta")
        Agregar(TipoCampo.Busqueda, "MONEDA2", "En Moneda", "", False, "MONEDA", "CODMONEDA", "NUMMONEDA", "DESMONEDA")
    End Sub
End Class

''' <summary>
''' The numbering of a voucher type in a branch on a PC (DETPC): the last number given, the end of
''' its range and the printer. A row is named by its branch and voucher type (one number) and PC.
''' </summary>
Public Class RangodeComprobantes
    Inherits FormTabla
    Public Sub New()
        ' The key expression packs branch and voucher type into one number: branch 2 with type 15
        ' gives 2000015. Two rows stay distinct only while CODCOMPROBANTE is below 1000000. The
        ' trimmed IP is the second column.
        MyBase.New("Rango de Comprobante", "DETPC", "CODSUCURSAL * 1000000 + CODCOMPROBANTE", "RTRIM(IP)",
                   "(SELECT RTRIM(T.DESCOMPROBANTE) FROM TIPOCOMPROBANTE T WHERE T.CODCOMPROBANTE = DETPC.CODCOMPROBANTE)", True)
        ' Orden groups the rows by PC, then by branch, then by voucher type.
        Orden = "IP, CODSUCURSAL, CODCOMPROBANTE"
        Extra = "(SELECT RTRIM(S.DESSUCURSAL) FROM SUCURSAL S WHERE S.CODSUCURSAL = DETPC.CODSUCURSAL)" : TituloExtra = "Sucursal"
        ' IP, CODSUCURSAL and CODCOMPROBANTE are the three fields flagged True. Together they name
        ' a row.
        Agregar(TipoCampo.Texto, "IP", "PC", "Ingrese la PC", True)
        Agregar(TipoCampo.Busqueda, "CODSUCURSAL", "Sucursal", "Ingrese una Sucursal", True, "SUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "DESSUCURSAL")
        Agregar(TipoCampo.Busqueda, "CODCOMPROBANTE", "Tipo de Comprobante", "Ingrese un Tipo de Comprobante", True, "TIPOCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "DESCOMPROBANTE")
        Agregar(TipoCampo.Numero, "ULTIMO", "Último Número")
        Agregar(TipoCampo.Numero, "RANGO2", "Hasta Número")
        Agregar(TipoCampo.Texto, "IMPRESORA", "Impresora")
    End Sub
End Class

Imports Servicios

''' <summary>
''' The master-data screens (FormTabla and its subclasses) worked as their user works them
''' (Dialogos), against the SQL Server stand-in: a record saved, found by Buscar, reached by the
''' navigation, modified and deleted, each change with its audit row; a save refused for an empty
''' field. Codes and numbers used here are 96x.
''' </summary>
Public Class MaestrosTests

    Public Sub New()
        Principal.IniciarSesion()
        ' A record before each new one, so that Primero and Buscar show different records.
        If Consultar("SELECT COUNT(*) FROM MARCA WHERE CODMARCA = 960").Rows(0)(0) = 0 Then
            For Each sql As String In {
                "INSERT INTO MARCA(CODMARCA, NUMMARCA, DESMARCA, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(960, 'M960', 'SONY', 1, 1, GETDATE())",
                "INSERT INTO PRODUCTOS(CODPRODUCTO, CODIGOBARRA, DESPRODUCTO, CODUSUARIO, CODEMPRESA, FECGRA) SELECT ISNULL(MAX(CODPRODUCTO), 0) + 1, 'P961', 'ANTENA', 1, 1, GETDATE() FROM PRODUCTOS",
                "INSERT INTO MOTIVO_FALLA(CODMOTIVO_FALLA, NUMMOTIVO_FALLA, DESMOTIVO_FALLA, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(961, 'F961', 'SIN SONIDO', 1, 1, GETDATE())",
                "INSERT INTO COTIZACION(FECHA, CODMONEDA, COTIZACION1VENTA, COTIZACION2VENTA, MONEDA1, MONEDA2, CODEMPRESA, CODUSUARIO, FECGRA) VALUES('01/01/2020', 1, 1, 1, 1, 1, 1, 1, GETDATE())"}
                Consultar(sql)
            Next
        End If
    End Sub

    ''' <summary>The audit rows of the module for the code: "alta modificacion baja" each.</summary>
    Private Shared Function Auditoria(ByVal modulo As String, ByVal codigo As String) As String()
        Return Consultar("SELECT ALTA, MODIFICACION, BAJA FROM AUDITORIATABLA WHERE MODULO = @P0 AND CODIGO = @P1 ORDER BY FECGRA", modulo, codigo).
            Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0) & " " & r(1) & " " & r(2))).ToArray()
    End Function

    ''' <summary>Picks in the search list the row that holds texto.</summary>
    Private Shared Function Elegir(ByVal texto As String) As Action(Of Form)
        Return Sub(lista)
                   CType(lista, frmBuscador).txtBuscar.Text = texto
                   CType(lista, frmBuscador).cmdAceptar.PerformClick()
               End Sub
    End Function

    ' A product with its brand, family, IVA and currency picked by number, flags and amounts, and its
    ' price in a list; it gets its stock row in the branch. Brand and family are required.
    <Fact>
    Public Sub Producto_SeGrabaBuscaRecorreModificaYElimina()
        Dim f As Producto = Abrir(New Producto)
        Dim c = Function(nombre As String) f.Controls(nombre)
        f.cmdNuevo.PerformClick()
        c("CODIGOBARRA").Text = "P960"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese una Descripción", Aviso())
        Assert.Equal(0, Consultar("SELECT COUNT(*) FROM PRODUCTOS WHERE CODIGOBARRA = 'P960'").Rows(0)(0))

        c("DESPRODUCTO").Text = "RADIO"
        c("FECHAINGRESO").Text = "02/03/2026"
        Escribir(c("CODMARCA"), "M960")
        Escribir(c("CODIVA"), "10")
        Escribir(c("CODMONEDA"), "1")
        CType(c("PRODUCTOACTIVO"), CheckBox).Checked = True
        c("ULTIMOCOSTO").Text = "1500,5"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese una Familia", Aviso())
        Escribir(c("CODFAMILIA"), "1")
        Escribir(c("CODLISTA"), "1")
        c("PRECIOVENTA").Text = "2500"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", Aviso())
        Dim fila As DataRow = Consultar("SELECT CODPRODUCTO, DESPRODUCTO, CONVERT(VARCHAR(10), FECHAINGRESO, 103), CODMARCA, CODIVA, CODMONEDA, CODFAMILIA, PRODUCTOACTIVO, ACTUALIZARSTOCK, ULTIMOCOSTO, CODEMPRESA FROM PRODUCTOS WHERE CODIGOBARRA = 'P960'").Rows(0)
        Assert.Equal({"RADIO", "02/03/2026", "960", "1", "1", "1", "1", "0", "1500,5", "1"}, fila.ItemArray.Skip(1).Select(Function(v) If(TypeOf v Is Decimal, CDec(v).ToString("0.##"), "" & v)).ToArray())
        Dim codigo As Long = fila(0)
        Assert.Equal(codigo, Consultar("SELECT MAX(CODPRODUCTO) FROM PRODUCTOS").Rows(0)(0))
        Dim precio = Function() String.Join(" ", Consultar("SELECT CODLISTA, CODTIPOCLIENTE, CODMONEDA, PRECIOVENTA FROM PRECIO WHERE CODPRODUCTO = @P0", codigo).Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1) & " " & r(2) & " " & CInt(r(3))))
        Assert.Equal("1 1 1 2500", precio())
        Assert.Equal("1 0", String.Join(" ", Consultar("SELECT CODSUCURSAL, CANTIDAD FROM PRODUCTOSUCURSAL WHERE CODPRODUCTO = @P0", codigo).Rows(0).ItemArray.Select(Function(v) CInt(v))))

        ' The first product, then the last one (the new) through the navigation; then Buscar.
        f.cmdPrimero.PerformClick()
        Assert.NotEqual("P960", c("CODIGOBARRA").Text)
        f.cmdUltimo.PerformClick()
        Assert.Equal({"P960", "RADIO", "M960", "SONY", "1500,50", "LISTA GENERAL", "2500,00"}, {c("CODIGOBARRA").Text, c("DESPRODUCTO").Text, c("CODMARCA").Text, c("lblCODMARCA").Text, c("ULTIMOCOSTO").Text, c("lblCODLISTA").Text, c("PRECIOVENTA").Text})
        f.cmdPrimero.PerformClick()
        Assert.NotEqual("RADIO", c("DESPRODUCTO").Text)
        Responder(Sub() f.cmdBuscar.PerformClick(), Elegir("P960"))
        Assert.Equal("RADIO", c("DESPRODUCTO").Text)

        ' Modificar keeps the code; without its brand it is not saved; the price changes in its list.
        f.cmdModificar.PerformClick()
        Assert.True(CType(c("CODIGOBARRA"), TextBox).ReadOnly)
        c("DESPRODUCTO").Text = "RADIO AM"
        Escribir(c("CODMARCA"), "")
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese una Marca", Aviso())
        Escribir(c("CODMARCA"), "1")
        c("PRECIOVENTA").Text = "2600"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro Modificado", Aviso())
        Assert.Equal({"RADIO AM", "1"}, Consultar("SELECT DESPRODUCTO, CODMARCA FROM PRODUCTOS WHERE CODPRODUCTO = @P0", codigo).Rows(0).ItemArray.Select(Function(v) "" & v))
        Assert.Equal("1 1 1 2600", precio())

        ' A second product with the same code is refused.
        f.cmdNuevo.PerformClick()
        c("CODIGOBARRA").Text = "P960" : c("DESPRODUCTO").Text = "OTRA"
        For Each campo In {"CODMARCA", "CODFAMILIA", "CODLISTA"}
            Escribir(c(campo), "1")
        Next
        f.cmdGrabar.PerformClick()
        Assert.Equal("El código ingresado ya existe", Aviso())
        f.cmdCancelar.PerformClick()

        ' No deletes nothing; Yes deletes.
        Responder(Sub() f.cmdBuscar.PerformClick(), Elegir("P960"))
        Assert.Equal({"¿Está seguro de eliminar este registro?"}, Responder(Sub() f.cmdEliminar.PerformClick(), DialogResult.No))
        Assert.Equal(1, Consultar("SELECT COUNT(*) FROM PRODUCTOS WHERE CODPRODUCTO = @P0", codigo).Rows(0)(0))
        Responder(Sub() f.cmdEliminar.PerformClick(), DialogResult.Yes)
        Assert.Equal("Registro Eliminado", Aviso())
        Assert.Equal(0, Consultar("SELECT (SELECT COUNT(*) FROM PRODUCTOS WHERE CODPRODUCTO = @P0) + (SELECT COUNT(*) FROM PRECIO WHERE CODPRODUCTO = @P0) + (SELECT COUNT(*) FROM PRODUCTOSUCURSAL WHERE CODPRODUCTO = @P0)", codigo).Rows(0)(0))
        Assert.Equal({"1 0 0", "0 1 0", "0 0 1"}, Auditoria("Producto", "P960"))
        f.Close()
    End Sub

    ' A rate is named by its date and currency: it is what Funcion.Moneda_Cotizacion then reads.
    <Fact>
    Public Sub Cotizacion_SeGrabaPorFechaYMonedaYLaLeeFuncion()
        Dim funcion As New Funcion.Funcion
        Dim f As Cotizacion = Abrir(New Cotizacion)
        Dim c = Function(nombre As String) f.Controls(nombre)
        f.cmdNuevo.PerformClick()
        Escribir(c("CODMONEDA"), "1")
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese una fecha", Aviso())

        c("FECHA").Text = "16/01/2026"
        c("COTIZACION1VENTA").Text = "7300,5"
        Escribir(c("MONEDA1"), "1")
        c("COTIZACION2VENTA").Text = "1"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", Aviso())
        Dim leida As DataRow = funcion.Moneda_Cotizacion(1, 1, "16/01/2026").Tables(0).Rows(0)
        Assert.Equal({7300.5D, 1D, 1D}, {CDec(leida("COTIZACION1VENTA")), CDec(leida("COTIZACION2VENTA")), CDec(leida("MONEDA1"))})

        ' The same currency on the same date again is refused.
        f.cmdNuevo.PerformClick()
        c("FECHA").Text = "16/01/2026"
        Escribir(c("CODMONEDA"), "1")
        f.cmdGrabar.PerformClick()
        Assert.Equal("El código ingresado ya existe", Aviso())
        f.cmdCancelar.PerformClick()

        f.cmdPrimero.PerformClick()
        Assert.Equal("01/01/2020", c("FECHA").Text)
        Responder(Sub() f.cmdBuscar.PerformClick(), Elegir("16/01/2026"))
        Assert.Equal({"16/01/2026", "GUARANIES"}, {c("FECHA").Text, c("lblCODMONEDA").Text})
        f.cmdModificar.PerformClick()
        c("COTIZACION1VENTA").Text = "7400"
        f.cmdGrabar.PerformClick()
        Assert.Equal(7400D, CDec(funcion.Moneda_Cotizacion(1, 1, "16/01/2026").Tables(0).Rows(0)("COTIZACION1VENTA")))

        Responder(Sub() f.cmdEliminar.PerformClick(), DialogResult.Yes)
        Assert.Equal(0, funcion.Moneda_Cotizacion(1, 1, "16/01/2026").Tables(0).Rows.Count)
        Assert.Equal({"1 0 0", "0 1 0", "0 0 1"}, Auditoria("Cotización de Monedas", "16/01/2026"))
        f.Close()
    End Sub

    ' The numbering of a voucher type of a branch on a PC, named by the three of them.
    <Fact>
    Public Sub RangodeComprobantes_UnRangoPorPcSucursalYTipo()
        Dim f As RangodeComprobantes = Abrir(New RangodeComprobantes)
        Dim c = Function(nombre As String) f.Controls(nombre)
        f.cmdNuevo.PerformClick()
        c("IP").Text = "9"
        Escribir(c("CODSUCURSAL"), "1")
        Escribir(c("CODCOMPROBANTE"), "OT")
        c("ULTIMO").Text = "40"
        c("RANGO2").Text = "500"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", Aviso())
        Assert.Equal({"40", "500"}, Consultar("SELECT ULTIMO, RANGO2 FROM DETPC WHERE IP = '9' AND CODSUCURSAL = 1 AND CODCOMPROBANTE = 2 AND CODEMPRESA = 1").Rows(0).ItemArray.Select(Function(v) "" & v))

        f.cmdPrimero.PerformClick()
        Assert.Equal("1", c("IP").Text)
        Responder(Sub() f.cmdBuscar.PerformClick(), Elegir("9"))
        Assert.Equal({"9", "OT", "40"}, {c("IP").Text, c("CODCOMPROBANTE").Text, c("ULTIMO").Text})
        f.cmdModificar.PerformClick()
        c("ULTIMO").Text = "41"
        f.cmdGrabar.PerformClick()
        ' Only that row changed: the seed's range of the same type on PC 1 stays.
        Assert.Equal({"41"}, Consultar("SELECT ULTIMO FROM DETPC WHERE IP = '9'").Rows.Cast(Of DataRow).Select(Function(r) "" & r(0)))
        Assert.Equal(1, Consultar("SELECT COUNT(*) FROM DETPC WHERE IP = '1' AND CODCOMPROBANTE = 2 AND RANGO2 = 999999").Rows(0)(0))
        Responder(Sub() f.cmdEliminar.PerformClick(), DialogResult.Yes)
        Assert.Equal(0, Consultar("SELECT COUNT(*) FROM DETPC WHERE IP = '9'").Rows(0)(0))
        f.Close()
    End Sub

    ' Motivo_Falla keeps its table through its data class sentMotivoFalla.
    <Fact>
    Public Sub MotivoFalla_SeGrabaBuscaModificaYEliminaPorSentMotivoFalla()
        Dim f As Motivo_Falla = Abrir(New Motivo_Falla)
        Dim c = Function(nombre As String) f.Controls(nombre)
        f.cmdNuevo.PerformClick()
        c("DESMOTIVO_FALLA").Text = "NO ENCIENDE"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Ingrese un código", Aviso())
        c("NUMMOTIVO_FALLA").Text = "F960"
        f.cmdGrabar.PerformClick()
        Assert.Equal("Registro guardado correctamente", Aviso())
        Dim codigo As Long = Consultar("SELECT CODMOTIVO_FALLA FROM MOTIVO_FALLA WHERE NUMMOTIVO_FALLA = 'F960' AND DESMOTIVO_FALLA = 'NO ENCIENDE'").Rows(0)(0)

        f.cmdPrimero.PerformClick()
        Assert.NotEqual("F960", c("NUMMOTIVO_FALLA").Text)
        Responder(Sub() f.cmdBuscar.PerformClick(), Elegir("F960"))
        Assert.Equal("NO ENCIENDE", c("DESMOTIVO_FALLA").Text)
        f.cmdModificar.PerformClick()
        c("DESMOTIVO_FALLA").Text = "NO ENCIENDE NUNCA"
        f.cmdGrabar.PerformClick()
        Assert.Equal("NO ENCIENDE NUNCA", Consultar("SELECT DESMOTIVO_FALLA FROM MOTIVO_FALLA WHERE CODMOTIVO_FALLA = @P0", codigo).Rows(0)(0))
        Responder(Sub() f.cmdEliminar.PerformClick(), DialogResult.Yes)
        Assert.Equal(0, Consultar("SELECT COUNT(*) FROM MOTIVO_FALLA WHERE CODMOTIVO_FALLA = @P0", codigo).Rows(0)(0))
        Assert.Equal({"1 0 0", "0 1 0", "0 0 1"}, Auditoria("Motivo Falla", "F960"))
        f.Close()
    End Sub
End Class

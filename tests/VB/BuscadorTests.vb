Imports Servicios

''' <summary>
''' The search list of the lookup fields (MdBuscador.Buscar_Tabla) as the forms call it, on the
''' seed's voucher types.
''' </summary>
Public Class BuscadorTests

    Public Sub New()
        EmpCodigo = 1
    End Sub

    ' The voucher-type lookup of Recepcion (Recepcion.vb:710), its list answered with respuesta.
    Private Shared Sub BuscarTipoComprobante(ByVal respuesta As Object)
        Responder(Sub() Buscar_Tabla("TIPOCOMPROBANTE", "DESCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "Buscar Tipo de Comprobante", "", "", "", "", "", "", "", "", "", "", "", ""), respuesta)
    End Sub

    ' The list shows its titles without the key; typing narrows it to the rows holding the text, and
    ' Down and Aceptar choose the second of them.
    <Fact>
    Public Sub ListFiltersAsTheUserTypesAndReturnsTheChosenRow()
        Dim filas As New List(Of Integer), titulos As String = ""
        BuscarTipoComprobante(CType(Sub(f As Form)
                                        Dim lista = CType(f, frmBuscador)
                                        titulos = String.Join(", ", lista.dgLista.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) c.HeaderText))
                                        filas.Add(lista.dgLista.Rows.Count)
                                        lista.txtBuscar.Text = "MATERIALES"
                                        filas.Add(lista.dgLista.Rows.Count)
                                        Disparar(lista.txtBuscar, "KeyDown", New KeyEventArgs(Keys.Down))
                                        lista.cmdAceptar.PerformClick()
                                    End Sub, Action(Of Form)))

        Assert.Equal("Número, Descripción", titulos)
        Assert.Equal({7, 2}, filas)
        Assert.Equal(6L, Campo_clave_tablas)
        Assert.Equal("DM", Campo_numero_tablas)
        Assert.Equal("DEVOLUCION DE MATERIALES", Campo_descripcion_tablas)
    End Sub

    ' Closing the list without a choice gives key 0 and empty texts, whatever an earlier lookup left.
    <Fact>
    Public Sub ClosingTheListWithoutChoiceLeavesNoRow()
        Campo_clave_tablas = 3 : Campo_numero_tablas = "OTE" : Campo_descripcion_tablas = "ORDEN DE TESTEO"
        BuscarTipoComprobante(DialogResult.Cancel)

        Assert.Equal(0L, Campo_clave_tablas)
        Assert.Equal("", Campo_numero_tablas)
        Assert.Equal("", Campo_descripcion_tablas)
    End Sub
End Class

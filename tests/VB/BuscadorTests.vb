Imports Servicios

''' <summary>
''' The search list of the lookup fields (MdBuscador.Buscar_Tabla) as the forms call it, on the
''' seed's voucher types. The list is modal: a timer works it once it is shown.
''' </summary>
Public Class BuscadorTests

    Public Sub New()
        EmpCodigo = 1
    End Sub

    ' Runs the voucher-type lookup of Recepcion (Recepcion.vb:710) and hands its list to accion.
    Private Shared Sub BuscarTipoComprobante(ByVal accion As Action(Of Form))
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim lista As Form = Application.OpenForms.OfType(Of frmBuscador)().FirstOrDefault()
                               If lista Is Nothing OrElse Not lista.Visible Then Return
                               t.Stop()
                               accion(lista)
                           End Sub
        t.Start()
        Buscar_Tabla("TIPOCOMPROBANTE", "DESCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "Buscar Tipo de Comprobante", "", "", "", "", "", "", "", "", "", "", "", "")
        t.Dispose()
    End Sub

    ' Typing narrows the list to the rows holding the text; Down and Enter choose the second of them.
    <Fact>
    Public Sub ListFiltersAsTheUserTypesAndReturnsTheChosenRow()
        Dim filas As New List(Of Integer)
        BuscarTipoComprobante(Sub(lista)
                                  Dim grilla = CType(lista.Controls.Find("dgLista", True)(0), DataGridView)
                                  Dim texto = CType(lista.Controls.Find("txtBuscar", True)(0), TextBox)
                                  filas.Add(grilla.Rows.Count)
                                  texto.Focus()
                                  texto.Text = "MATERIALES"
                                  filas.Add(grilla.Rows.Count)
                                  SendKeys.SendWait("{DOWN}")
                                  SendKeys.SendWait("{ENTER}")
                              End Sub)

        Assert.Equal({7, 2}, filas)
        Assert.Equal(6L, Campo_clave_tablas)
        Assert.Equal("DM", Campo_numero_tablas)
        Assert.Equal("DEVOLUCION DE MATERIALES", Campo_descripcion_tablas)
    End Sub

    ' Leaving the list with Esc gives key 0 and empty texts, whatever an earlier lookup left.
    <Fact>
    Public Sub ClosingTheListWithoutChoiceLeavesNoRow()
        Campo_clave_tablas = 3 : Campo_numero_tablas = "OTE" : Campo_descripcion_tablas = "ORDEN DE TESTEO"
        BuscarTipoComprobante(Sub(lista)
                                  lista.Controls.Find("txtBuscar", True)(0).Focus()
                                  SendKeys.SendWait("{ESC}")
                              End Sub)

        Assert.Equal(0L, Campo_clave_tablas)
        Assert.Equal("", Campo_numero_tablas)
        Assert.Equal("", Campo_descripcion_tablas)
    End Sub
End Class

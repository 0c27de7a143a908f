Imports Servicios

''' <summary>
''' The work-order screen (OrdenTrabajo) and the labour screen (OrdenTrabajoManoObra) worked as
''' their user works them (Dialogos), against the SQL Server stand-in. The technician, client and
''' product they need are added once with the code 911.
''' </summary>
Public Class OrdenTrabajoFormTests
    Private Shared preparado As Boolean

    Public Sub New()
        Principal.IniciarSesion()
        If preparado Then Return
        If CInt(Consultar("SELECT COUNT(*) FROM OTTECNICO WHERE CODTECNICO = 911").Rows(0)(0)) = 0 Then
            Consultar("INSERT INTO OTTECNICO(CODTECNICO, NUMTECNICO, DESTECNICO, RECEPCION, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(911, 'T911', 'RECEPCION PRUEBA', 1, 1, 1, GETDATE())")
            Consultar("INSERT INTO CLIENTES(CODCLIENTE, NUMCLIENTE, APELLIDO, NOMBRE, TELEFONO, MAYORISTA, CLIENTEEXENTO, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(911, 'C911', 'BENITEZ', 'LUIS', '021 911', 0, 0, 1, 1, GETDATE())")
            Consultar("INSERT INTO PRODUCTOS(CODPRODUCTO, CODIGOBARRA, DESPRODUCTO, CODUSUARIO, CODEMPRESA, FECGRA) VALUES(911, 'P911', 'NOTEBOOK', 1, 1, GETDATE())")
        End If
        preparado = True
    End Sub

    Private Shared Function Ultimo() As Long
        Return CLng(Consultar("SELECT ULTIMO FROM DETPC WHERE CODEMPRESA = 1 AND CODSUCURSAL = 1 AND IP = '1' AND CODCOMPROBANTE = 2").Rows(0)(0))
    End Function

    ''' <summary>
    ''' Fills a new order on the screen as its user does (voucher type OT, technician, client when
    ''' given, product, serial, promise date and two problem lines); returns its serial.
    ''' </summary>
    Private Shared Function Completar(ByVal frm As OrdenTrabajo, ByVal cliente As String) As String
        Dim esn As String = Guid.NewGuid.ToString("N").Substring(0, 12)
        Escribir(frm.txtTipoComprobante, "OT")
        Escribir(frm.txtTecnico, "T911")
        If cliente <> "" Then Escribir(frm.txtCliente, cliente)
        Escribir(frm.txtProducto, "P911")
        frm.txtMarca.Text = "DELL"
        frm.txtESN.Text = esn
        Escribir(frm.txtFechaPrometido, "20/12/2026")
        For Each problema As String In {"NO ENCIENDE", "TECLADO ROTO"}
            frm.txtProblema.Text = problema
            Intro(frm.txtProblema)
        Next
        Return esn
    End Function

    ' The order typed on the screen takes the next number of its voucher type's DETPC row, is saved
    ' with its header and problem lines, and is then shown with that number.
    <Fact>
    Public Sub OrdenIngresadaEnSuPantallaTomaSuNumeroYSusLineas()
        Dim frm As OrdenTrabajo = Abrir(New OrdenTrabajo)
        Dim numero As Long = Ultimo() + 1
        Dim esn As String = Completar(frm, "C911")
        Assert.Equal(CStr(numero), frm.lblNumero.Text)
        Assert.Equal("BENITEZ LUIS", frm.lblCliente.Text)
        frm.cmdGrabar.PerformClick()

        Assert.Equal("Registro guardado correctamente", Aviso())
        Assert.Equal(numero, Ultimo())
        Dim orden As DataRow = Consultar("SELECT CODOT, NUMOT, CODCLIENTE, CODTECNICO, CODPRODUCTO, MARCA, CONVERT(VARCHAR(10), FECHAPROMETIDO, 103) AS PROMETIDO FROM OTCABECERA WHERE ESN = @P0", esn).Rows(0)
        Assert.Equal({numero, 911, 911, 911}, {CLng(orden("NUMOT")), CLng(orden("CODCLIENTE")), CLng(orden("CODTECNICO")), CLng(orden("CODPRODUCTO"))})
        Assert.Equal({"DELL", "20/12/2026"}, {orden("MARCA"), orden("PROMETIDO")})
        Assert.Equal({"NO ENCIENDE", "TECLADO ROTO"}, Consultar("SELECT DESCRIPCION FROM OTPROBLEMADETALLE WHERE CODOT = @P0 ORDER BY CODDETALLE", orden("CODOT")).Rows.Cast(Of DataRow).Select(Function(f) CStr(f(0))))
        Assert.Equal(CLng(orden("CODOT")), CLng(frm.Tag))
        Assert.Equal(CStr(numero), frm.lblNumero.Text)
        Assert.False(frm.cmdGrabar.Enabled)
        frm.Close()
    End Sub

    ' Without a client nothing is saved and no number is used: the screen asks for the client and
    ' stays in entry mode.
    <Fact>
    Public Sub OrdenSinClienteNoSeGraba()
        Dim frm As OrdenTrabajo = Abrir(New OrdenTrabajo)
        Dim antes As Long = Ultimo()
        Dim esn As String = Completar(frm, "")
        frm.cmdGrabar.PerformClick()

        Assert.Equal("Ingrese un Cliente", Aviso())
        Assert.True(frm.cmdGrabar.Enabled)
        Assert.Equal(antes, Ultimo())
        Assert.Equal(0, Consultar("SELECT CODOT FROM OTCABECERA WHERE ESN = @P0", esn).Rows.Count)
        frm.Close()
    End Sub

    ' A modification keeps the order's number and lines; the assigned technician is open to it only
    ' with the "Cambiar Tecnico" right (permisoMod).
    <Fact>
    Public Sub ModificacionConservaNumeroYCambiaTecnicoSoloConPermiso()
        Dim frm As OrdenTrabajo = Abrir(New OrdenTrabajo)
        Dim esn As String = Completar(frm, "C911")
        frm.cmdGrabar.PerformClick()
        Dim numero As String = frm.lblNumero.Text
        For Each permiso As Boolean In {False, True}
            frm.permisoMod = permiso
            Assert.Equal({"Desea modificar el Comprobante"}, Responder(Sub() frm.cmdModificar.PerformClick(), DialogResult.Yes))
            Assert.Equal(Not permiso, frm.txtTecnicoAsignado.ReadOnly)
            frm.txtObservacion.Text = If(permiso, "SIN CARGADOR", "DESCARTADO")
            If permiso Then frm.cmdGrabar.PerformClick() Else frm.cmdCancelar.PerformClick()
        Next

        Assert.Equal("Registro Modificado", Aviso())
        Dim orden As DataRow = Consultar("SELECT CODOT, NUMOT, OBSERVACION FROM OTCABECERA WHERE ESN = @P0", esn).Rows(0)
        Assert.Equal({numero, "SIN CARGADOR"}, {CStr(orden("NUMOT")), orden("OBSERVACION")})
        Assert.Equal(2, Consultar("SELECT DESCRIPCION FROM OTPROBLEMADETALLE WHERE CODOT = @P0", orden("CODOT")).Rows.Count)
        Assert.Equal(numero, frm.lblNumero.Text)
        frm.Close()
    End Sub

    ' The labour of a technician is entered on an order (each line shows in the grid as it is added),
    ' saved and read back with its hours, amounts and states, and deleted when the user confirms.
    <Fact>
    Public Sub ManoDeObraSeGrabaYEliminaEnSuPantalla()
        Dim ot As New SentOrdenTrabajo.OrdenTrabajo, esn As String = Guid.NewGuid.ToString("N").Substring(0, 12)
        Dim problemas As New DataTable
        problemas.Columns.Add("DESCRIPCION") : problemas.Rows.Add("NO CARGA")
        Assert.True(ot.Insertar("10/12/2026", "10/12/2026", 911, 911, "", "", esn, 0, "", problemas, "1", 1, 2, 1, 1, "10/12/2026", "09:00:00", "20/12/2026", "18:00:00", 911, 911, 0, "0", ""))
        Dim cod As Long = CLng(Consultar("SELECT CODOT FROM OTCABECERA WHERE ESN = @P0", esn).Rows(0)(0))

        Dim frm As OrdenTrabajoManoObra = Abrir(New OrdenTrabajoManoObra)
        frm.cmdUltimo.PerformClick()
        Assert.Equal(cod, CLng(frm.Tag))
        frm.cmdModificar.PerformClick()
        Escribir(frm.txtTecnico, "T911")
        For Each linea In {({"DESARME", "1,5", "50.000"}, True), ({"LIMPIEZA", "0,5", "10.000"}, False)}
            frm.txtDescripcion.Text = linea.Item1(0)
            Escribir(frm.txtHora, linea.Item1(1))
            Escribir(frm.txtImporte, linea.Item1(2))
            frm.chkEstado.Checked = linea.Item2
            Escribir(frm.txtFecha, "12/12/2026")
            Intro(frm.txtFecha)
            Assert.Equal(CType(frm.dgDetalle.DataSource, DataTable).Rows.Count, frm.dgDetalle.VisibleRowCount)
        Next
        frm.cmdGrabar.PerformClick()

        Assert.Equal("Registro Modificado", Aviso())
        Dim mano As DataTable = ot.DsRecorrerManoObra(cod)
        Assert.Equal({1.5D, 0.5D}, mano.Rows.Cast(Of DataRow).Select(Function(f) CDec(f("HORA"))))
        Assert.Equal({50000D, 10000D}, mano.Rows.Cast(Of DataRow).Select(Function(f) CDec(f("IMPORTE"))))
        Assert.Equal({1, 0}, mano.Rows.Cast(Of DataRow).Select(Function(f) CInt(f("ESTADO"))))
        Assert.Equal({"12/12/2026", "12/12/2026"}, mano.Rows.Cast(Of DataRow).Select(Function(f) CStr(f("FECHA"))))
        Assert.All(mano.Rows.Cast(Of DataRow), Sub(f) Assert.Equal(911L, CLng(f("CODTECNICO"))))

        Assert.Equal({"¿Está seguro de eliminar todos los registros?"}, Responder(Sub() frm.cmdEliminar.PerformClick(), DialogResult.Yes))
        Assert.Equal(0, ot.DsRecorrerManoObra(cod).Rows.Count)
        frm.Close()
    End Sub
End Class

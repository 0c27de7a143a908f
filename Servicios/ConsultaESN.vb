''' <summary>
''' Procesos › Consultar ESN: given a serial number, the work orders of the equipment with that ESN
''' (OTCABECERA.ESN) and the warranty sales of that serial (VENTASGARANTIA.SERIE).
''' </summary>
Public Class ConsultaESN
    Inherits Form

    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents cmdConsultar As Button
    ''' <summary>
    ''' Both grids get the same read-only setup in the loop in InitializeComponent; only dgGarantias
    ''' is also anchored to the bottom, so it alone grows when the form is made taller.
    ''' </summary>
    Friend WithEvents dgOrdenes, dgGarantias As DataGridView

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        TextBox1 = New TextBox With {.Name = "TextBox1", .Location = New Point(72, 12), .Size = New Size(220, 20), .CharacterCasing = CharacterCasing.Upper, .TabIndex = 0}
        cmdConsultar = New Button With {.Name = "cmdConsultar", .Text = "&Consultar", .Location = New Point(300, 10), .Size = New Size(80, 24), .TabIndex = 1}
        dgOrdenes = New DataGridView With {.Name = "dgOrdenes", .Location = New Point(8, 62), .Size = New Size(680, 190)}
        dgGarantias = New DataGridView With {.Name = "dgGarantias", .Location = New Point(8, 278), .Size = New Size(680, 150)}
        For Each grilla As DataGridView In {dgOrdenes, dgGarantias}
            grilla.ReadOnly = True : grilla.AllowUserToAddRows = False : grilla.AllowUserToDeleteRows = False : grilla.RowHeadersVisible = False
            grilla.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells : grilla.TabStop = False
            grilla.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Next
        dgGarantias.Anchor = dgGarantias.Anchor Or AnchorStyles.Bottom
        Controls.AddRange(New Control() {
            New Label With {.Text = "ESN", .Location = New Point(8, 15), .AutoSize = True}, TextBox1, cmdConsultar,
            New Label With {.Text = "Órdenes de Trabajo", .Location = New Point(8, 44), .AutoSize = True}, dgOrdenes,
            New Label With {.Text = "Ventas con Garantía", .Location = New Point(8, 260), .AutoSize = True}, dgGarantias})
        AcceptButton = cmdConsultar
        ClientSize = New Size(696, 436)
        Name = "ConsultaESN"
        Text = "Consultar ESN"
    End Sub

    Private Sub _Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
    End Sub

    Private Sub cmdConsultar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdConsultar.Click
        ' TextBox1 uppercases characters as they are typed, so the ESN sent to both queries is
        ' uppercase as well as trimmed.
        Dim esn As String = TextBox1.Text.Trim
        If esn = "" Then
            Mensaje("Ingrese un ESN")
            TextBox1.Focus()
            Exit Sub
        End If
        ' Estado takes the first date that is set, checked in the order cierre, fin, rechazado,
        ' autori, solución; an order with both FECHAFIN and FECHACIERRE shows Cerrada. Left joins
        ' keep orders whose client or product row is missing.
        dgOrdenes.DataSource = LeerTabla(
            "SELECT OT.NUMOT AS [Orden Nº], CONVERT(VARCHAR(10), OT.FECHAMOVIMIENTO, 103) AS Fecha, RTRIM(C.APELLIDO) + ' ' + RTRIM(C.NOMBRE) AS Cliente, " &
            "RTRIM(P.DESPRODUCTO) AS Producto, RTRIM(OT.MARCA) AS Marca, RTRIM(OT.MODELO) AS Modelo, CASE WHEN OT.ESTADO = 1 THEN 'Si' ELSE 'No' END AS [Garantía], " &
            "CASE WHEN OT.FECHACIERRE IS NOT NULL THEN 'Cerrada' WHEN OT.FECHAFIN IS NOT NULL THEN 'Finalizada' WHEN OT.FECHARECHAZADO IS NOT NULL THEN 'Rechazada' " &
            "WHEN OT.FECHAAUTORI IS NOT NULL THEN 'Autorizada' WHEN OT.FECHASOLUCION IS NOT NULL THEN 'Solucionada' ELSE 'En Taller' END AS Estado " &
            "FROM OTCABECERA OT LEFT OUTER JOIN CLIENTES C ON C.CODCLIENTE = OT.CODCLIENTE LEFT OUTER JOIN PRODUCTOS P ON P.CODPRODUCTO = OT.CODPRODUCTO " &
            "WHERE OT.ESN = @P0 AND OT.CODEMPRESA = @P1 ORDER BY OT.FECHAMOVIMIENTO, OT.NUMOT", esn, EmpCodigo)
        dgGarantias.DataSource = LeerTabla(
            "SELECT RTRIM(VG.SERIE) AS Serie, RTRIM(P.DESPRODUCTO) AS Producto, RTRIM(V.NUMVENTA) AS [Venta Nº], CONVERT(VARCHAR(10), V.FECHAVENTA, 103) AS Fecha, " &
            "RTRIM(C.APELLIDO) + ' ' + RTRIM(C.NOMBRE) AS Cliente FROM VENTASGARANTIA VG LEFT OUTER JOIN PRODUCTOS P ON P.CODPRODUCTO = VG.CODPRODUCTO " &
            "LEFT OUTER JOIN VENTAS V ON V.CODVENTA = VG.CODVENTA LEFT OUTER JOIN CLIENTES C ON C.CODCLIENTE = VG.CODCLIENTEFINAL " &
            "WHERE VG.SERIE = @P0 AND VG.CODEMPRESA = @P1", esn, EmpCodigo)
        ' With AllowUserToAddRows off, Rows.Count holds only data rows, so the message appears
        ' just when neither query returned anything.
        If dgOrdenes.Rows.Count + dgGarantias.Rows.Count = 0 Then Mensaje("No existen Órdenes ni Ventas con el ESN " & esn)
    End Sub
End Class

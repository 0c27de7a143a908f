''' <summary>
''' The list of Buscar_Tabla: number, description and the extra columns of each row. Typing in
''' txtBuscar keeps the rows that hold the text in any shown column; Enter, a double click or
''' Aceptar chooses the current row (Elegida), Esc or Cancelar closes without a choice.
''' </summary>
Public Class frmBuscador
    Inherits Form
    Friend WithEvents txtBuscar As TextBox
    Friend WithEvents dgLista As DataGridView
    Friend WithEvents cmdAceptar As Button
    Friend WithEvents cmdCancelar As Button
    ''' <summary>
    ''' The grid is bound to this same view, so setting its RowFilter changes at once which rows the
    ''' grid shows.
    ''' </summary>
    Private dv As DataView
    ''' <summary>
    ''' These are headers for the columns CAMPO1, CAMPO2 and so on, in that order. The table needs
    ''' one CAMPOn column per entry, or Load fails on the missing column.
    ''' </summary>
    Private encabezados As List(Of String)

    ''' <summary>
    ''' Only Aceptar sets this, so it stays Nothing when the form closes through Esc or Cancelar.
    ''' </summary>
    Public Elegida As DataRowView

    Public Sub New(ByVal titulo As String, ByVal dt As DataTable, ByVal encabezados As List(Of String))
        InitializeComponent()
        Text = titulo
        dv = dt.DefaultView
        dgLista.DataSource = dv
        Me.encabezados = encabezados
    End Sub

    ''' <summary>
    ''' The columns are set up once the grid has made its own: Mono's makes them again with its window.
    ''' </summary>
    Private Sub frmBuscador_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' CLAVE stays bound but hidden, so Elegida still carries it. The table must hold CLAVE,
        ' NUMERO and DESCRIPCION columns.
        dgLista.Columns("CLAVE").Visible = False
        dgLista.Columns("NUMERO").HeaderText = "Número"
        dgLista.Columns("DESCRIPCION").HeaderText = "Descripción"
        dgLista.Columns("DESCRIPCION").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        For i As Integer = 1 To encabezados.Count
            dgLista.Columns("CAMPO" & i).HeaderText = encabezados(i - 1)
        Next
    End Sub

    Private Sub InitializeComponent()
        ClientSize = New Size(600, 373)
        txtBuscar = New TextBox With {.Name = "txtBuscar", .Location = New Point(8, 8), .Size = New Size(584, 20),
            .CharacterCasing = CharacterCasing.Upper, .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
        dgLista = New DataGridView With {.Name = "dgLista", .Location = New Point(8, 34), .Size = New Size(584, 300),
            .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .MultiSelect = False,
            .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells,
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        cmdAceptar = New Button With {.Name = "cmdAceptar", .Text = "&Aceptar", .Location = New Point(436, 342), .Size = New Size(75, 23),
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        cmdCancelar = New Button With {.Name = "cmdCancelar", .Text = "&Cancelar", .Location = New Point(517, 342), .Size = New Size(75, 23),
            .DialogResult = DialogResult.Cancel, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        Controls.AddRange(New Control() {txtBuscar, dgLista, cmdAceptar, cmdCancelar})
        AcceptButton = cmdAceptar
        CancelButton = cmdCancelar
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        ShowInTaskbar = False
    End Sub

    Private Sub txtBuscar_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtBuscar.TextChanged
        Dim texto As String = ""
        Dim filtro As String = ""
        ' The characters that LIKE reads as wildcards are taken literally.
        For Each c As Char In txtBuscar.Text
            ' Each character is escaped on its own, and a quote is doubled so it does not end the
            ' filter's string literal: O'HARA becomes O''HARA.
            texto &= If("[]*%".IndexOf(c) >= 0, "[" & c & "]", If(c = "'"c, "''", c.ToString))
        Next
        If texto <> "" Then
            ' Every column of the table except CLAVE is searched, not only the shown ones. CONVERT
            ' lets numbers match as text: typing 12 gives CONVERT(NUMERO, 'System.String') LIKE
            ' '%12%' OR … for each column.
            For Each columna As DataColumn In dv.Table.Columns
                If columna.ColumnName <> "CLAVE" Then
                    filtro &= If(filtro = "", "", " OR ") & "CONVERT(" & columna.ColumnName & ", 'System.String') LIKE '%" & texto & "%'"
                End If
            Next
        End If
        ' An empty box leaves filtro empty, which clears the filter and shows all rows again.
        dv.RowFilter = filtro
    End Sub

    ''' <summary>
    ''' This handler is shared by the search box and the grid, so the arrows move through the rows
    ''' while the focus stays in the text box.
    ''' </summary>
    Private Sub txtBuscar_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtBuscar.KeyDown, dgLista.KeyDown
        ' The value is -1 when no row is current, so Down moves to row 0.
        Dim fila As Integer = If(dgLista.CurrentRow Is Nothing, -1, dgLista.CurrentRow.Index)
        Select Case e.KeyCode
            Case Keys.Down : fila += 1
            Case Keys.Up : fila -= 1
            Case Keys.Enter : Aceptar() : e.Handled = True : Exit Sub
            Case Else : Exit Sub
        End Select
        ' A move past either end leaves the current row as it is. Handled stops the grid from
        ' moving a second time when the key came from it.
        If fila >= 0 And fila < dgLista.Rows.Count Then dgLista.CurrentCell = dgLista.Rows(fila).Cells("NUMERO")
        e.Handled = True
    End Sub

    Private Sub dgLista_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgLista.CellDoubleClick
        ' RowIndex is -1 on the header row, which must not choose anything.
        If e.RowIndex >= 0 Then Aceptar()
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptar.Click
        Aceptar()
    End Sub

    Private Sub Aceptar()
        ' With no rows, for example after a filter that keeps none, Enter and Aceptar do nothing
        ' and the form stays open.
        If dgLista.CurrentRow Is Nothing Then Exit Sub
        Elegida = CType(dgLista.CurrentRow.DataBoundItem, DataRowView)
        ' Setting DialogResult closes the modal form, and ShowDialog returns OK.
        DialogResult = DialogResult.OK
    End Sub
End Class

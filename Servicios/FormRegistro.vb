''' <summary>
''' What the screens that walk a list of records (PedidoMateriales, Presupuesto) share: the list
''' dtCodigo and the position shown, the navigation buttons, Escape and the question of a step.
''' </summary>
Public MustInherit Class FormRegistro
    Inherits Form

    Friend WithEvents cmdPrimero, cmdAnterior, cmdSiguiente, cmdUltimo As Button

    Protected dtCodigo As New DataTable
    Protected posicion As Integer

    ''' <summary>Reads the list of records.</summary>
    Protected MustOverride Sub CargarCodigos()
    ''' <summary>Shows the record at posicion (kept within the list).</summary>
    Protected MustOverride Sub Mostrar()

    ''' <summary>
    ''' The column of record buttons at the right, one for each pair of name and text.
    ''' </summary>
    Protected Function Botones(ByVal pares() As String) As Button()
        Dim b(pares.Length \ 2 - 1) As Button
        For i As Integer = 0 To b.Length - 1
            b(i) = New Button With {.Name = pares(2 * i), .Text = pares(2 * i + 1), .Location = New Point(580, 12 + 30 * i), .Size = New Size(80, 26),
                .Anchor = AnchorStyles.Top Or AnchorStyles.Right, .TabStop = False}
            Controls.Add(b(i))
        Next
        Return b
    End Function

    Private Sub Salir(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = Chr(27) Then Close()
    End Sub

    Private Sub Navegar(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPrimero.Click, cmdAnterior.Click, cmdSiguiente.Click, cmdUltimo.Click
        posicion = If(sender Is cmdPrimero, 0, If(sender Is cmdAnterior, posicion - 1, If(sender Is cmdSiguiente, posicion + 1, dtCodigo.Rows.Count - 1)))
        Mostrar()
    End Sub

    ''' <summary>
    ''' Reads the list again and shows the record that meets filtro ("KEY = value").
    ''' </summary>
    Protected Sub Ir(ByVal filtro As String)
        CargarCodigos()
        posicion = dtCodigo.Rows.IndexOf(dtCodigo.Select(filtro).FirstOrDefault())
        Mostrar()
    End Sub

    ''' <summary>
    ''' Asks the question in frmMensaje; True when the answer is Yes.
    ''' </summary>
    Protected Function Confirmar(ByVal pregunta As String) As Boolean
        Using obj As New frmMensaje
            obj.lblMensaje.Text = pregunta
            Return obj.ShowDialog() = DialogResult.Yes
        End Using
    End Function
End Class

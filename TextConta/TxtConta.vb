''' <summary>
''' Text box for an account number of the chart of accounts. Mask gives its levels: each '#' is a
''' digit and any other character marks the point between two levels, shown as '.' (mask
''' "#&amp;##&amp;###" shows 1.01.001). Cuenta is the account the box belongs to: Reset shows its first
''' NivelCuenta levels, ready for the rest to be typed.
''' </summary>
Public Class TxtConta
    Inherits TextBox

    Private mReset As Boolean

    Public Property Cuenta() As String = ""
    Public Property Mask() As String = ""
    Public Property NivelCuenta() As Integer

    ''' <summary>
    ''' Setting it to True puts the box back to its start: the first NivelCuenta levels of Cuenta.
    ''' </summary>
    Public Property Reset() As Boolean
        Get
            Return mReset
        End Get
        Set(ByVal value As Boolean)
            mReset = value
            If value Then Text = Formatear(Cuenta, NivelCuenta)
        End Set
    End Property

    ''' <summary>
    ''' Shows an account number laid out over the mask.
    ''' </summary>
    Public Sub SetText(ByVal numero As String)
        Text = Formatear(numero, Integer.MaxValue)
    End Sub

    ''' <summary>
    ''' Places the digits of numero over the '#' of the mask, with '.' between the levels, up to
    ''' the given number of levels; without a mask the number is shown as it is.
    ''' </summary>
    Private Function Formatear(ByVal numero As String, ByVal niveles As Integer) As String
        Dim digitos As String = ""
        For Each c As Char In If(numero, "")
            If Char.IsDigit(c) Then digitos &= c
        Next
        If Mask = "" Then Return If(numero, "").Trim
        Dim salida As String = ""
        Dim n As Integer = 0
        Dim nivel As Integer = 1
        For Each m As Char In Mask
            If n >= digitos.Length Then Exit For
            If m = "#"c Then
                salida &= digitos(n)
                n += 1
            Else
                If nivel >= niveles Then Exit For
                nivel += 1
                salida &= "."
            End If
        Next
        Return salida
    End Function

    ''' <summary>
    ''' Only digits and '.' enter the box; the event still reaches the form's handlers.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse e.KeyChar = "."c) Then e.Handled = True
        MyBase.OnKeyPress(e)
    End Sub

    ''' <summary>
    ''' The typed number is laid out over the mask before the form's Validated handlers run.
    ''' </summary>
    Protected Overrides Sub OnValidated(ByVal e As EventArgs)
        If Text.Trim <> "" Then SetText(Text)
        MyBase.OnValidated(e)
    End Sub
End Class

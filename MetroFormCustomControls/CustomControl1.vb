''' <summary>
''' A label that draws a one-pixel border in BorderColor (none while the colour is Empty).
''' </summary>
Public Class CustomControl1
    Inherits Label

    Private borde As Color = Color.Empty

    Public Property BorderColor As Color
        Get
            Return borde
        End Get
        Set(value As Color)
            borde = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Not borde.IsEmpty Then ControlPaint.DrawBorder(e.Graphics, ClientRectangle, borde, ButtonBorderStyle.Solid)
    End Sub
End Class

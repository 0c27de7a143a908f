''' <summary>
''' A notice panel: a title bar and a message. With WinPopupAutoShow it appears at once; with
''' WinPopupAutoHide it goes away by itself after a few seconds, and with WinPopupGosth it then
''' folds away step by step, one step each WinPopupGosthSpeed milliseconds.
''' </summary>
Public Class WinPopup
    Inherits UserControl

    Private ReadOnly lblTitulo As New Label With {.Dock = DockStyle.Top, .Height = 20, .Font = New Font("Tahoma", 8.25!, FontStyle.Bold)}
    Private ReadOnly lblMensaje As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
    ''' <summary>
    ''' This is how long the panel stays fully shown before it hides or starts folding; it only runs
    ''' when WinPopupAutoHide is set.
    ''' </summary>
    Private WithEvents tmrMostrar As New Timer With {.Interval = 4000}
    Private WithEvents tmrGosth As New Timer
    ''' <summary>
    ''' This holds the full height as last shown. Mostrar and the last fold step give it back after
    ''' the panel has shrunk.
    ''' </summary>
    Private altura As Integer
    Private speed As Integer = 25
    Private autoShow As Boolean

    Public Property WinPopupAutoHide As Boolean
    Public Property WinPopupGosth As Boolean

    Public Sub New()
        BorderStyle = BorderStyle.FixedSingle
        Controls.Add(lblMensaje)
        Controls.Add(lblTitulo)
    End Sub

    Public Property WinPopupTitulo As String
        Get
            Return lblTitulo.Text
        End Get
        Set(value As String)
            lblTitulo.Text = value
        End Set
    End Property

    Public Property WinPopupMensaje As String
        Get
            Return lblMensaje.Text
        End Get
        Set(value As String)
            lblMensaje.Text = value
        End Set
    End Property

    Public Property WinPopupGosthSpeed As Integer
        Get
            Return speed
        End Get
        Set(value As Integer)
            speed = value
            ' A zero or negative value is kept by the property but not passed to the timer, whose
            ' Interval must be positive.
            If value > 0 Then tmrGosth.Interval = value
        End Set
    End Property

    Public Property WinPopupAutoShow As Boolean
        Get
            Return autoShow
        End Get
        Set(value As Boolean)
            autoShow = value
            If value Then Mostrar()
        End Set
    End Property

    Private Sub Mostrar()
        tmrGosth.Stop()
        ' If an earlier fold shrank the panel, it regains its full height with its bottom edge
        ' kept in place: a panel folded to 40 of 120 grows upwards by 80.
        If altura > 0 Then SetBounds(Left, Bottom - altura, Width, altura)
        ' The height is recorded after the restore, so a shrunk height is never taken as the full
        ' one.
        altura = Height
        Visible = True
        BringToFront()
        tmrMostrar.Stop()
        ' Stopping first restarts the count, so a second show gets the whole interval again.
        tmrMostrar.Enabled = WinPopupAutoHide
    End Sub

    Private Sub tmrMostrar_Tick(sender As Object, e As EventArgs) Handles tmrMostrar.Tick
        tmrMostrar.Stop()
        If WinPopupGosth Then tmrGosth.Start() Else Visible = False
    End Sub

    Private Sub tmrGosth_Tick(sender As Object, e As EventArgs) Handles tmrGosth.Tick
        ' Each tick takes 10 pixels off the top while the bottom stays put. From 120 high, 11
        ' ticks bring it to 10, and the next tick hides it.
        If Height > 10 Then
            SetBounds(Left, Top + 10, Width, Height - 10)
        Else
            tmrGosth.Stop()
            Visible = False
            ' The full height is put back while the panel is hidden, so the next show starts from
            ' it.
            SetBounds(Left, Bottom - altura, Width, altura)
        End If
    End Sub
End Class

Partial Public Class MDIServicios
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each main window creates its own instance when it is constructed. The field is Public, so
    ''' other screens can reach it through the form.
    ''' </summary>
    Public sentFuncion As New Funcion.Funcion

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose. When called from the
        ' finalizer, only the base class cleanup runs.
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base class always gets its cleanup, whether disposing is true or false.
        MyBase.Dispose(disposing)
    End Sub

    '----------------PARA MOVER EL MENU POR EL MAXIMIZADO--------------'
    ' si se cambia el tamaño de la ventana, acomodar el menu segun el tamañano
    Private Sub MDIServicios_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Refresh redraws the form and its child controls at once, before the menu column is
        ' changed.
        Me.Refresh()

        ' The test uses the outer form width, borders included, so a form 999 pixels wide hides
        ' the column and one 1000 pixels wide shows it. Index 4 is the fifth column style, so
        ' tlpMenu must keep at least five column styles or this line throws.
        If Me.Width < 1000 Then
            ' The column has to be switched to Absolute before its width is set to zero. Under
            ' AutoSize the Width value is ignored and the column would keep sizing to its
            ' contents.
            tlpMenu.ColumnStyles(4).SizeType = System.Windows.Forms.SizeType.Absolute
            tlpMenu.ColumnStyles(4).Width = 0
        Else
            ' The zero width is left in place here. This is harmless because AutoSize ignores
            ' Width, but switching back to Absolute would keep the column hidden.
            tlpMenu.ColumnStyles(4).SizeType = System.Windows.Forms.SizeType.AutoSize
        End If
    End Sub


    '-------------------------------------------------------------------------'

End Class

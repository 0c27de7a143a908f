''' <summary>
''' Ayuda › Acerca de: the program's name, version and company.
''' </summary>
Public Class AcercaDe
    Inherits Form

    ''' <summary>
    ''' One declaration covers both labels.
    ''' </summary>
    Friend WithEvents lblPrograma, lblVersion As Label
    Friend WithEvents OK As Button

    Public Sub New()
        lblPrograma = New Label With {.Name = "lblPrograma", .Text = "Servicios", .Location = New Point(12, 16), .Size = New Size(296, 28),
            .Font = New Font("Microsoft Sans Serif", 14, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleCenter}
        ' The second line shows EmpDescripcion beneath the assembly version.
        lblVersion = New Label With {.Name = "lblVersion", .Text = "Versión " & My.Application.Info.Version.ToString & vbNewLine & EmpDescripcion,
            .Location = New Point(12, 50), .Size = New Size(296, 40), .TextAlign = ContentAlignment.MiddleCenter}
        ' Its DialogResult closes the dialog without any click handler.
        OK = New Button With {.Name = "OK", .Text = "&Aceptar", .Location = New Point(122, 100), .Size = New Size(75, 25), .DialogResult = DialogResult.OK}
        Controls.AddRange(New Control() {lblPrograma, lblVersion, OK})
        AcceptButton = OK
        ' Both Enter and Esc close the dialog through OK.
        CancelButton = OK
        ClientSize = New Size(320, 137)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        Text = "Acerca de Servicios"
    End Sub
End Class

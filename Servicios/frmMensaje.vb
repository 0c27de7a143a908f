''' <summary>
''' The yes/no question of the forms: the caller sets lblMensaje.Text, calls ShowDialog and reads
''' DialogResult, which is Yes only when Sí is pressed (No or closing gives another value).
''' </summary>
Public Class frmMensaje
    Inherits Form
    Friend WithEvents lblMensaje As Label
    Friend WithEvents cmdSi As Button
    Friend WithEvents cmdNo As Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        lblMensaje = New Label With {.Name = "lblMensaje", .Location = New Point(12, 12), .Size = New Size(336, 60),
            .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font("Microsoft Sans Serif", 9.75!, FontStyle.Bold)}
        cmdSi = New Button With {.Name = "cmdSi", .Text = "&Sí", .Location = New Point(96, 84), .Size = New Size(75, 25),
            .DialogResult = DialogResult.Yes, .TabIndex = 0}
        cmdNo = New Button With {.Name = "cmdNo", .Text = "&No", .Location = New Point(189, 84), .Size = New Size(75, 25),
            .DialogResult = DialogResult.No, .TabIndex = 1}
        Controls.AddRange(New Control() {lblMensaje, cmdSi, cmdNo})
        AcceptButton = cmdSi
        CancelButton = cmdNo
        ClientSize = New Size(360, 121)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        Text = "Servicios"
    End Sub
End Class

''' <summary>
''' Configuración › Sistema: the settings of ElriVo.xml that the program reads at its start and on
''' each connection (server, port, database, its user and password, company, branch, user, PC and
''' system). Aceptar writes the values back into the file; the session takes them at the next start.
''' </summary>
Public Class Configuracion
    Inherits Form

    Friend WithEvents cmdAceptar, cmdCancelar As Button
    Friend ReadOnly Claves() As String = {"Servidor", "Puerto", "BaseDatos", "UsuarioBD", "ClaveBD", "Empresa", "CodSucursal", "Usuario", "IpMaquina", "Sistema"}
    Friend ReadOnly Cajas As New Dictionary(Of String, TextBox)
    Private ReadOnly archivo As String = IO.Path.Combine(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location), "ElriVo.xml")
    Private ReadOnly doc As New Xml.XmlDocument

    Public Sub New()
        Dim etiquetas() As String = {"Servidor", "Puerto", "Base de Datos", "Usuario de la Base", "Clave de la Base", "Empresa", "Sucursal", "Usuario", "PC", "Sistema"}
        doc.Load(archivo)
        For i As Integer = 0 To Claves.Length - 1
            Dim nodo As Xml.XmlElement = Elemento(Claves(i))
            Dim caja As New TextBox With {.Name = Claves(i), .Location = New Point(140, 12 + 26 * i), .Size = New Size(180, 20), .TabIndex = i,
                .Text = If(nodo Is Nothing, "", nodo.GetAttribute("value")), .Enabled = nodo IsNot Nothing}
            If Claves(i) = "ClaveBD" Then caja.PasswordChar = "*"c
            Cajas.Add(Claves(i), caja)
            Controls.Add(New Label With {.Text = etiquetas(i), .Location = New Point(12, 15 + 26 * i), .AutoSize = True})
            Controls.Add(caja)
        Next
        cmdAceptar = New Button With {.Name = "cmdAceptar", .Text = "&Aceptar", .Location = New Point(164, 282), .Size = New Size(75, 25), .TabIndex = 10}
        cmdCancelar = New Button With {.Name = "cmdCancelar", .Text = "&Cancelar", .Location = New Point(245, 282), .Size = New Size(75, 25),
            .DialogResult = DialogResult.Cancel, .TabIndex = 11}
        Controls.AddRange(New Control() {cmdAceptar, cmdCancelar})
        AcceptButton = cmdAceptar
        CancelButton = cmdCancelar
        ClientSize = New Size(332, 319)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        Text = "Configuración del Sistema"
    End Sub

    ''' <summary>
    ''' The add element of the key; keys are updated, never added.
    ''' </summary>
    Private Function Elemento(ByVal clave As String) As Xml.XmlElement
        For Each nodo As Xml.XmlNode In doc("configuration")("Usuario")
            If nodo.Name = "add" AndAlso CType(nodo, Xml.XmlElement).GetAttribute("key") = clave Then Return nodo
        Next
        Return Nothing
    End Function

    Private Sub cmdAceptar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAceptar.Click
        For Each clave As String In Claves
            Dim nodo As Xml.XmlElement = Elemento(clave)
            If nodo IsNot Nothing Then nodo.SetAttribute("value", Cajas(clave).Text.Trim)
        Next
        doc.Save(archivo)
        Mensaje("Configuración guardada: se aplica al volver a entrar al sistema")
        DialogResult = DialogResult.OK
    End Sub
End Class

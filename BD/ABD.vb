Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml

''' <summary>
''' Opens and closes the program's connections to SQL Server. The server, its port, the database
''' and the login come from the Usuario section of ElriVo.xml beside the program.
''' </summary>
Public Class ABD

    Public Sub Abrir(ByRef sqlc As SqlConnection)
        If sqlc Is Nothing Then sqlc = New SqlConnection
        If sqlc.State = ConnectionState.Open Then Exit Sub
        sqlc.ConnectionString = CadenaConexion()
        sqlc.Open()
    End Sub

    Public Sub Cerrar(ByRef sqlc As SqlConnection)
        If sqlc IsNot Nothing AndAlso sqlc.State <> ConnectionState.Closed Then sqlc.Close()
    End Sub

    Private Function CadenaConexion() As String
        Dim clave As New Dictionary(Of String, String)
        Dim doc As New XmlDocument
        doc.Load(Path.Combine(Path.GetDirectoryName(GetType(ABD).Assembly.Location), "ElriVo.xml"))
        For Each nodo As XmlNode In doc("configuration")("Usuario")
            If nodo.Name = "add" Then clave(nodo.Attributes("key").Value) = nodo.Attributes("value").Value
        Next
        Return "Data Source=" & clave("Servidor") & "," & clave("Puerto") & ";Initial Catalog=" & clave("BaseDatos") &
               ";User ID=" & clave("UsuarioBD") & ";Password=" & clave("ClaveBD")
    End Function
End Class

Imports System.Data.SqlClient

''' <summary>
''' Recepcion's "+" on the client field: creates a counter client in CLIENTES from the number
''' (TextBox2, preset with what was typed in the field), surname (TextBox4), name (TextBox5) and
''' telephone (TextBox6). OK hands the new client back through Campo_clave_tablas,
''' Campo_numero_tablas and Campo_descripcion_tablas; Cancelar leaves them as they were.
''' </summary>
Public Class ClienteMostrador
    Inherits Form
    ''' <summary>
    ''' Each box is named by its position, as Number, Surname, Name and Telephone in that order.
    ''' </summary>
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents OK As Button
    Friend WithEvents cmdCancelar As Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim etiquetas() As String = {"Número", "Apellido", "Nombre", "Teléfono"}
        TextBox2 = New TextBox With {.Name = "TextBox2", .MaxLength = 30}
        TextBox4 = New TextBox With {.Name = "TextBox4", .MaxLength = 60}
        TextBox5 = New TextBox With {.Name = "TextBox5", .MaxLength = 60}
        TextBox6 = New TextBox With {.Name = "TextBox6", .MaxLength = 30}
        Dim cajas() As TextBox = {TextBox2, TextBox4, TextBox5, TextBox6}
        For i As Integer = 0 To 3
            cajas(i).Location = New Point(88, 12 + 28 * i)
            cajas(i).Size = New Size(260, 20)
            cajas(i).CharacterCasing = CharacterCasing.Upper
            cajas(i).TabIndex = i
            Controls.Add(New Label With {.Text = etiquetas(i), .Location = New Point(12, 15 + 28 * i), .AutoSize = True})
            Controls.Add(cajas(i))
        Next
        OK = New Button With {.Name = "OK", .Text = "&Aceptar", .Location = New Point(192, 126), .Size = New Size(75, 25), .TabIndex = 4}
        cmdCancelar = New Button With {.Name = "cmdCancelar", .Text = "&Cancelar", .Location = New Point(273, 126), .Size = New Size(75, 25),
            .DialogResult = DialogResult.Cancel, .TabIndex = 5}
        Controls.AddRange(New Control() {OK, cmdCancelar})
        AcceptButton = OK
        CancelButton = cmdCancelar
        ClientSize = New Size(360, 163)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        Text = "Cliente Mostrador"
    End Sub

    Private Sub ClienteMostrador_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The caller presets the number, so the typing starts at the surname.
        If TextBox2.Text <> "" Then ActiveControl = TextBox4
    End Sub

    ''' <summary>
    ''' OK has no DialogResult, so the form stays open until the end of this handler sets it; every
    ''' early exit keeps it open.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK.Click
        ' The form uses its own connection with no transaction: the duplicate check and the insert
        ' are separate commands.
        Dim ser As New BD.ABD
        Dim sqlc As New SqlConnection
        Dim cmd As New SqlCommand

        ' Only the number and the surname are required; the name and telephone may be empty.
        If TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese el Número de Cliente")
            TextBox2.Focus()
            Exit Sub
        End If
        If TextBox4.Text.Trim = "" Then
            Mensaje("Ingrese el Apellido")
            TextBox4.Focus()
            Exit Sub
        End If
        Try
            ser.Abrir(sqlc)
            cmd.Connection = sqlc
            cmd.Parameters.AddWithValue("@NUMCLIENTE", TextBox2.Text.Trim)
            cmd.Parameters.AddWithValue("@APELLIDO", TextBox4.Text.Trim)
            cmd.Parameters.AddWithValue("@NOMBRE", TextBox5.Text.Trim)
            cmd.Parameters.AddWithValue("@TELEFONO", TextBox6.Text.Trim)
            cmd.Parameters.AddWithValue("@CODUSUARIO", UsuCodigo)
            cmd.Parameters.AddWithValue("@CODEMPRESA", EmpCodigo)
            ' Duplicates are checked per company, but CODCLIENTE is computed over the whole table.
            cmd.CommandText = "SELECT COUNT(*) FROM CLIENTES WHERE NUMCLIENTE = @NUMCLIENTE AND CODEMPRESA = @CODEMPRESA"
            If CInt(cmd.ExecuteScalar()) > 0 Then
                Mensaje("El Número de Cliente ya existe")
                TextBox2.Focus()
                Exit Sub
            End If
            ' The key is the highest plus one; the counter client takes the first price list and
            ' client type.
            cmd.CommandText = "DECLARE @CODIGO AS NUMERIC(18) " &
                "SET @CODIGO = (SELECT ISNULL(MAX(CODCLIENTE), 0) + 1 FROM CLIENTES) " &
                "INSERT INTO CLIENTES (CODCLIENTE, NUMCLIENTE, APELLIDO, NOMBRE, TELEFONO, FECHAINGRESO, MAYORISTA, CLIENTEEXENTO, " &
                "CODLISTA, CODTIPOCLIENTE, CODUSUARIO, CODEMPRESA, FECGRA) VALUES (@CODIGO, @NUMCLIENTE, @APELLIDO, @NOMBRE, @TELEFONO, " &
                "GETDATE(), 0, 0, (SELECT MIN(CODLISTA) FROM TIPOLISTA), (SELECT MIN(CODTIPOCLIENTE) FROM TIPOCLIENTE), " &
                "@CODUSUARIO, @CODEMPRESA, GETDATE()) " &
                "SELECT @CODIGO AS CODIGO"
            ' Campo_clave_tablas only changes when the insert succeeds.
            Campo_clave_tablas = CLng(cmd.ExecuteScalar())
        Catch ex As Exception
            Mensaje(ex.Message)
            Exit Sub
        Finally
            ' Also runs on the Exit Sub after a duplicate and after an error, so the connection is
            ' closed on every path.
            ser.Cerrar(sqlc)
        End Try
        Campo_numero_tablas = TextBox2.Text.Trim
        ' With an empty name, surname "X" becomes "X", with no trailing space.
        Campo_descripcion_tablas = Trim(TextBox4.Text.Trim & " " & TextBox5.Text.Trim)
        ' Setting DialogResult closes the modal form and hands back the three fields.
        DialogResult = DialogResult.OK
    End Sub
End Class

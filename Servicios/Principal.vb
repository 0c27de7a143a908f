Imports System.IO
Imports System.Reflection
Imports System.Xml

''' <summary>
''' The session of the program (company, branch, user, PC and system) and the start: Main reads
''' the session from ElriVo.xml beside the program, its descriptions from the database, and runs
''' the main window.
''' </summary>
Module Principal

    Public EmpCodigo, SucCodigo, UsuCodigo As Long
    Public NumSistemas, UsuNivel As Integer
    Public CANDECIMALESCANTIDAD As Integer = 2
    Public CANDECIMALESIMPORTE As Integer = 2
    Public IpMaquina As String = ""
    Public EmpDescripcion As String = ""
    Public SucDescripcion As String = ""
    Public UsuDescripcion As String = ""
    Public ModuloCodigo As String = ""
    Public nomImpresora As String = ""
    ' The keys the text boxes accept: the printable characters but the quote that would break the
    ' SQL, Backspace and Enter (next field); * opens a lookup, + a new client in Recepcion.
    Public StringCadena As String = Chr(8) & Chr(13) & " !""#$%&()*+,-./0123456789:;<=>?@ABCDEFGHIJKLMNOPQRSTUVWXYZ[\]^_`abcdefghijklmnopqrstuvwxyz{|}~ÁÉÍÓÚÜÑáéíóúüñ°"
    Public funcion As New Funcion.Funcion
    Public informe As TalnoTec.Informes
    Public reporte As CrystalDecisions.CrystalReports.Engine.ReportClass
    Public Ver As VerInformes

    Sub Main()
        Application.EnableVisualStyles()
        ' An exception in a screen's event shows its message, and the program goes on.
        AddHandler Application.ThreadException, Sub(sender, e) Mensaje(e.Exception.Message)
        IniciarSesion()
        ' One that leaves the message loop (Mono handles Tab before dispatching) does too: the same window runs on.
        Do
            Try
                Application.Run(MDIServicios)
                Exit Do
            Catch ex As Exception
                Mensaje(ex.Message)
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Sets the culture and the session globals: the codes from ElriVo.xml, the descriptions and the user's level
    ''' from the tables EMPRESA, SUCURSAL and USUARIO, and the company's report builder.
    ''' </summary>
    Public Sub IniciarSesion()
        ' The screens and data parts write and read dates as dd/mm/yyyy and amounts with a decimal comma.
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("es-PY")
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
        Dim doc As New XmlDocument
        doc.Load(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location), "ElriVo.xml"))
        For Each nodo As XmlNode In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                Dim valor As String = nodo.Attributes.GetNamedItem("value").Value
                Select Case nodo.Attributes.GetNamedItem("key").Value
                    Case "Empresa" : EmpCodigo = Val(valor)
                    Case "CodSucursal" : SucCodigo = Val(valor)
                    Case "Usuario" : UsuCodigo = Val(valor)
                    Case "IpMaquina" : IpMaquina = valor
                    Case "Sistema" : NumSistemas = Val(valor)
                End Select
            End If
        Next
        EmpDescripcion = funcion.Descripcion_Tabla("DESEMPRESA", "EMPRESA", "CODEMPRESA", EmpCodigo, EmpCodigo)
        SucDescripcion = funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        UsuDescripcion = funcion.Descripcion_Tabla("DESUSUARIO", "USUARIO", "CODUSUARIO", UsuCodigo, EmpCodigo)
        UsuNivel = Val(funcion.Descripcion_Tabla("NIVEL", "USUARIO", "CODUSUARIO", UsuCodigo, EmpCodigo))
        informe = New TalnoTec.Informes(EmpCodigo, EmpDescripcion)
    End Sub

    ''' <summary>
    ''' Shows a message in the main window's notice panel; "0" means there is nothing to show.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        If mensaje_desplegar <> "0" Then
            With MDIServicios.WinPopup1
                .WinPopupTitulo = "Servicios" : .WinPopupMensaje = mensaje_desplegar : .WinPopupAutoHide = True
                .WinPopupGosthSpeed = 25 : .WinPopupAutoShow = True : .WinPopupGosth = True
            End With
        End If
    End Sub

    ''' <summary>
    ''' Gives every text box of the form the common behaviour: entering it selects its text, so
    ''' typing replaces it.
    ''' </summary>
    Public Sub AsignarEventos(ByVal contenedor As Control)
        For Each control As Control In contenedor.Controls
            If TypeOf control Is TextBox Then AddHandler control.Enter, AddressOf SeleccionarTexto
            AsignarEventos(control)
        Next
    End Sub

    Private Sub SeleccionarTexto(ByVal sender As Object, ByVal e As EventArgs)
        CType(sender, TextBox).SelectAll()
    End Sub
End Module

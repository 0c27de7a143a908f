''' <summary>
''' The failure reasons of the tests, kept through their data class sentMotivoFalla.
''' </summary>
Public Class Motivo_Falla
    Inherits FormTabla
    ''' <summary>
    ''' Fills the FormTabla overrides for the MOTIVO_FALLA table, each handing its call to this data
    ''' object along with the shown key codClave, the typed values Dato(0) and Dato(1), and the user
    ''' and company.
    ''' </summary>
    Private sentMotivoFalla As New sentTipoCliente.sentMotivoFalla

    Public Sub New()
        MyBase.New("Motivo Falla", "MOTIVO_FALLA", "CODMOTIVO_FALLA", "NUMMOTIVO_FALLA", "DESMOTIVO_FALLA")
    End Sub

    Protected Overrides Function Lista() As DataTable
        Return sentMotivoFalla.DsRecorrerCodigo(EmpCodigo)
    End Function

    Protected Overrides Function Leer(ByVal clave As Long, ByVal numero As String) As DataTable
        ' Only the key is used to read the record; numero is ignored.
        Return sentMotivoFalla.DsRecorrerDescripcion(clave)
    End Function

    Protected Overrides Function Insertar() As Boolean
        ' No key is passed.
        Return sentMotivoFalla.Insertar(Dato(0), Dato(1), UsuCodigo, EmpCodigo)
    End Function

    Protected Overrides Function Modificar() As Boolean
        Return sentMotivoFalla.Modificar(codClave, Dato(0), Dato(1), UsuCodigo, EmpCodigo)
    End Function

    Protected Overrides Function Eliminar() As Boolean
        Return sentMotivoFalla.Eliminar(codClave, Dato(0), Dato(1), UsuCodigo, EmpCodigo)
    End Function
End Class

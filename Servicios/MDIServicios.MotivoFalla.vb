Partial Public Class MDIServicios
    Inherits Form

#Region "Menu"
    ''' <summary>
    ''' Record-screen steps, with the eight buttons passed before the form opens. A False result
    ''' only shows the message, and the form still opens.
    ''' </summary>
    Private Sub MotivoFallaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MotivoFallaToolStripMenuItem.Click
        Dim Motivo_Falla As New Motivo_Falla
        ModuloCodigo = "Motivo Falla"
        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        ' retorno keeps the Boolean result for the test below. The buttons are matched by position
        ' in the same order as the other Otorgarpermisos_sin_reporte calls.
        Dim retorno = sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Motivo_Falla.cmdAnterior, Motivo_Falla.cmdPrimero, Motivo_Falla.cmdSiguiente, Motivo_Falla.cmdUltimo, Motivo_Falla.cmdEliminar, Motivo_Falla.cmdBuscar, Motivo_Falla.cmdNuevo, Motivo_Falla.cmdModificar, EmpCodigo)
        If retorno = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If
        AbreForm(Motivo_Falla)
    End Sub
#End Region

    Private Sub RangosToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RangosToolStripMenuItem.Click

    End Sub
End Class

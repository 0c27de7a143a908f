Partial Public Class MDIServicios
    Inherits Form

#Region "Menu"
    Private Sub MotivoFallaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MotivoFallaToolStripMenuItem.Click
        Dim Motivo_Falla As New Motivo_Falla
        ModuloCodigo = "Motivo Falla"
        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        Dim retorno = sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Presupuesto.cmdAnterior, Presupuesto.cmdPrimero, Presupuesto.cmdSiguiente, Presupuesto.cmdUltimo, Presupuesto.cmdEliminar, Presupuesto.cmdImprimir, Presupuesto.cmdNuevo, Presupuesto.cmdBuscar, EmpCodigo)
        If retorno = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If
        AbreForm(Motivo_Falla)
    End Sub
#End Region

    Private Sub RangosToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RangosToolStripMenuItem.Click

    End Sub
End Class

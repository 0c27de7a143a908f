Imports BD.BD
Imports BD.DAOBD
Imports SentParametros.sentParametros

Imports Reportes.Reportes
Imports System.IO

Imports System.Net.Sockets

Partial Public Class MDIServicios
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each report handler here follows the same steps. It sets ModuloCodigo, then asks
    ''' Entrar_OpciondeMenu about that module: a result of 0 shows "Acceso Denegado" and opens
    ''' nothing. Otherwise it opens the form and passes the form's cmdMostrar button to
    ''' Otorgarpermisos_reportes. ModuloCodigo is assigned first because both calls take it, so
    ''' changing its text changes what both calls are asked about.
    ''' </summary>
    Private Sub SolucionesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SolucionesToolStripMenuItem.Click
        Dim frmSoluciones As New RangoSoluciones


        ModuloCodigo = "Soluciones de Orden de Trabajo" 'Codigo del Modulo

        ' The entry check runs before anything is shown, so a denied user never sees the form.
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        ' The form opens before the permission call. When that call returns False, the form is
        ' already showing and the message appears over it. The Exit Sub that follows is the
        ' handler's last step, so it leaves the form open.
        AbreForm(frmSoluciones)


        ' The table names MODULOS, USUARIO, SISTEMAS and MODULOUSUARIO are passed as text, in the
        ' same order in every handler of this class.
        If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                                "SISTEMAS", "MODULOUSUARIO", frmSoluciones.cmdMostrar, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            Exit Sub
        End If


    End Sub


    ''' <summary>
    ''' Same steps and order as SolucionesToolStripMenuItem_Click, with its own module text and
    ''' form.
    ''' </summary>
    Private Sub ManoDeObraToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ManoDeObraToolStripMenuItem.Click
        Dim frmManoObra As New RangoManoObra

        ModuloCodigo = "Mano de Obra de Orden de Trabajo" 'Codigo del Modulo

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(frmManoObra)


        If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                                "SISTEMAS", "MODULOUSUARIO", frmManoObra.cmdMostrar, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' This screen has record buttons instead of one report button. Otorgarpermisos_sin_reporte
    ''' therefore gets eight of them, matched by position: the four navigation buttons, then
    ''' cmdEliminar, cmdBuscar, cmdNuevo and cmdModificar.
    ''' </summary>
    Private Sub DevoluciónDeMaterialesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DevoluciónDeMaterialesToolStripMenuItem.Click
        Dim DevolucionMaterial As New DevolucionMateriales

        ModuloCodigo = "Devolucion de Materiales" 'Codigo del Modulo

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If

        ' As in the report handlers, the form is shown before its buttons go to the permission
        ' call.
        AbreForm(DevolucionMaterial)

        If sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                                   "SISTEMAS", "MODULOUSUARIO", DevolucionMaterial.cmdAnterior, DevolucionMaterial.cmdPrimero, DevolucionMaterial.cmdSiguiente, DevolucionMaterial.cmdUltimo, DevolucionMaterial.cmdEliminar, DevolucionMaterial.cmdBuscar, DevolucionMaterial.cmdNuevo, DevolucionMaterial.cmdModificar, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Report steps again: entry check, open the form, then pass its cmdMostrar to
    ''' Otorgarpermisos_reportes.
    ''' </summary>
    Private Sub CargaToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles CargaToolStripMenuItem3.Click
        Dim control As New ControlCargaDevolucionMateriales

        ModuloCodigo = "ControlCargaDevolucionMateriales" 'Codigo del Modulo

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(control)


        If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                                "SISTEMAS", "MODULOUSUARIO", control.cmdMostrar, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Same report steps, for the product movement form of material returns.
    ''' </summary>
    Private Sub MovimientoToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles MovimientoToolStripMenuItem1.Click
        Dim movimiento As New MovimientoDevolucionMateriales

        ModuloCodigo = "Movimiento de Productos por Devolucion" 'Codigo del Modulo

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If

        AbreForm(movimiento)

        If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                              "SISTEMAS", "MODULOUSUARIO", movimiento.cmdMostrar, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Same steps, but the button handed to Otorgarpermisos_reportes is the form's cmdConsultar,
    ''' not a cmdMostrar.
    ''' </summary>
    Private Sub ConsultarESNToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConsultarESNToolStripMenuItem.Click
        Dim frmConsultaESN As New ConsultaESN

        ModuloCodigo = "Consultar ESN" 'Codigo del Modulo

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If

        AbreForm(frmConsultaESN)

        If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                              "SISTEMAS", "MODULOUSUARIO", frmConsultaESN.cmdConsultar, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            Exit Sub
        End If

    End Sub
''' <summary>
''' Only UsuNivel 1 reaches the configuration form, and any other level returns with no message.
''' Conf is created before the check either way. ShowDialog opens the form modally, so this handler
''' waits until it closes.
''' </summary>
Private Sub SistemaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SistemaToolStripMenuItem.Click
        Dim Conf As New Configuracion
        If UsuNivel <> 1 Then
            Exit Sub
        End If
        Conf.ShowDialog()
    End Sub

    ''' <summary>
    ''' In this handler the permission call runs before the form opens. A False result only shows
    ''' the message, and the form still opens on the last line.
    ''' </summary>
    Private Sub PresupuestoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PresupuestoToolStripMenuItem.Click
        Dim frmPresupuesto As New Presupuesto
         ' ok3 is a new Button that is added to no form. It fills the ninth button position of
         ' Otorgarpermisos_sin_reporte_anular, so nothing that call does to it is visible.
         Dim ok3 As Button = New Button()
        ModuloCodigo = "Presupuesto" 'Codigo del Modulo

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        ' The buttons are matched by position: cmdImprimir sixth, cmdNuevo seventh, cmdBuscar
        ' eighth and ok3 ninth. This follows the _anular parameter list, not the eight-button
        ' order of the sin_reporte calls.
        If sentFuncion.Otorgarpermisos_sin_reporte_anular(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                                          "SISTEMAS", "MODULOUSUARIO", frmPresupuesto.cmdAnterior, frmPresupuesto.cmdPrimero, frmPresupuesto.cmdSiguiente, frmPresupuesto.cmdUltimo, frmPresupuesto.cmdEliminar, frmPresupuesto.cmdImprimir, frmPresupuesto.cmdNuevo, frmPresupuesto.cmdBuscar, ok3, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If
        ' This line is reached whether or not permissions were granted.
        AbreForm(frmPresupuesto)
    End Sub


    ''' <summary>
    ''' Report steps for the budget load control form.
    ''' </summary>
    Private Sub CargaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CargaToolStripMenuItem.Click
        Dim control As New ControlCargaPresupuesto

        ModuloCodigo = "Control de Carga de Presupuestos" 'Codigo del Modulo

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(control)

        If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                                "SISTEMAS", "MODULOUSUARIO", control.cmdMostrar, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Report steps for the product movement form of budgets.
    ''' </summary>
    Private Sub MovimientoToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles MovimientoToolStripMenuItem2.Click
        Dim movimiento As New MovimientoPresupuesto

        ModuloCodigo = "Movimiento de Productos en Presupuesto" 'Codigo del Modulo

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If

        AbreForm(movimiento)

        If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                              "SISTEMAS", "MODULOUSUARIO", movimiento.cmdMostrar, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Report steps for the work-order report of equipment in the workshop.
    ''' </summary>
    Private Sub EquiposEnTallerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EquiposEnTallerToolStripMenuItem.Click
        Dim frmEquiposTaller As New RangoOrdenTrabajoEquiposTaller

        ModuloCodigo = "Orden de Trabajo-Equipos en Taller" 'Codigo del Modulo

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If

        AbreForm(frmEquiposTaller)

        If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                              "SISTEMAS", "MODULOUSUARIO", frmEquiposTaller.cmdMostrar, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Record-screen steps as in the material return handler: open the form, then pass its eight
    ''' buttons to Otorgarpermisos_sin_reporte.
    ''' </summary>
    Private Sub RecepciónDeMercaderíasToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RecepciónDeMercaderíasToolStripMenuItem.Click
        Dim frmRecepcion As New Recepcion

        ModuloCodigo = "Recepcion de Mercaderias" 'Codigo del Modulo

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If

        AbreForm(frmRecepcion)

        If sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                                   "SISTEMAS", "MODULOUSUARIO", frmRecepcion.cmdAnterior, frmRecepcion.cmdPrimero, frmRecepcion.cmdSiguiente, frmRecepcion.cmdUltimo, frmRecepcion.cmdEliminar, frmRecepcion.cmdBuscar, frmRecepcion.cmdNuevo, frmRecepcion.cmdModificar, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Going from minimized back to maximized puts the form through both window states on one tick.
    ''' Stopping the timer makes this happen once each time Timer2 is started.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Me.WindowState = FormWindowState.Minimized
        Me.WindowState = FormWindowState.Maximized
        Timer2.Stop()
    End Sub
    ''' <summary>
    ''' Only UsuNivel 1 may change the PC number. The new value goes to IpMaquina and to Label3, and
    ''' is then written into the IpMaquina entry of ElriVo.xml next to the program. Example: typing
    ''' 7 shows "PC = 7" and sets value="7" on the add element whose key is IpMaquina.
    ''' </summary>
    Private Sub PcToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PcToolStripMenuItem.Click
        If UsuNivel <> 1 Then
            Exit Sub
        End If

        Dim resultado As String
        ' The prompt is prefilled with the current IpMaquina, so accepting it unchanged rewrites
        ' the same value.
        resultado = InputBox("Ingrese el Número de PC", "Configuración de PC", IpMaquina)
        ' Cancel also returns an empty string, so a blank answer and Cancel both leave IpMaquina
        ' and the file as they were.
        If resultado = "" Then Exit Sub

        ' IpMaquina and the label change before the file is touched. If loading or saving then
        ' throws, the running value is already the new one.
        IpMaquina = resultado

        Me.Label3.Text = "PC = " & IpMaquina

        Dim currentAssembly As Reflection.Assembly
        currentAssembly = Reflection.Assembly.GetExecutingAssembly()
        Dim startupPath As String
        Dim cfgname As String

        ' Assembly.Location is the full path of the running program file. GetDirectoryName strips
        ' the file name, so ElriVo.xml is looked for in the program's folder.
        startupPath = currentAssembly.Location
        cfgname = startupPath
        startupPath = Path.GetDirectoryName(startupPath)

        Dim fileInfo As New FileInfo(startupPath & "\ElriVo.xml")
        Dim configDoc As New Xml.XmlDocument
        ' Load throws if the file is missing or is not well-formed XML.
        configDoc.Load(fileInfo.FullName)

        Dim appSettingNode As Xml.XmlNode
        

        ' The loop walks the child nodes of configuration/Usuario. If either element is absent,
        ' Item returns Nothing and the loop throws.
        For Each appSettingNode In configDoc.Item("configuration").Item("Usuario")
            ' Comments and elements other than add are skipped.
            If appSettingNode.Name = "add" Then
                ' Every add element whose key is IpMaquina gets the new value. If there is none,
                ' the file is saved unchanged. An add element without a key attribute makes
                ' GetNamedItem return Nothing and throws here.
                If appSettingNode.Attributes.GetNamedItem("key").Value = "IpMaquina" Then
                    appSettingNode.Attributes.GetNamedItem("value").Value = IpMaquina
                End If

            End If
        Next

        ' Save rewrites the whole document at the path it was loaded from.
        configDoc.Save(fileInfo.FullName)
    End Sub

    ''' <summary>
    ''' Report steps for the work-order summary form.
    ''' </summary>
    Private Sub ResumenDeOTToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResumenDeOTToolStripMenuItem.Click
        Dim frmResumenOT As New RangoOrdenTrabajoPresupuestoVentas

        ModuloCodigo = "Resumen de OT" 'Codigo del Modulo

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If

        AbreForm(frmResumenOT)

        If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                              "SISTEMAS", "MODULOUSUARIO", frmResumenOT.cmdMostrar, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Record-screen check, but it runs before the form opens. On False only the message is shown,
    ''' and the form still opens below.
    ''' </summary>
    Private Sub TesteoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TesteoToolStripMenuItem.Click
        Dim frmOrdenTesteo As New OrdenDeTesteo

        ModuloCodigo = "Orden de Testeo" 'Codigo del Modulo

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If

        If sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                                          "SISTEMAS", "MODULOUSUARIO", frmOrdenTesteo.cmdAnterior, frmOrdenTesteo.cmdPrimero, frmOrdenTesteo.cmdSiguiente, frmOrdenTesteo.cmdUltimo, frmOrdenTesteo.cmdEliminar, frmOrdenTesteo.cmdBuscar, frmOrdenTesteo.cmdNuevo, frmOrdenTesteo.cmdModificar, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If

        AbreForm(frmOrdenTesteo)

    End Sub

    ''' <summary>
    ''' Same order as the test order handler: the permission call comes first, and the Testeo form
    ''' opens even after a False result.
    ''' </summary>
    Private Sub TesteoToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles TesteoToolStripMenuItem1.Click
        Dim frmTesteo As New Testeo

        ModuloCodigo = "Testeo" 'Codigo del Modulo
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If

        If sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                                          "SISTEMAS", "MODULOUSUARIO", frmTesteo.cmdAnterior, frmTesteo.cmdPrimero, frmTesteo.cmdSiguiente, frmTesteo.cmdUltimo, frmTesteo.cmdEliminar, frmTesteo.cmdBuscar, frmTesteo.cmdNuevo, frmTesteo.cmdModificar, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If

        AbreForm(frmTesteo)

    End Sub

    ''' <summary>
    ''' Report steps: the form opens first, then its cmdMostrar goes to Otorgarpermisos_reportes.
    ''' </summary>
    Private Sub ResumenOrdenDeTesteoToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ResumenOrdenDeTesteoToolStripMenuItem1.Click
        Dim frmResumenTesteo As New RangoOrdenTesteo

        ModuloCodigo = "Resumen Orden de Testeo" 'Codigo del Modulo
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If


        AbreForm(frmResumenTesteo)

        If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO",
                                                  "SISTEMAS", "MODULOUSUARIO", frmResumenTesteo.cmdMostrar, EmpCodigo) = False Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            Exit Sub
        End If

    End Sub

End Class

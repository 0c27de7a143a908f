' Handles the menu commands of the MDI parent form for work orders, payment setup, queries and
' materials. Most handlers follow one sequence: create the child form, store a module name in the
' shared ModuloCodigo, ask sentFuncion.Entrar_OpciondeMenu whether this user, company and system
' may enter that module, and then open the form through AbreForm. Editing forms then hand their
' navigation and edit buttons to Otorgarpermisos_sin_reporte, while report forms hand only
' cmdMostrar to Otorgarpermisos_reportes. A few handlers stop after opening the form, one
' delegates to VerificarModulos, and the two help handlers launch the Windows Help viewer on a
' file in the application folder.
Imports System.Windows.Forms
Imports CrystalDecisions.Shared
Imports vbWindowsUI
Imports MetroFramework
Imports LaMarvin.Windows.Forms.ColorPicker
Imports CrystalDecisions.Windows.Forms
Imports System.IO
Imports BD.Sql

Partial Public Class MDIServicios
    Inherits System.Windows.Forms.Form

#Region "MENU PRINCIPAL"
    'Ordenes de Trabajo
    Private Sub OrdenDeTrabajoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OrdenDeTrabajoToolStripMenuItem.Click
        ' The form is constructed before the access check, so its constructor runs even when entry
        ' is then denied; the check only decides whether AbreForm ever shows it.
        Dim Formulario As New OrdenTrabajo
        ' ModuloCodigo is not a local, so it keeps this value after the handler returns. The same
        ' string is passed explicitly to both permission calls below, which makes it the key for
        ' this module's access rules rather than the menu caption.
        ModuloCodigo = "Orden de Trabajo"

        ' A result of 0 means the user has no entry to this module for this company and system;
        ' any other value lets the form open.
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            ' AbreForm runs before the button permission call, so a False result below shows its
            ' message while the form is already open; nothing in this handler closes it
            ' afterwards.
            AbreForm(Formulario)
            ' The eight navigation and edit buttons are passed in with the module tables' names. A
            ' False result only produces the message and ends the handler.
            If sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Formulario.cmdAnterior, Formulario.cmdPrimero, Formulario.cmdSiguiente, Formulario.cmdUltimo, Formulario.cmdEliminar, Formulario.cmdBuscar, Formulario.cmdNuevo, Formulario.cmdModificar, EmpCodigo) = False Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
                Exit Sub
            Else
                ' permisoMod is set only when cmdModificar is still visible after the call above
                ' and the extra "Cambiar Tecnico" check passes; in every other case this handler
                ' leaves permisoMod untouched.
                If Formulario.cmdModificar.Visible = True Then
                    ' This check goes through funcion rather than sentFuncion and uses the fixed
                    ' name "Cambiar Tecnico" instead of ModuloCodigo, so it is granted separately
                    ' from access to the work order module itself. It takes no buttons.
                    If funcion.Otorgarpermisos_("Cambiar Tecnico", NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", EmpCodigo) = True Then
                        Formulario.permisoMod = True
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub RangoDeComprobantesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RangoDeComprobantesToolStripMenuItem.Click
        Dim Formulario As New RangodeComprobantes
        ' This module name is also used by the Comprobantes handler further down, so one access
        ' rule governs both the range editor and the range report.
        ModuloCodigo = "Rango de Comprobante"

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
            ' Same button permission step as the work order form, but this handler sets no extra
            ' flag on the form afterwards.
            If sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Formulario.cmdAnterior, Formulario.cmdPrimero, Formulario.cmdSiguiente, Formulario.cmdUltimo, Formulario.cmdEliminar, Formulario.cmdbuscar, Formulario.cmdNuevo, Formulario.cmdModificar, EmpCodigo) = False Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        End If
    End Sub
    Private Sub PorFechaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PorFechaToolStripMenuItem.Click
        Dim Formulario As New RangoOrdenTrabajoFecha
        ModuloCodigo = "Orden de Trabajo por Fecha"

        ' Same entry rule as the other handlers: 0 denies, any other value opens the form.
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
            ' Report forms pass only cmdMostrar, so this permission call decides the state of that
            ' single button rather than a set of navigation buttons.
            If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Formulario.cmdMostrar, EmpCodigo) = False Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        End If
    End Sub
    Private Sub PorClienteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PorClienteToolStripMenuItem.Click
        Dim Formulario As New RangoOrdenTrabajoCliente
        ' The access key is "Orden de Trabajo-Equipos en Taller", not a per-client name, so
        ' permissions for this menu entry must be granted under that string.
        ModuloCodigo = "Orden de Trabajo-Equipos en Taller"

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
            ' Like the other report handlers, a False result only shows the message, with the form
            ' already open.
            If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Formulario.cmdMostrar, EmpCodigo) = False Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        End If
    End Sub
    Private Sub AutorizarOrdenDeTrabajoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutorizarOrdenDeTrabajoToolStripMenuItem.Click
        Dim Formulario As New AutorizacionOrdenTrabajo
        ModuloCodigo = "Autorizar Orden de Trabajo"

        ' Only the entry check applies here. No button permission call follows AbreForm, so the
        ' form's buttons keep whatever state the form itself gives them.
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
        End If
    End Sub
    Private Sub CerrarOrdenDeTrabajoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CerrarOrdenDeTrabajoToolStripMenuItem.Click
        Dim Formulario As New CierreOrdenTrabajo
        ModuloCodigo = "Cerrar Orden de Trabajo"

        ' Like the authorization handler, this one applies only the entry check before opening the
        ' form.
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
        End If
    End Sub
    Private Sub CerradaPorFechaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CerradaPorFechaToolStripMenuItem.Click
        Dim Formulario As New RangoOrdenTrabajoCerradaFecha
        ' Each report form has its own module name, so being allowed into the open work order
        ' reports does not by itself grant the closed order report.
        ModuloCodigo = "Orden de Trabajo Cerrada por Fecha"

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
            ' Report permission check on cmdMostrar, run after the form is opened.
            If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Formulario.cmdMostrar, EmpCodigo) = False Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        End If
    End Sub
    Private Sub AutorizadoPorFechaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutorizadoPorFechaToolStripMenuItem.Click
        Dim Formulario As New RangoOrdenTrabajoAutorizadaFecha
        ' Separate access key for the report of authorized orders.
        ModuloCodigo = "Orden de Trabajo Autorizada por Fecha"

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
            ' Report permission check on cmdMostrar, run after the form is opened.
            If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Formulario.cmdMostrar, EmpCodigo) = False Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        End If
    End Sub
    Private Sub SoluciónDeOrdenDeTrabajoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SoluciónDeOrdenDeTrabajoToolStripMenuItem.Click
        Dim Formulario As New OrdenTrabajoSolucion
        ModuloCodigo = "Solución de Orden de Trabajo"

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
            ' Same button permission step as the main work order form, but no "Cambiar Tecnico"
            ' check follows.
            If sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Formulario.cmdAnterior, Formulario.cmdPrimero, Formulario.cmdSiguiente, Formulario.cmdUltimo, Formulario.cmdEliminar, Formulario.cmdBuscar, Formulario.cmdNuevo, Formulario.cmdModificar, EmpCodigo) = False Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        End If
    End Sub
    Private Sub ComprobantesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ComprobantesToolStripMenuItem.Click
        Dim Formulario As New RangoComprobante
        ' Shares "Rango de Comprobante" with the range editor above, yet uses the report
        ' permission call with cmdMostrar instead of the navigation buttons.
        ModuloCodigo = "Rango de Comprobante"

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
            If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Formulario.cmdMostrar, EmpCodigo) = False Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        End If
    End Sub

    Private Sub ElriVoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ElriVoToolStripMenuItem.Click
        Try
            Dim sentSistema As New Funcion.Sistema
            ' The file name is appended with its own backslash to the application path. For a
            ' returned path of C:\App this gives C:\App\ELRIVO.HLP.
            Dim archivo As String = sentSistema.AppPath(False) & "\ELRIVO.HLP"
            ' Checking existence first means a missing help file gives the "not installed" message
            ' instead of going to the generic error below.
            If System.IO.File.Exists(archivo) Then
                ' The path is wrapped in double quotes so a folder name containing spaces still
                ' reaches the viewer as one argument. The window style value 1 is
                ' AppWinStyle.NormalFocus, which opens the viewer normally and gives it focus.
                Shell("C:\WINDOWS\winhlp32.exe """ & archivo & """", 1)
            Else
                MsgBox("La ayuda no está instalada", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ElriVo®")
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("El Sistema no puede iniciar la ayuda", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ElriVo®")
        End Try
    End Sub
    Private Sub ContenidoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ContenidoToolStripMenuItem.Click
        Try
            Dim sentSistema As New Funcion.Sistema
            ' Same flow as the ELRIVO help handler, only the file name differs.
            Dim archivo As String = sentSistema.AppPath(False) & "\SERVICIOS.HLP"
            ' The viewer is started only if this file exists in the application folder.
            If System.IO.File.Exists(archivo) Then
                Shell("C:\WINDOWS\winhlp32.exe """ & archivo & """", 1)
            Else
                MsgBox("La ayuda no está instalada", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ElriVo®")
                Exit Sub
            End If
        Catch ex As Exception
            ' Same message as the other help handler for any failure while launching.
            MsgBox("El Sistema no puede iniciar la ayuda", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ElriVo®")
        End Try
    End Sub
    Private Sub ManoDeObraPorTécnicoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ManoDeObraPorTécnicoToolStripMenuItem.Click
        Dim Formulario As New OrdenTrabajoManoObra
        ' Separate access key for labour per technician, checked like the other editing forms.
        ModuloCodigo = "Mano de Obra por Técnico"

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
            ' Navigation and edit buttons are passed to the permission call after the form is
            ' open; a False result shows only the message.
            If sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Formulario.cmdAnterior, Formulario.cmdPrimero, Formulario.cmdSiguiente, Formulario.cmdUltimo, Formulario.cmdEliminar, Formulario.cmdBuscar, Formulario.cmdNuevo, Formulario.cmdModificar, EmpCodigo) = False Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        End If
    End Sub
    'Fin de Ordenes de Trabajo

    'Métodos de Pagos
    Private Sub MonedaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MonedaToolStripMenuItem.Click
        Dim Formulario As New Monedas
        ' Currency setup uses the editing form pattern with both the entry check and the button
        ' permission call.
        ModuloCodigo = "Moneda"

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
            ' A False result only shows the message; the currency form is already open at this
            ' point.
            If sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Formulario.cmdAnterior, Formulario.cmdPrimero, Formulario.cmdSiguiente, Formulario.cmdUltimo, Formulario.cmdEliminar, Formulario.cmdBuscar, Formulario.cmdNuevo, Formulario.cmdModificar, EmpCodigo) = False Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        End If
    End Sub
    Private Sub CotizaciónDeMonedasToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CotizaciónDeMonedasToolStripMenuItem.Click
        Dim Formulario As New Cotizacion
        ' Currency rates get only the entry check, with no button permission call after AbreForm.
        ModuloCodigo = "Cotización de Monedas"

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
        End If
    End Sub
    'Fin de Métodos de Pagos

    'Consultas
    Private Sub ConsultarOrdenDeTrabajoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConsultarOrdenDeTrabajoToolStripMenuItem.Click
        Dim Formulario As New OrdenTrabajoConsulta
        ' The work order query is treated as a report: after the entry check only cmdMostrar goes
        ' through the permission call.
        ModuloCodigo = "Consultar Orden de Trabajo"

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
            ' A False result leaves the query form open and only shows the message.
            If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Formulario.cmdMostrar, EmpCodigo) = False Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        End If
    End Sub
    'Fin de Consultas
#End Region

#Region "MENU COMERCIAL"
    'Comercial
    Private Sub MódulosToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MódulosToolStripMenuItem.Click
        ' No ModuloCodigo assignment or entry check happens in this handler; everything is left to
        ' VerificarModulos, and ModuloCodigo keeps the value from the last menu used.
        VerificarModulos()
    End Sub
    Private Sub PedidoDeMaterialesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PedidoDeMaterialesToolStripMenuItem.Click
        Dim Formulario As New PedidoMateriales
        ' Materials orders use the editing form pattern: entry check, AbreForm, then the button
        ' permission call.
        ModuloCodigo = "Pedido de Materiales"

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
            ' The navigation and edit buttons of the materials order form are passed in after it
            ' is opened.
            If sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Formulario.cmdAnterior, Formulario.cmdPrimero, Formulario.cmdSiguiente, Formulario.cmdUltimo, Formulario.cmdEliminar, Formulario.cmdBuscar, Formulario.cmdNuevo, Formulario.cmdModificar, EmpCodigo) = False Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        End If
    End Sub
    Private Sub CargaToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles CargaToolStripMenuItem2.Click
        Dim Formulario As New ControlCargaPedidoMateriales
        ' The load control is treated as a report, so only cmdMostrar is checked after the entry
        ' check.
        ModuloCodigo = "Control de Carga de Pedido de Materiales"

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
            ' A False result only shows the message, with the load control form already open.
            If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Formulario.cmdMostrar, EmpCodigo) = False Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        End If
    End Sub
    Private Sub MovimientoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MovimientoToolStripMenuItem.Click
        Dim Formulario As New MovimientoPedidoMateriales
        ' The access key names product movements by order, which differs from the menu caption, so
        ' permissions must be stored under this string.
        ModuloCodigo = "Movimiento de Productos por Pedido"

        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        Else
            AbreForm(Formulario)
            ' Report permission check on cmdMostrar; a False result shows only the message and
            ' ends the handler.
            If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", Formulario.cmdMostrar, EmpCodigo) = False Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        End If
    End Sub
    'Fin Comercial
#End Region

End Class

' Implements the main MDI window of the services application. Its load handler fills the title and
' status labels from session globals and starts both timers, and its menu handlers open child
' forms. Each catalog handler follows the same order: it sets the shared ModuloCodigo, asks
' sentFuncion.Entrar_OpciondeMenu for access, opens the form through AbreForm, and then hands the
' form's buttons to a permission routine. AbreForm focuses an already open child with the same
' Name instead of showing a second one. Window menu items arrange or close the children, and two
' items end or restart the application.
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports MetroFramework
Imports Reportes
Imports SentOrdenTrabajo
Imports SentProducto

Partial Public Class MDIServicios
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows a form as an MDI child of this window. Callers always pass a freshly created instance
    ''' and rely on this method to decide whether that instance is shown or discarded.
    ''' </summary>
    Sub AbreForm(ByVal formulario As Form)

        Dim Formularios As Form
        Dim x As Integer
        ' Each form passed in gets this window's icon, whether it ends up shown or disposed.
        formulario.Icon = Me.Icon

        ' Scans the current children in order and stops at the first whose Name matches by Is. On
        ' a match the caller's new instance is disposed and the open child gets focus, so the
        ' caller's form is not shown.
        For x = 0 To Me.MdiChildren.Length - 1   ' Recorre todos los formularios
            Formularios = Me.MdiChildren(x)     ' Asigna un formulario
            If Formularios.Name Is formulario.Name Then
                formulario.Dispose()        'elimina el objeto actual
                Formularios.Focus()     'le da el control
                Exit Sub
            End If
        Next

        ' Setting MdiParent before Show makes the form open inside this window's client area
        ' rather than as a separate top-level window.
        formulario.MdiParent = Me    ' lo hace MDI
        formulario.Show()            ' muestra el Formulario

        ' Repaints the parent so its background and labels are redrawn around the new child.
        Me.Refresh()

    End Sub


    ''' <summary>
    ''' Repaints the whole window on every resize, so the background and status labels are redrawn
    ''' at the new size.
    ''' </summary>
    Private Sub RefrescarAlRedimensionar(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Opens Madre after the access check. Unlike the other catalog handlers, nothing here calls a
    ''' permission routine on its buttons afterwards.
    ''' </summary>
    Private Sub MadreToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MadreToolStripMenuItem.Click
        Dim NuevoForm As New Madre

        ' ModuloCodigo is shared state that the access check reads, so it must be assigned before
        ' that call.
        ModuloCodigo = "Madre"
        ' A result of 0 means the user may not enter this module; the new form is then never
        ' shown.
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(NuevoForm)


    End Sub

    ''' <summary>
    ''' The End statement stops the program at once instead of closing this window through the usual
    ''' form events.
    ''' </summary>
    Private Sub SalirToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalirToolStripMenuItem1.Click
        ' SALIR DEL SISTEMA
        End
    End Sub

    ''' <summary>
    ''' A typical catalog handler. The access check decides whether the form opens;
    ''' Otorgarpermisos_sin_reporte then gets the eight record buttons plus the company code. A
    ''' False result only shows a message, and the form stays open.
    ''' </summary>
    Private Sub EmpresaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmpresaToolStripMenuItem.Click
        Dim NuevoForm As New Empresa

        ModuloCodigo = "Empresa"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(NuevoForm)

        If Not (sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", NuevoForm.cmdAnterior, NuevoForm.cmdPrimero, NuevoForm.cmdSiguiente, NuevoForm.cmdUltimo, NuevoForm.cmdEliminar, NuevoForm.cmdBuscar, NuevoForm.cmdNuevo, NuevoForm.cmdModificar, EmpCodigo)) Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If
    End Sub

    ''' <summary>
    ''' Restarts the process, so startup runs again and every global is initialised afresh.
    ''' </summary>
    Private Sub CambiarDeEmpresaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CambiarDeEmpresaToolStripMenuItem.Click
        Application.Restart()
    End Sub

    ''' <summary>
    ''' Closes every child. The loop runs once per child counted at the start and always closes
    ''' index 0, because each Close drops the first entry from MdiChildren. With three children it
    ''' closes the first, then the former second, then the former third.
    ''' </summary>
    Private Sub CerrarTodasToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CerrarTodasToolStripMenuItem.Click
        Dim x As Integer
        For x = 0 To Me.MdiChildren.Length - 1
            Me.MdiChildren(0).Close()
        Next
        ' Repaints the empty client area after the children are gone.
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The layout commands below only rearrange the open children; they do not open or close any.
    ''' </summary>
    Private Sub CascadaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CascadaToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.Cascade)
    End Sub


    Private Sub HorizontalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HorizontalToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub VerticalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerticalToolStripMenuItem.Click
        Me.LayoutMdi(MdiLayout.TileVertical)
    End Sub

    ''' <summary>
    ''' About is shown modally, not as an MDI child, so AbreForm's duplicate check does not apply to
    ''' it.
    ''' </summary>
    Private Sub AcercaDeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcercaDeToolStripMenuItem.Click
        Dim frm As New AcercaDe
        frm.Icon = Me.Icon
        frm.ShowDialog()
    End Sub


    ''' <summary>
    ''' Builds the caption and status labels from session globals that must already be set when this
    ''' window loads, and then starts both timers.
    ''' </summary>
    Private Sub MDIServicios_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Keeps WinPopup1 in front of the other controls on this window.
        WinPopup1.BringToFront()
        ' Path of the running assembly, read further down for its file version.
        Dim rutaApp As String = System.Reflection.Assembly.GetExecutingAssembly.Location

        ' Only users at level 1 see the Configuración menu; every other level has it hidden.
        If UsuNivel = 1 Then
            ConfiguraciónToolStripMenuItem.Visible = True
        Else
            ConfiguraciónToolStripMenuItem.Visible = False
        End If

        Me.Text = "Servicios - " & EmpDescripcion

        ' Looks up the branch name in the SUCURSAL table by SucCodigo and EmpCodigo.
        Label1.Text = "SUCURSAL = " & funcion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        Label2.Text = "USUARIO  = " & UsuDescripcion & " - "
        Label3.Text = "PC = " & IpMaquina

        ' Stat: SUCURSAL - USUARIO - PC
        lblEmpresa.Text = EmpDescripcion.Trim
        lblDatosSucursal.Text = SucDescripcion.Trim & "   PC." & IpMaquina
        lblUsuario.Text = UsuDescripcion.Trim & "   "
        ' The version shown is the file version of the running executable, not a value kept in the
        ' database.
        lblVersion.Text = "Versión: " & System.Diagnostics.FileVersionInfo.GetVersionInfo(rutaApp).FileVersion

        ' Appends a role name to Label2. For UsuNivel = 2 the label ends in " - SUPERVISOR".
        ' Levels other than 1, 2 or 3 leave it ending in " - ".
        Select Case UsuNivel

            Case 1
                Label2.Text = Label2.Text & "ADMINISTRADOR"
            Case 2
                Label2.Text = Label2.Text & "SUPERVISOR"
            Case 3
                Label2.Text = Label2.Text & "OPERADOR"
        End Select

        ' Timer1's tick handler below controls Panel2; both timers start only after the labels are
        ' filled.
        Timer1.Enabled = True
        Timer2.Enabled = True

    End Sub

    ''' <summary>
    ''' A report-style form: only its cmdMostrar button goes to Otorgarpermisos_reportes, instead of
    ''' the eight record buttons the catalog forms pass.
    ''' </summary>
    Private Sub MonedasYCotizacionesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonedasYCotizacionesToolStripMenuItem.Click
        Dim NuevoForm As New RangoMonedaCotizacion

        ModuloCodigo = "Rango de Monedas y Cotizaciones"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(NuevoForm)

        If Not (sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", NuevoForm.cmdMostrar, EmpCodigo)) Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If
    End Sub
    ''' <summary>
    ''' Panel2 ends up hidden on every tick, whether or not any child is open.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Me.MdiChildren.Length = 0 Then
            Panel2.Visible = False
        Else
            Panel2.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Same order as the Empresa handler, applied to the Producto catalog.
    ''' </summary>
    Private Sub ProductoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProductoToolStripMenuItem.Click
        Dim NuevoForm As New Producto

        ModuloCodigo = "Producto"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(NuevoForm)

        If Not (sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", NuevoForm.cmdAnterior, NuevoForm.cmdPrimero, NuevoForm.cmdSiguiente, NuevoForm.cmdUltimo, NuevoForm.cmdEliminar, NuevoForm.cmdBuscar, NuevoForm.cmdNuevo, NuevoForm.cmdModificar, EmpCodigo)) Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If
    End Sub

    ''' <summary>
    ''' The module text "País" keeps its accent; the access and permission calls receive it exactly
    ''' as written.
    ''' </summary>
    Private Sub PaísToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PaísToolStripMenuItem.Click
        Dim NuevoForm As New Pais

        ModuloCodigo = "País"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(NuevoForm)

        If Not (sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", NuevoForm.cmdAnterior, NuevoForm.cmdPrimero, NuevoForm.cmdSiguiente, NuevoForm.cmdUltimo, NuevoForm.cmdEliminar, NuevoForm.cmdBuscar, NuevoForm.cmdNuevo, NuevoForm.cmdModificar, EmpCodigo)) Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If
    End Sub

    ''' <summary>
    ''' Same order as the Empresa handler, applied to the Departamento catalog.
    ''' </summary>
    Private Sub DepartamentoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DepartamentoToolStripMenuItem.Click
        Dim NuevoForm As New Departamento

        ModuloCodigo = "Departamento"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(NuevoForm)

        If Not (sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", NuevoForm.cmdAnterior, NuevoForm.cmdPrimero, NuevoForm.cmdSiguiente, NuevoForm.cmdUltimo, NuevoForm.cmdEliminar, NuevoForm.cmdBuscar, NuevoForm.cmdNuevo, NuevoForm.cmdModificar, EmpCodigo)) Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If
    End Sub

    ''' <summary>
    ''' Same order as the Empresa handler, applied to the Cliente catalog.
    ''' </summary>
    Private Sub ClienteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClienteToolStripMenuItem.Click
        Dim NuevoForm As New Cliente

        ModuloCodigo = "Cliente"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(NuevoForm)

        If Not (sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", NuevoForm.cmdAnterior, NuevoForm.cmdPrimero, NuevoForm.cmdSiguiente, NuevoForm.cmdUltimo, NuevoForm.cmdEliminar, NuevoForm.cmdBuscar, NuevoForm.cmdNuevo, NuevoForm.cmdModificar, EmpCodigo)) Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If
    End Sub

    ''' <summary>
    ''' Same order as the Empresa handler, applied to the Ciudad catalog.
    ''' </summary>
    Private Sub CiudadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CiudadToolStripMenuItem.Click
        Dim NuevoForm As New Ciudad

        ModuloCodigo = "Ciudad"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(NuevoForm)

        If Not (sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", NuevoForm.cmdAnterior, NuevoForm.cmdPrimero, NuevoForm.cmdSiguiente, NuevoForm.cmdUltimo, NuevoForm.cmdEliminar, NuevoForm.cmdBuscar, NuevoForm.cmdNuevo, NuevoForm.cmdModificar, EmpCodigo)) Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If
    End Sub

    ''' <summary>
    ''' Same order as the Empresa handler, applied to the Sucursal catalog; the branch shown in the
    ''' status labels comes from the session, not from this form.
    ''' </summary>
    Private Sub SucursalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SucursalToolStripMenuItem.Click
        Dim NuevoForm As New Sucursal

        ModuloCodigo = "Sucursal"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(NuevoForm)

        If Not (sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", NuevoForm.cmdAnterior, NuevoForm.cmdPrimero, NuevoForm.cmdSiguiente, NuevoForm.cmdUltimo, NuevoForm.cmdEliminar, NuevoForm.cmdBuscar, NuevoForm.cmdNuevo, NuevoForm.cmdModificar, EmpCodigo)) Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If
    End Sub

    ''' <summary>
    ''' Same order as the Empresa handler, applied to the Zona catalog.
    ''' </summary>
    Private Sub ZonaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZonaToolStripMenuItem.Click
        Dim NuevoForm As New Zona

        ModuloCodigo = "Zona"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(NuevoForm)

        If Not (sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", NuevoForm.cmdAnterior, NuevoForm.cmdPrimero, NuevoForm.cmdSiguiente, NuevoForm.cmdUltimo, NuevoForm.cmdEliminar, NuevoForm.cmdBuscar, NuevoForm.cmdNuevo, NuevoForm.cmdModificar, EmpCodigo)) Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If
    End Sub

    ''' <summary>
    ''' The module text here has several words, "Tipo de Comprobante", and both calls receive it
    ''' exactly as written.
    ''' </summary>
    Private Sub TipoDeComprobanteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TipoDeComprobanteToolStripMenuItem.Click
        Dim NuevoForm As New TipoComprobante

        ModuloCodigo = "Tipo de Comprobante"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(NuevoForm)

        If Not (sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", NuevoForm.cmdAnterior, NuevoForm.cmdPrimero, NuevoForm.cmdSiguiente, NuevoForm.cmdUltimo, NuevoForm.cmdEliminar, NuevoForm.cmdBuscar, NuevoForm.cmdNuevo, NuevoForm.cmdModificar, EmpCodigo)) Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If
    End Sub

    ''' <summary>
    ''' The module text "Técnico - Recepción" includes accents and a spaced hyphen; the access check
    ''' and the permission call both receive this exact string.
    ''' </summary>
    Private Sub TécnicoRecepciónToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TécnicoRecepciónToolStripMenuItem.Click
        Dim NuevoForm As New Tecnico

        ModuloCodigo = "Técnico - Recepción"
        If sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        AbreForm(NuevoForm)

        If Not (sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", NuevoForm.cmdAnterior, NuevoForm.cmdPrimero, NuevoForm.cmdSiguiente, NuevoForm.cmdUltimo, NuevoForm.cmdEliminar, NuevoForm.cmdBuscar, NuevoForm.cmdNuevo, NuevoForm.cmdModificar, EmpCodigo)) Then
            MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
        End If
    End Sub


End Class

Imports Servicios

Public Class StartTests

    ' The start (Sub Main) runs the main window maximized, with every menu item it declares in its menu;
    ' an exception in an event, or outside one in the message loop, shows its message and the program goes on.
    <Fact>
    Public Sub StartRunsMainWindowMaximizedWithItsWholeMenu()
        Dim mdi As MDIServicios = Nothing, estado As FormWindowState, pintado As Boolean, enMenu As New List(Of ToolStripItem), arriba As String() = Nothing
        Dim enReposo As EventHandler = Nothing, enPantalla As String = Nothing
        Dim recorrer As Action(Of ToolStripItemCollection) =
            Sub(items)
                For Each item As ToolStripItem In items
                    enMenu.Add(item)
                    If TypeOf item Is ToolStripMenuItem Then recorrer(CType(item, ToolStripMenuItem).DropDownItems)
                Next
            End Sub
        ' Shown is the first moment the window is on screen (without a window manager, X reports the
        ' maximized window as normal once it is mapped).
        mdi = Global.Servicios.My.MyProject.Forms.MDIServicios
        AddHandler mdi.Shown, Sub(s, e)
                                  estado = mdi.WindowState
                                  recorrer(mdi.msMenuPrincipal.Items)
                                  arriba = mdi.msMenuPrincipal.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray()
                                  ' The first paint after Shown fails, then the first idle moment, outside any event's
                                  ' dispatch; the same window still closes.
                                  AddHandler mdi.Paint, Sub()
                                                            If pintado Then Return
                                                            pintado = True
                                                            AddHandler Application.Idle, enReposo
                                                            Throw New InvalidOperationException("Falla en una pantalla")
                                                        End Sub
                                  mdi.Invalidate()
                              End Sub
        enReposo = Sub()
                       RemoveHandler Application.Idle, enReposo
                       enPantalla = mdi.WinPopup1.WinPopupMensaje
                       mdi.BeginInvoke(Sub() mdi.Close())
                       Throw New InvalidOperationException("Falla fuera de un evento")
                   End Sub
        Principal.Main()
        Assert.Equal("Falla en una pantalla", enPantalla)
        Assert.Equal("Falla fuera de un evento", mdi.WinPopup1.WinPopupMensaje)
        Assert.True(mdi.IsDisposed)

        Assert.Equal(FormWindowState.Maximized, estado)
        Assert.True(mdi.IsMdiContainer)
        Dim declarados = GetType(MDIServicios).GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Where(Function(f) f.FieldType Is GetType(ToolStripMenuItem)).Select(Function(f) f.GetValue(mdi)).ToList()
        Assert.Equal(76, declarados.Count)
        Assert.All(declarados, Sub(item) Assert.Contains(item, enMenu))
        Assert.Equal({"&Servicios", "&Archivos", "&Movimientos", "&Procesos", "&Informes", "&Ventana", "Ayuda"}, arriba)
    End Sub

    ' The session comes from ElriVo.xml and its descriptions from the seed's company, branch and user.
    <Fact>
    Public Sub StartSetsTheSessionFromSettingsAndDatabase()
        Principal.IniciarSesion()
        Assert.Equal({1L, 1L, 1L}, {EmpCodigo, SucCodigo, UsuCodigo})
        Assert.Equal("1", IpMaquina)
        Assert.Equal(5, NumSistemas)
        Assert.Equal("EMPRESA", EmpDescripcion)
        Assert.Equal("CASA CENTRAL", SucDescripcion)
        Assert.Equal("ADMINISTRADOR", UsuDescripcion)
        Assert.Equal(1, UsuNivel)
    End Sub
End Class

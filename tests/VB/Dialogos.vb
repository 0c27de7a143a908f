Imports System.Reflection

''' <summary>
''' Works a screen from a test as its user does: raises a control's own events (Validated, KeyPress,
''' Click, MouseUp) and answers the modal windows that a step opens (frmMensaje, MsgBox, the search
''' list), reading the notices that Mensaje leaves in the main window's panel.
''' </summary>
Public Module Dialogos

    ''' <summary>
    ''' Runs paso and answers the modal windows it opens, in order, one with each respuesta: a
    ''' DialogResult closes the window with it, an Action(Of Form) works it. A window beyond the
    ''' answers given is closed with Cancel. Returns the text of each window (frmMensaje's question,
    ''' a MsgBox's message), so an unexpected one shows in the test's failure.
    ''' </summary>
    Public Function Responder(ByVal paso As Action, ByVal ParamArray respuestas() As Object) As List(Of String)
        Dim textos As New List(Of String), ultima As Form = Nothing
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim dialogo As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                               If dialogo Is Nothing OrElse dialogo Is ultima Then Return
                               ultima = dialogo
                               textos.Add(TextoDe(dialogo))
                               Dim respuesta As Object = If(textos.Count <= respuestas.Length, respuestas(textos.Count - 1), DialogResult.Cancel)
                               If TypeOf respuesta Is Action(Of Form) Then
                                   CType(respuesta, Action(Of Form))(dialogo)
                               Else
                                   dialogo.DialogResult = CType(respuesta, DialogResult)
                               End If
                           End Sub
        t.Start()
        Try
            paso()
        Finally
            t.Dispose()
        End Try
        Return textos
    End Function

    ''' <summary>The question of a frmMensaje, or the message of a MsgBox (its window's only text).</summary>
    Private Function TextoDe(ByVal dialogo As Form) As String
        If TypeOf dialogo Is Servicios.frmMensaje Then Return CType(dialogo, Servicios.frmMensaje).lblMensaje.Text
        Dim campo As FieldInfo = dialogo.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return If(campo Is Nothing, dialogo.Text, CStr(campo.GetValue(dialogo)))
    End Function

    ''' <summary>Raises the control's event (e.g. "Validated", "KeyPress") through its On... method.</summary>
    Public Sub Disparar(ByVal control As Control, ByVal evento As String, Optional ByVal e As EventArgs = Nothing)
        control.GetType.GetMethod("On" & evento, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>Types texto into the box and leaves it (its Validated runs).</summary>
    Public Sub Escribir(ByVal control As Control, ByVal texto As String)
        control.Text = texto
        Disparar(control, "Validated")
    End Sub

    ''' <summary>Presses Enter in the control.</summary>
    Public Sub Intro(ByVal control As Control)
        Disparar(control, "KeyPress", New KeyPressEventArgs(ChrW(13)))
    End Sub

    ''' <summary>Clicks the cell (fila, columna) of a grid (its MouseUp runs at the cell's centre).</summary>
    Public Sub ClicCelda(ByVal grilla As DataGrid, ByVal fila As Integer, ByVal columna As Integer)
        Dim celda As Rectangle = grilla.GetCellBounds(fila, columna)
        Disparar(grilla, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, celda.X + celda.Width \ 2, celda.Y + celda.Height \ 2, 0))
    End Sub

    ''' <summary>Shows the screen (its Load runs) and lets it paint.</summary>
    Public Function Abrir(Of T As Form)(ByVal pantalla As T) As T
        pantalla.Show()
        Application.DoEvents()
        Return pantalla
    End Function

    ''' <summary>Runs sql with the values as @P0, @P1, ... on the database of ElriVo.xml; the rows it reads.</summary>
    Public Function Consultar(ByVal sql As String, ByVal ParamArray valores() As Object) As DataTable
        Return Servicios.LeerTabla(sql, valores)
    End Function

    ''' <summary>The last notice that Mensaje showed.</summary>
    Public Function Aviso() As String
        Return Global.Servicios.My.MyProject.Forms.MDIServicios.WinPopup1.WinPopupMensaje
    End Function
End Module

Imports System.Globalization

''' <summary>
''' Text box for a date typed as dd/mm/yyyy. On leaving the box the typed date is checked and
''' written back as dd/mm/yyyy (1/2/24, 01-02-2024 and 01022024 all become 01/02/2024). FechaCadena
''' gives that text ("" when the box is empty or the date is not valid) and Mensaje the message the
''' form shows: "0" when there is nothing to say.
''' </summary>
Public Class Fecha
    Inherits TextBox

    Private Shared ReadOnly Formatos() As String = {"d/M/yyyy", "d/M/yy", "d-M-yyyy", "d-M-yy", "d.M.yyyy", "d.M.yy", "ddMMyyyy", "ddMMyy"}
    Private Shared ReadOnly Minima As New Date(1753, 1, 1)
    Private mFechaDate As New Date(1900, 1, 1)
    Private mMensaje As String = "0"

    ''' <summary>
    ''' The date in the box as dd/mm/yyyy, or "" when it holds no valid date.
    ''' </summary>
    Public ReadOnly Property FechaCadena() As String
        Get
            Dim d As Date
            If Leer(Text, d) Then Return d.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' The date in the box; while it holds none, the last date given to this property.
    ''' </summary>
    Public Property FechaDate() As Date
        Get
            Dim d As Date
            If Leer(Text, d) Then Return d
            Return mFechaDate
        End Get
        Set(ByVal value As Date)
            mFechaDate = value
            Text = value.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
        End Set
    End Property

    ''' <summary>
    ''' "0" while the box is empty or holds a valid date, else why the typed date is refused.
    ''' </summary>
    Public ReadOnly Property Mensaje() As String
        Get
            If Text.Trim = "" OrElse FechaCadena <> "" Then Return "0"
            Return mMensaje
        End Get
    End Property

    Private Function Leer(ByVal texto As String, ByRef d As Date) As Boolean
        texto = texto.Trim
        If texto = "" Then Return False
        If Not Date.TryParseExact(texto, Formatos, CultureInfo.InvariantCulture, DateTimeStyles.None, d) AndAlso
           Not Date.TryParse(texto, CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then
            mMensaje = "La fecha " & texto & " no es válida: ingrese día, mes y año (dd/mm/aaaa)"
            Return False
        End If
        d = d.Date
        If d < Minima Then
            mMensaje = "La fecha debe estar entre el 01/01/1753 y el 31/12/9999"
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only digits and date separators enter the box; the event still reaches the form's handlers.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse "/-.".IndexOf(e.KeyChar) >= 0) Then e.Handled = True
        MyBase.OnKeyPress(e)
    End Sub

    ''' <summary>
    ''' Writes a valid date back as dd/mm/yyyy before the form's Validated handlers read Mensaje.
    ''' </summary>
    Protected Overrides Sub OnValidated(ByVal e As EventArgs)
        Dim cadena As String = FechaCadena
        If cadena <> "" AndAlso cadena <> Text Then Text = cadena
        MyBase.OnValidated(e)
    End Sub
End Class

Imports System.ComponentModel
Imports System.Globalization

''' <summary>
''' Text box for amounts and quantities. It shows the value with thousands separators and
''' TxtMonedaDecimales decimals in the culture of the program (1.234,50) and gives the same value
''' as SQL text in TxtMonedaBase (1234.50).
''' </summary>
Public Class TxtMoneda
    Inherits TextBox

    Private mDecimales As Integer

    Public Sub New()
        TextAlign = HorizontalAlignment.Right
    End Sub

    Public Sub New(ByVal container As IContainer)
        Me.New()
        If container IsNot Nothing Then container.Add(Me)
    End Sub

    ''' <summary>
    ''' Number of decimals shown; changing it shows the current value again.
    ''' </summary>
    Public Property TxtMonedaDecimales() As Integer
        Get
            Return mDecimales
        End Get
        Set(ByVal value As Integer)
            mDecimales = value
            If Text.Trim <> "" AndAlso Valor(Text) IsNot Nothing Then TextoSQL(Text)
        End Set
    End Property

    ''' <summary>
    ''' The value as SQL text: no thousands separator, a point before the decimals, "0" when the
    ''' box holds no number.
    ''' </summary>
    Public Property TxtMonedaBase() As String
        Get
            Dim v As Object = Valor(Text)
            If v Is Nothing Then Return "0"
            Return CDec(v).ToString(CultureInfo.InvariantCulture)
        End Get
        Set(ByVal value As String)
            Dim d As Decimal
            If Decimal.TryParse(value, NumberStyles.Number, CultureInfo.InvariantCulture, d) Then TextoSQL(d)
        End Set
    End Property

    ''' <summary>
    ''' Shows a value (a number, or text in the program's culture) rounded to TxtMonedaDecimales.
    ''' </summary>
    Public Sub TextoSQL(ByVal valor As Object)
        Dim v As Object = If(TypeOf valor Is String, Me.Valor(CStr(valor)), valor)
        If v Is Nothing OrElse IsDBNull(v) Then Text = "" : Exit Sub
        Text = Math.Round(CDec(v), mDecimales, MidpointRounding.AwayFromZero).ToString("N" & mDecimales, CultureInfo.CurrentCulture)
    End Sub

    Private Function Valor(ByVal texto As String) As Object
        Dim d As Decimal
        If Decimal.TryParse(texto.Trim, NumberStyles.Number, CultureInfo.CurrentCulture, d) Then Return d
        Return Nothing
    End Function

    ''' <summary>
    ''' Only digits, separators and the sign enter the box; the event still reaches the form's handlers.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        Dim nf As NumberFormatInfo = CultureInfo.CurrentCulture.NumberFormat
        If Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse
                (nf.NumberDecimalSeparator & nf.NumberGroupSeparator & nf.NegativeSign).Contains(e.KeyChar)) Then e.Handled = True
        MyBase.OnKeyPress(e)
    End Sub

    ''' <summary>
    ''' A typed number is shown formatted before the form's Validated handlers run.
    ''' </summary>
    Protected Overrides Sub OnValidated(ByVal e As EventArgs)
        If Valor(Text) IsNot Nothing Then TextoSQL(Text)
        MyBase.OnValidated(e)
    End Sub
End Class

Imports System.ComponentModel

''' <summary>
''' A TextBox for numbers. A key that would make the text no number is refused; empty text stays
''' only when Nullable, otherwise leaving the box puts back the last number it held.
''' </summary>
Public Class NumericTextBox
    Inherits TextBox

    Private _Nullable As Boolean = False
    Private _LastNumber As String = "0"

    <Description("可否为空"), DefaultValue(False)> _
    Public Property Nullable() As Boolean
        Get
            Return _Nullable
        End Get
        Set(ByVal Value As Boolean)
            _Nullable = Value
        End Set
    End Property

    Private Shared Function IsNumber(ByVal s As String) As Boolean
        Dim d As Double
        Return Double.TryParse(s, d)
    End Function

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If Not Char.IsControl(e.KeyChar) Then
            ' A "0" after the text lets a number be typed through "-" or "1." on its way.
            Dim t As String = Text.Remove(SelectionStart, SelectionLength).Insert(SelectionStart, e.KeyChar)
            If Not IsNumber(t & "0") Then e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        If IsNumber(Text) Then _LastNumber = Text
        MyBase.OnTextChanged(e)
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
        If Not IsNumber(Text) AndAlso Not (Text = "" AndAlso _Nullable) Then Text = _LastNumber
        MyBase.OnValidating(e)
    End Sub
End Class

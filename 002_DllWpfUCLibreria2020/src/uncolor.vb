' Holds one named colour with an English name, a Spanish name, a hex RGB string and three decimal
' channel values, and derives from them a hex ARGB string, an opaque WPF brush and a display
' label. The hex string and the decimal channels are set separately and nothing here links them.
' ColorBrocha is built only from the decimal channels, and ValorHexadecimalARgb only from the hex
' string.
Imports System.Windows.Media

Friend Class UnColor

    Public Sub New(ByVal paramNombreIngles As String,
                   ByVal paramNombreEspañol As String,
                   ByVal paramValorHexadecimal As String,
                   ByVal paramValorDecimalRojo As Integer,
                   ByVal paramValorDecimalVerde As Integer,
                   ByVal paramValorDecimalAzul As Integer)

        NombreIngles = paramNombreIngles
        NombreEspañol = paramNombreEspañol
        ValorHexadecimalRgb = paramValorHexadecimal
        ValorDecimalRojo = paramValorDecimalRojo
        ValorDecimalVerde = paramValorDecimalVerde
        ValorDecimalAzul = paramValorDecimalAzul

    End Sub

    Public Property NombreIngles As String

    Public Property NombreEspañol As String

    Public Property ValorHexadecimalRgb As String

    Public ReadOnly Property ValorHexadecimalARgb As String
        Get
            Dim ValorTotal As String = String.Empty
            If (Not String.IsNullOrWhiteSpace(ValorHexadecimalRgb)) Then
                'quitamos el carácter inicial
                ValorTotal = ValorHexadecimalRgb
                ' Drops the first character, normally the '#', and prefixes "#FF" for full
                ' opacity, so "#1A2B3C" becomes "#FF1A2B3C". Null, empty or whitespace input
                ' returns an empty string.
                ValorTotal = ValorTotal.Remove(0, 1)
                ValorTotal = String.Format("#FF{0}", ValorTotal)
            End If
            Return ValorTotal
        End Get
    End Property

    Public ReadOnly Property ColorBrocha As Brush
        Get
            Dim colorBrush As New SolidColorBrush()
            ' Alpha is fixed at 255. CByte throws OverflowException for any channel outside 0–255.
            ' A new brush is created on every read.
            colorBrush.Color = Color.FromArgb(255,
                                              CByte(Me.ValorDecimalRojo),
                                              CByte(Me.ValorDecimalVerde),
                                              CByte(Me.ValorDecimalAzul))
            Return colorBrush
        End Get
    End Property

    Public Property ValorDecimalRojo As Integer
    Public Property ValorDecimalVerde As Integer
    Public Property ValorDecimalAzul As Integer

    Public Overrides Function ToString() As String
        ' For example "[Red] Rojo ", with a trailing space after the Spanish name.
        Return String.Format("[{0}] {1} ", Me.NombreIngles, Me.NombreEspañol)
    End Function

End Class

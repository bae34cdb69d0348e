' Converts text to Integer and back using the current culture, both through shared helper methods
' and as a WPF IValueConverter. Blank or unparsable text becomes 0 instead of raising an error, so
' a failed parse cannot be told apart from "0". The binding methods return
' DependencyProperty.UnsetValue only when casting the incoming value throws.
Imports System.Globalization 'para poder usar el System.Globalization.CultureInfo

'https://docs.microsoft.com/en-us/previous-versions/windows/internet-explorer/ie-developer/samples/ms754127(v=msdn.10)
Imports System.Windows
Imports System.Windows.Data
Namespace Util.Conversiones

<ValueConversion(GetType(String), GetType(Integer))>
Friend Class StringToIntegerConverter
    Implements System.Windows.Data.IValueConverter 'devolverá un valor target como un objeto

    Public Overloads Shared Function Convert(pTexto As String) As Integer
        Return ConvertirTextoToNumeroInteger(pTexto)
    End Function
    Public Overloads Shared Function ConvertBack(unNumeroInteger As Integer) As String
        Return ConvertirNumeroToTexto(unNumeroInteger)
    End Function

    Private Shared Function ConvertirTextoToNumeroInteger(pTexto As String) As Integer

        If String.IsNullOrWhiteSpace(pTexto) Then
            ' Returning Nothing from an Integer function yields 0, so "" and "   " both convert to
            ' 0.
            Return Nothing
        End If
        Dim ValorDevuelto As Integer
        Try
            ' ToInt32 with a format provider parses whole numbers only; "3.5" or "3000000000"
            ' throws and is caught below, giving 0.
            ValorDevuelto = System.Convert.ToInt32(pTexto, System.Globalization.CultureInfo.CurrentCulture)
        Catch ex As Exception
            ValorDevuelto = Nothing
        End Try
        Return ValorDevuelto
    End Function

    ''' <summary>
    ''' The sign is kept: -42 becomes "-42", so a round trip of a negative value comes back
    ''' negative.
    ''' </summary>
    Private Shared Function ConvertirNumeroToTexto(unNumeroInteger As Integer) As String
        ' Zero returns the literal "0" without calling the culture-aware formatter.
        If unNumeroInteger = 0 Then
            Return "0"
        End If
        If unNumeroInteger < 0 Then
            Return System.Convert.ToString(unNumeroInteger, System.Globalization.CultureInfo.CurrentCulture)
        End If
        Dim ValorDevuelto As String
        Try
            ValorDevuelto = System.Convert.ToString(unNumeroInteger, System.Globalization.CultureInfo.CurrentCulture)
        Catch ex As Exception
            ValorDevuelto = "0"
        End Try
        Return ValorDevuelto
    End Function

#Region "las 2 interfaces que hay que implementart el bindieado"

    Public Overloads Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        Try

            ' The value is cast with CStr and parsed; since parse failures already become 0, most
            ' bad text ends as 0 rather than UnsetValue.
            Return StringToIntegerConverter.Convert(CStr(value))
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function

    Public Overloads Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack

        Try
            ' CInt converts the target value; a value it cannot turn into an Integer throws and
            ' becomes UnsetValue.
            Return StringToIntegerConverter.ConvertBack(CInt(value))
        Catch ex As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function

#End Region
End Class
End Namespace

' Converts between Decimal values and uppercase hexadecimal strings, both as plain method calls
' and as a WPF IValueConverter for data bindings. Decimal to hex rounds to a whole number, formats
' with Hex and pads one-character results to two. Hex to Decimal first checks every character with
' the base class, then adds up each digit's value times a power of 16. The binding entry points
' catch any exception and return DependencyProperty.UnsetValue instead of throwing into the
' binding.
Imports System.Windows
Imports System.Windows.Data
Namespace Util.Conversiones

<ValueConversion(GetType(Decimal), GetType(String))>
Public Class DecimalToHexadecimalConverter
    Inherits HexadecimalBaseConverter

    Implements System.Windows.Data.IValueConverter 'devolverá un valor target como un objeto

    Public Overloads Function Convert(ByVal paramNumeroEnBaseDecimal As Decimal) As String
        Return ConvertirNumeroDecimalToCadenaHexadecimal(paramNumeroEnBaseDecimal)
    End Function
    Public Overloads Function ConvertBack(ByVal paramNumeroEnBaseHexadecimal As String) As Decimal
        Return ConvertirCadenaHexadecimalToNumeroDecimal(paramNumeroEnBaseHexadecimal)
    End Function


    Friend Function ConvertirNumeroDecimalToCadenaHexadecimal(ByVal paramNumeroEnBaseDecimal As Decimal) As String

        ' Math.Round with zero decimals rounds halves to the even neighbour by default, so 2.5
        ' becomes 2 and 3.5 becomes 4 before formatting.
        paramNumeroEnBaseDecimal = Math.Round(paramNumeroEnBaseDecimal, 0)
        Dim CadenaHexadecimal As String
        CadenaHexadecimal = UCase(Hex(paramNumeroEnBaseDecimal))
        ' Only a single character is padded: 10 gives "A" then "0A", 255 stays "FF", and 256 stays
        ' the odd-length "100".
        If CadenaHexadecimal.Length = 1 Then
            CadenaHexadecimal = "0" & CadenaHexadecimal
        End If
        Return CadenaHexadecimal
    End Function
    Friend Function ConvertirCadenaHexadecimalToNumeroDecimal(ByVal paramNumeroEnBaseHexadecimal As String) As Decimal

        ' Blank or null input returns 0 before ToUpper runs, so a null string never reaches the
        ' validation or the loop.
        If String.IsNullOrWhiteSpace(paramNumeroEnBaseHexadecimal) Then
            Return 0
        End If
        paramNumeroEnBaseHexadecimal = paramNumeroEnBaseHexadecimal.ToUpper

        ' Validation happens before any arithmetic, so a string such as "1G" is rejected as a
        ' whole.
        If Not EsUnNumeroHexadecimal(paramNumeroEnBaseHexadecimal) Then
            Throw New ArgumentOutOfRangeException("NumeroEnBaseHexadecimal", paramNumeroEnBaseHexadecimal, " El numero hexadecimal contiene caracteres extraños")
        End If


        Dim Acumulador As Decimal
        Dim Longitud As Integer
        Acumulador = 0
        Longitud = paramNumeroEnBaseHexadecimal.Length
        If Longitud = 0 Then
            Return Acumulador
        End If
        Dim ValorNumericoDecimalDelDigitoHexadecimal As Integer
        Try

            Dim Potencia As Integer
            Dim PosicionDigito As Integer
            Dim CaracterHexadecimal As Char
            ' Worked example for "1F": Potencia starts at 1, so '1' adds 1*16 = 16, then Potencia
            ' becomes 0 and 'F' adds 15*1, giving 31.
            Potencia = Longitud - 1        'para X dígitos hexa la primera potencia es 16^(X-1)
            For PosicionDigito = 0 To Longitud - 1
                CaracterHexadecimal = paramNumeroEnBaseHexadecimal(PosicionDigito)
                ValorNumericoDecimalDelDigitoHexadecimal = CaracterHexadecimal_ValorNumericoDecimal(CaracterHexadecimal)
                ' 16 ^ Potencia is computed as a Double, so each term passes through Double before
                ' it is added to the Decimal accumulator.
                Acumulador += ValorNumericoDecimalDelDigitoHexadecimal * (16 ^ Potencia)
                Potencia -= 1
            Next
        Catch ex As Exception
            ' The original exception is wrapped in a plain Exception whose message is the inner
            ' exception's full ToString text.
            Throw New Exception(ex.ToString)
        End Try
        Return Math.Round(Acumulador, 0)

    End Function

    ''' <summary>
    ''' Binding direction source to target; a value CDec cannot convert yields UnsetValue, which
    ''' tells the binding no value was produced.
    ''' </summary>
    Public Overloads Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        Try

            Return ConvertirNumeroDecimalToCadenaHexadecimal(CDec(value))
        Catch ex As Exception

            Return DependencyProperty.UnsetValue

        End Try

    End Function

    ''' <summary>
    ''' Binding direction target to source; a string with non-hex characters throws inside the
    ''' helper and turns into UnsetValue here.
    ''' </summary>
    Public Overloads Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Try

            Return ConvertirCadenaHexadecimalToNumeroDecimal(CStr(value))
        Catch ex As Exception

            Return DependencyProperty.UnsetValue

        End Try

    End Function

    ''' <summary>
    ''' This flag belongs to the derived class; its IsDisposed reports this flag, while the base
    ''' class keeps its own separate flag.
    ''' </summary>
    Private campoDisposedValueClasesDerivadas As Boolean = False
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValueClasesDerivadas
        End Get
    End Property

    ''' <summary>
    ''' Sets the derived flag once, then calls the base Dispose(True) so the base flag is set too;
    ''' later calls do nothing.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)

        If Not campoDisposedValueClasesDerivadas Then
            'To detect redundant calls

            campoDisposedValueClasesDerivadas = True

            If paramQuienMeLLama Then
            End If

            MyBase.Dispose(True)
        End If

    End Sub
End Class
End Namespace

Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup

Namespace Util.Conversiones
''' <summary>
''' Converter between a byte array and hex text with two uppercase digits per byte.
''' </summary>
<ValueConversion(GetType(Byte()), GetType(String))>
Friend Class MatrizBytesToStringHexadecimalConverter
    Inherits MarkupExtension
    Implements IValueConverter
    Implements IDisposable


    Public Function Convert(
            matrizBytes As Byte()
                            ) As String

        Return Convert(matrizBytes, incluirUnEspacioEntreNumeros:=False)
    End Function

    ''' <summary>
    ''' {&amp;H0A, &amp;HFF} gives "0AFF". With the space option it gives "0A FF ", which leaves a
    ''' trailing space.
    ''' </summary>
    Public Function Convert(
            matrizBytes As Byte(),
            incluirUnEspacioEntreNumeros As Boolean
                            ) As String
        Using miniWriter As New StringWriter(CultureInfo.CurrentCulture)
            For Each numeroByte As Byte In matrizBytes
                miniWriter.Write(numeroByte.ToString("X2", CultureInfo.CurrentCulture))


                If incluirUnEspacioEntreNumeros Then
                    miniWriter.Write(" "c)
                End If
            Next
            miniWriter.Flush()
            Return miniWriter.ToString
        End Using
    End Function

    ''' <summary>
    ''' Inverse of Convert. Whitespace anywhere is ignored, so "0A FF " and "0AFF" both give
    ''' {&amp;H0A, &amp;HFF}. Only uppercase digits are accepted, so "0a" throws.
    ''' </summary>
    Public Function ConvertBack(
            cadenaConNumerosHexadecimales As String
                                ) As Byte()

        '*********************************************************************
        'NO SE para qué me puede servir en mi querido Escritorio de Windows,
        '   si en algún momento en un Web Forms o App para Dispositivos moviles...
        '*********************************************************************
        If String.IsNullOrWhiteSpace(cadenaConNumerosHexadecimales) Then
            ' Nothing, empty or blank input throws rather than returning an empty array.
            Throw New ArgumentException("Cadena vacía o nula")
        Else
            '======================================================================
            'OJO que ya no se puede reusar más el parámetro de entrada, 
            '   y ya no es necesario el miniWriter porque usamos un StringBuilder
            '======================================================================

            Dim auxBuilder As New StringBuilder(capacity:=cadenaConNumerosHexadecimales.Length)
            For Each auxChar As Char In cadenaConNumerosHexadecimales
                If Not Char.IsWhiteSpace(auxChar) Then
                    auxBuilder.Append(auxChar)
                End If
            Next

            '==========================================================================
            'Porque va a venir dado por parejas de digitos 
            '==========================================================================
            Dim cadenaNumerosHexadecimalesSinEspacios As String = auxBuilder.ToString

            ' After whitespace is removed, each byte needs exactly two digits, so "ABC" is
            ' rejected.
            If (cadenaNumerosHexadecimalesSinEspacios.Length Mod 2) <> 0 Then
                Throw New ArgumentException("Los números hexadecimales DEBEN estar por parejas de caracteres" &
                                            " y esta cadena no cumple este requisito")

            End If


            Dim auxPasoActual As Integer = 0
            ' The length is even here, so dividing by 2 is exact: 4 digits give a 2-element array.
            Dim matrizDestino(System.Convert.ToInt32((cadenaNumerosHexadecimalesSinEspacios.Length / 2)) - 1) As Byte
            Dim limiteInferior As Integer = matrizDestino.GetLowerBound(0)
            Dim limiteSuperior As Integer = matrizDestino.GetUpperBound(0)

            For i As Integer = limiteInferior To limiteSuperior

                Dim cadena2Digitos As String = cadenaNumerosHexadecimalesSinEspacios.Substring(auxPasoActual, 2)
                Dim numeroADevolver As Integer = AuxConversorDosCifrasHexadecimalDecimal(cadena2Digitos)
                ' Two hex digits never exceed 255, so ToByte cannot overflow.
                matrizDestino(i) = System.Convert.ToByte(numeroADevolver)
                auxPasoActual = auxPasoActual + 2

                ' auxBuilder holds the same characters as the stripped string, so this exits only
                ' after the last pair.
                If auxPasoActual >= auxBuilder.Length Then 'Por si las moscas
                    Exit For
                End If
            Next
            Return matrizDestino

        End If


    End Function

    ''' <summary>
    ''' Returns the value of two uppercase hex digits. The right digit (index 1) has weight 16^0 and
    ''' the left digit 16^1. "FF" gives 15 + 15 × 16 = 255, and "0A" gives 10.
    ''' </summary>
    Private Shared Function AuxConversorDosCifrasHexadecimalDecimal(cadenaHexa As String) As Integer

        '*********************************************************************
        'NO SE para qué me puede servir en mi querido Escritorio de Windows,
        '   si en algún momento en un Web Forms o App para Dispositivos moviles...
        '*********************************************************************

        Dim numeroAConvertir As Integer = 0
        Dim bandNumValido As Boolean
        For i As Integer = 1 To 0 Step -1
            Dim auxChar As Char = cadenaHexa.Chars(i)
            bandNumValido = False

            For k As Integer = 0 To "0123456789ABCDEF".Length - 1
                ' The index of the character in "0123456789ABCDEF" is its digit value.
                If auxChar = "0123456789ABCDEF".Chars(k) Then
                    numeroAConvertir = numeroAConvertir +
                                            System.Convert.ToInt32(k * Math.Pow(16, 1 - i))
                    bandNumValido = True
                    Exit For
                End If
            Next
            ' Reached for any character outside 0–9 and A–F, lowercase letters included.
            If Not bandNumValido Then
                Throw New ArgumentException(
                    "Se ha encontrado un carácter que no corresponde a un dígito Hexadecimal" & Environment.NewLine &
                    "Los dígitos hexadecimales  van desde el [0] a la [F]. ")
            End If
        Next
        Return numeroAConvertir
    End Function

    Public Function Convert(value As Object,
                            targetType As Type,
                            parameter As Object,
                            culture As CultureInfo) As Object Implements IValueConverter.Convert


        Try
            'Aviso explicito que el valor a convertir es de tipo "Array de Bytes"
            Dim objBytes As Byte() = CType(value, Byte())
            Return Convert(objBytes)
        Catch exc As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            Dim cadenaConNumerosHexadecimales As String = CType(value, String)
            Return ConvertBack(cadenaConNumerosHexadecimales)
        Catch exc As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function
    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Return Me ' Devuelve La propia instancia en el mismo punto del xaml

    End Function


#Region "IDisposable"


    Private _disposedValue As Boolean

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me._disposedValue Then
            If disposing Then
                ' Aqui se hace la liberación de recursos
            End If
        End If
        Me._disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Aqui no debe de haber código que toque algunas propiedades de la clase, ya que el garbage collector va a ser libre de invocar 
        ' a la limpieza lo primero o lo último 
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace

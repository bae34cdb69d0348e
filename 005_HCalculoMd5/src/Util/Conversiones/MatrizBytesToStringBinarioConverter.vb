' Turns a byte array into a string of binary digits for WPF data binding. It can be used as a
' converter resource or written inline as a markup extension. The typed Convert works in two
' passes: it first writes every byte as two uppercase hex digits, then replaces each hex digit
' with its four-bit pattern, so each byte yields exactly eight characters in its original order.
' The Object-typed IValueConverter methods cast the bound value, call the typed overloads and turn
' any exception into DependencyProperty.UnsetValue, so the binding falls back to the target's
' default value.
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup

Namespace Util.Conversiones
''' <summary>
''' The attribute tells WPF tooling that the converter goes from Byte() in the source to String in
''' the target; it does not check types at run time.
''' </summary>
<ValueConversion(GetType(Byte()), GetType(String))>
Friend Class MatrizBytesToStringBinarioConverter
    Inherits MarkupExtension
    Implements IValueConverter
    Implements IDisposable

    Public Function Convert(
            matrizBytes As Byte()
                            ) As String

        ' Delegates with no separators, so an array holding &HA5 gives "10100101".
        Return Convert(matrizBytes, incluirUnEspacioEntreNumeros:=False)
    End Function

    Public Function Convert(
            matrizBytes As Byte(),
            incluirUnEspacioEntreNumeros As Boolean
                            ) As String

        Dim cadenaNumerosHexadecimales As String

        ' First pass: "X2" pads each byte to two digits, so 5 becomes "05" and not "5", which
        ' keeps every byte at eight bits after the second pass. A Nothing array makes For Each
        ' throw.
        Using miniWriter As New StringWriter(CultureInfo.CurrentCulture)
            For Each numeroByte As Byte In matrizBytes
                miniWriter.Write(numeroByte.ToString("X2", CultureInfo.CurrentCulture))
            Next
            miniWriter.Flush()
            cadenaNumerosHexadecimales = miniWriter.ToString
        End Using

        Using auxMiniWriter As New StringWriter(CultureInfo.CurrentCulture)

            ' Second pass: each hex digit maps to its four-bit group, most significant bit first;
            ' for example "A5" gives "1010" and then "0101".
            For Each auxChar As Char In cadenaNumerosHexadecimales

                Dim cadenaNumerosBinarios As String

                '==========================================================
                'ES tan tonta que la prefiero hacer con sentencias case
                '==========================================================
                Select Case auxChar
                    Case "0"c
                        cadenaNumerosBinarios = "0000"
                    Case "1"c
                        cadenaNumerosBinarios = "0001"
                    Case "2"c
                        cadenaNumerosBinarios = "0010"
                    Case "3"c
                        cadenaNumerosBinarios = "0011"
                    Case "4"c
                        cadenaNumerosBinarios = "0100"
                    Case "5"c
                        cadenaNumerosBinarios = "0101"
                    Case "6"c
                        cadenaNumerosBinarios = "0110"
                    Case "7"c
                        cadenaNumerosBinarios = "0111"
                    Case "8"c
                        cadenaNumerosBinarios = "1000"
                    Case "9"c
                        cadenaNumerosBinarios = "1001"
                    Case "A"c
                        cadenaNumerosBinarios = "1010"
                    Case "B"c
                        cadenaNumerosBinarios = "1011"
                    Case "C"c
                        cadenaNumerosBinarios = "1100"
                    Case "D"c
                        cadenaNumerosBinarios = "1101"
                    Case "E"c
                        cadenaNumerosBinarios = "1110"
                    Case "F"c
                        cadenaNumerosBinarios = "1111"
                    ' X2 only emits 0-9 and uppercase A-F, so this branch guards against a change
                    ' in the first pass rather than against caller input.
                    Case Else
                        Throw New ArgumentOutOfRangeException(
                                                paramName:=NameOf(auxChar),
                                                actualValue:=auxChar,
                                                message:="Se espera un numero hexadecimal entre 0 y F, ")
                End Select


                auxMiniWriter.Write(cadenaNumerosBinarios)

                ' The space goes after every four-bit group, not after every byte, and also after
                ' the last one: &HA5 with the flag gives "1010 0101 ".
                If incluirUnEspacioEntreNumeros Then
                    auxMiniWriter.Write(" "c)
                End If
            Next

            auxMiniWriter.Flush()
            Return auxMiniWriter.ToString

        End Using
    End Function

    Public Function ConvertBack(
            cadenaConNumerosHexadecimales As String
                                ) As Byte()


        '*********************************************************************
        'NO SE para qué me puede servir en mi querido Escritorio de Windows,
        '   si en algún momento en un Web Forms o App para Dispositivos moviles...
        '*********************************************************************
        Throw New NotImplementedException("Not he necesitado implementarla")
    End Function

    Public Function Convert(
                            value As Object,
                            targetType As Type,
                            parameter As Object,
                            culture As CultureInfo
                            ) As Object Implements IValueConverter.Convert
        ' The cast and the conversion share one Try, so a value that is not a Byte() and a Nothing
        ' array both end in UnsetValue instead of an exception reaching the binding engine.
        Try
            'Aviso explicito que el valor a convertir es de tipo "Array de Bytes"
            Dim objBytes As Byte() = CType(value, Byte())
            Return Convert(objBytes)
        Catch exc As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function

    Public Function ConvertBack(
            value As Object,
            targetType As Type,
            parameter As Object,
            culture As CultureInfo
                                ) As Object Implements IValueConverter.ConvertBack
        ' Whatever the cast or the typed ConvertBack throws is caught here and reported to the
        ' binding as UnsetValue, leaving the source untouched.
        Try
            Dim cadenaConNumerosHexadecimales As String = CType(value, String)
            Return ConvertBack(cadenaConNumerosHexadecimales)
        Catch exc As Exception
            Return DependencyProperty.UnsetValue
        End Try
    End Function
    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object

        ' Returning the instance itself lets XAML use the converter inline as a markup extension,
        ' with no resource declaration.
        Return Me ' Devuelve La propia instancia en el mismo punto del xaml

    End Function

#Region "IDisposable"


    Private _disposedValue As Boolean


    ''' <summary>
    ''' The class holds no fields to release, so the flag only records that Dispose has run; a
    ''' second call does nothing new.
    ''' </summary>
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

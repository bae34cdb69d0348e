' Rewrites a phrase so that every word starts with an upper-case letter and the rest is lower
' case, for WPF bindings or direct calls. The shared PonerEnMayusculasCadaPalabra does the work,
' and the Convert overloads delegate to it after checking their arguments. Test compares one fixed
' sentence with its expected result. Neither ConvertBack form performs a conversion.
#Region "Option"

Option Explicit On
Option Strict On
Option Infer On

#End Region

#Region "Imports"

Imports System.Globalization
Imports System.IO
Imports System.Reflection

Imports System.Text

Imports System.Windows.Data

Imports System.Windows.Markup
Imports System.Windows

#End Region

Namespace Util.Conversiones

''' <summary>
''' Convierte una frase a otra cuya la primera letra de cada palabra es mayuscula.
''' </summary>
<ValueConversion(GetType(String), GetType(String))>
Public Class TextoToTextoPonerEnMayusculasCadaPalabraConverter
    Inherits MarkupExtension
    Implements IValueConverter, IDisposable

#Region "Implementaciçon IDisposable "

    Private disposedValue As Boolean ' Para detectar llamadas redundantes

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Este código se agrega para implementar correctamente el patrón descartable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose(disposing As Boolean).
        Dispose(True)
    End Sub

#End Region


#Region " CTOR  y metodos Compartidos "


    ''' <summary>
    ''' Convierte textos  
    ''' Pone Las primeras letras Mayusculas en cada palabra
    ''' quita simbolos
    ''' </summary>
    Shared Function PonerEnMayusculasCadaPalabra(paramFraseDeEntrada As String) As String

        ' Null, empty or whitespace-only input returns an empty string.
        If String.IsNullOrWhiteSpace(paramFraseDeEntrada) Then
            Return String.Empty
        End If

        Try
            Dim longitudOriginal As Integer
            Dim resultado As New StringBuilder
            ' Algunos tratamientos de seguridad que hay que hacer
            ' Pasamos a minusculas 
            paramFraseDeEntrada = paramFraseDeEntrada.ToLower
            longitudOriginal = paramFraseDeEntrada.Length
            ' Algunas variables de trabajo ( inicializar )
            ' Van a actuar como Flags de control
            Dim contador As Integer = 0
            ' The whole phrase was lowered first, so only the characters upper-cased below come
            ' out in capitals: "DOS" becomes "Dos". The text is not trimmed, so a leading space is
            ' kept.
            Dim pasarAMayusc As Boolean = False
            Dim puedoAnhadir As Boolean = False

            ' Letters and digits are kept, and separators are copied and start a new word.
            ' Punctuation is copied, starts a new word and asks for one space before the next
            ' letter or digit. Symbols and control characters match none of the tests and vanish
            ' without starting a word, so "a+b" gives "Ab" and a line break joins two lines into
            ' one word.
            For Each char1 As Char In paramFraseDeEntrada
                contador += 1
                ' Estamos en la primera letra de nuestra cadena.
                If contador = 1 Then
                    pasarAMayusc = True
                End If
                ' Signo de puntuación [..,;:?]
                If Char.IsPunctuation(char1) Then
                    ' Example: "mancha,de" gives "Mancha, De", because the comma is copied and the
                    ' pending space is written before "D".
                    pasarAMayusc = True
                    puedoAnhadir = True
                    resultado.Append(char1)
                End If
                ' Espacio como " "
                If Char.IsSeparator(char1) Then
                    ' A separator cancels the pending space, so punctuation already followed by a
                    ' blank gets no second one: "nombre: no" becomes "Nombre: No".
                    pasarAMayusc = True
                    puedoAnhadir = False
                    resultado.Append(char1)
                End If
                ' Es un caracter valido como para incorporarlos
                If Char.IsLetterOrDigit(char1) Then
                    ' The pending space is written only before a letter or digit, so a final full
                    ' stop gets none. Hyphens and apostrophes are punctuation too, so "un-lugar"
                    ' becomes "Un- Lugar".
                    If puedoAnhadir Then
                        resultado.Append(Chr(32))
                        puedoAnhadir = False
                    End If
                    If pasarAMayusc Then
                        ' A digit at a word start uses up the upper-case turn, so "1en" stays
                        ' "1en".
                        resultado.Append(Char.ToUpper(char1))
                        pasarAMayusc = False
                    Else
                        resultado.Append(char1)
                    End If
                End If
            Next
            Return resultado.ToString

        Catch ex As Exception
            ' The rethrown exception carries only this text: local time, the module, type and
            ' method names, the lowered input and the system message.
            Dim strMens As String
            Using sw As New StringWriter
                sw.WriteLine("----")
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
                sw.WriteLine("ERROR {0} > {1} > {2}",
                             System.Reflection.MethodBase.GetCurrentMethod().Module.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                             System.Reflection.MethodBase.GetCurrentMethod().Name)
                sw.WriteLine("Error no previsto.")
                sw.WriteLine("Texto Tratado ")
                sw.WriteLine("[{0}]", paramFraseDeEntrada)
                sw.WriteLine("Mensaje de error del sistema:")
                sw.WriteLine("[{0}]", ex.Message)
                sw.WriteLine("/ Eof")
                sw.Flush()
                strMens = sw.ToString
            End Using
            Throw New Exception(strMens)
        End Try

    End Function

    ''' <summary>
    ''' Runs one fixed sentence through the conversion and returns a report with "Ok" or a
    ''' "Problema" block showing the original, expected and computed text. A mismatch is reported in
    ''' the text, not thrown.
    ''' </summary>
    Public Shared Function Test() As String

        Using sw As New StringWriter

            Dim descripcionTest As String
            Dim textoEntradaTest As String
            Dim textoEsperadoTest As String
            Dim textoCalculadoTest As String

            '1 ------------------------------------------------------------------------------
            descripcionTest = "Test 001  "
            textoEntradaTest = " en un lugar de la mancha,de cuyo nombre: no quiero.Acordarme."
            textoEsperadoTest = " En Un Lugar De La Mancha, De Cuyo Nombre: No Quiero. Acordarme."
            textoCalculadoTest = PonerEnMayusculasCadaPalabra(textoEntradaTest)
            sw.Write(descripcionTest)
            If Not String.Equals(textoEsperadoTest, textoCalculadoTest) Then
                sw.WriteLine("Problema")
                sw.WriteLine("texto Original  [{0}]", textoEntradaTest)
                sw.WriteLine("texto Esperado  [{0}]", textoEsperadoTest)
                sw.WriteLine("texto Calculado [{0}]", textoCalculadoTest)
                sw.WriteLine("/Eof")
            Else
                sw.WriteLine("      Ok  ")
            End If
            ' Fin 
            sw.Flush()
            Return sw.ToString

        End Using

    End Function

#End Region

#Region "Miembros de IValueConverter"

    Function Convert(paramTextoOriginal As String) As String
        Return PonerEnMayusculasCadaPalabra(paramTextoOriginal)
    End Function

    Function ConvertBack(paramTextoTipoTitulo As String) As String
        Throw New NotImplementedException("No implementada")
    End Function

    ''' <summary>
    ''' Null gives an empty string, and a target type other than String throws ArgumentException to
    ''' the caller. Failures during conversion become DependencyProperty.UnsetValue, so the binding
    ''' falls back to its fallback value.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

        If value Is Nothing Then
            Return String.Empty
        End If
        If targetType IsNot GetType(String) Then
            Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.string] ", "targetType")
        End If

        Dim resultado As Object

        Try

            resultado = Convert(System.Convert.ToString(value))

        Catch ex As Exception
            resultado = DependencyProperty.UnsetValue

        End Try

        Return resultado

    End Function

    ''' <summary>
    ''' Unlike Convert, this throws straight to the binding engine on every call.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

        Throw New NotImplementedException("No implementada")


    End Function

    ''' <summary>
    ''' Returns this instance so XAML can create the converter inline as a markup extension.
    ''' </summary>
    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object

        Return Me

    End Function

#End Region

End Class
End Namespace

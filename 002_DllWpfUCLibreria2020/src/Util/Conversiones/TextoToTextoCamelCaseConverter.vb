' Turns free text into a run of words where each word's first letter is upper case and every
' separating character is removed. It can be used as a WPF binding converter or called directly
' from code. The shared ToCamelCase does all the work. The Convert overloads and the
' IValueConverter entry points only check their arguments and delegate to it, and the shared Test
' runs fixed inputs through ToCamelCase and reports the results. ProvideValue returns the instance
' itself, so the class can be written inline in a binding instead of being declared as a resource.
#Region "Option"

Option Explicit On
Option Strict On
Option Infer On

#End Region

#Region "Imports"

Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows.Ink

Imports System.Text
Imports System.Windows.Data

Imports System.Windows.Markup
Imports System.Windows
Imports System.Windows.Media.Effects

#End Region

Namespace Util.Conversiones


''' <summary>
''' A partir de un texto da formato [Texto Camel Case]
''' </summary>
''' <remarks>
''' le pasa un "en un lugar de la mancha de cuyo nombre no quiero acordarme."
''' Recibe un "EnUnLugarDeLaManchaDeCuyoNombreNoQuieroAcordarme"
''' Si el texto incluye  "  " (espacios en blancoos ) y sÍmbolos ( +-=*/ etc..)
''' Estos simbolos se eliminan y se sustituyen por la mayuscula de la letra que inmediatamente les sucede
''' </remarks>
<ValueConversion(GetType(String), GetType(String))>
Public Class TextoToTextoCamelCaseConverter
    Inherits MarkupExtension
    Implements IValueConverter, IDisposable

#Region "Implementaciçon IDisposable "

    ''' <summary>
    ''' Set to True by the first Dispose call. The class holds no resources, so the flag only
    ''' records that Dispose has run.
    ''' </summary>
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
    ''' Toma un texto y devuelve un texto camelcasado 
    ''' "Abc □ enum + -#" ---> "AbcEnum"
    ''' Elimina simbolos y espacios en blanco pasando a mayuscula las letras que le sucedan.
    ''' </summary>
    Overloads Shared Function ToCamelCase(paramFraseDeEntrada As String) As String

        ' Null, empty or whitespace-only input returns an empty string before any processing.
        If String.IsNullOrWhiteSpace(paramFraseDeEntrada) Then
            Return String.Empty
        End If

        Try
            Dim longitudOriginal As Integer
            Dim resultado As New StringBuilder
            ' Algunos tratamientos de seguridad que hay que hacer
            ' Quitamos espacios en blanco por delante y por detras.
            paramFraseDeEntrada = paramFraseDeEntrada.Trim
            longitudOriginal = paramFraseDeEntrada.Length
            ' Algunas variables de trabajo ( inicializar )
            ' Van a actuar como Flags de control
            Dim contador As Integer = 0
            ' pasarAMayusc carries across iterations: a removed character sets it, and the next
            ' kept character is upper-cased and clears it. puedoAnhadir is reset for every
            ' character, so it only tells whether the current one is kept.
            Dim pasarAMayusc As Boolean = False
            Dim puedoAnhadir As Boolean = False

            ' Each character is tested against four Unicode categories: punctuation, separators,
            ' symbols and control characters are dropped and mark the next kept character for
            ' upper case. Everything else, letters and digits included, is appended. Example: "de
            ' la mancha" gives "DeLaMancha".
            For Each char1 As Char In paramFraseDeEntrada
                puedoAnhadir = True
                contador += 1
                ' Estamos en la primera letra de nuestra cadena.
                If contador = 1 Then
                    pasarAMayusc = True
                    puedoAnhadir = True
                End If

                '  Hay que poner en mayusculas esta letra si iba precedida de un simbolo.
                ' Signo de puntuación [..,;:?]
                If Char.IsPunctuation(char1) Then
                    pasarAMayusc = True
                    puedoAnhadir = False
                End If
                ' Espacio como " "
                If Char.IsSeparator(char1) Then
                    pasarAMayusc = True
                    puedoAnhadir = False
                End If
                ' Otros simbolos "< > | = ^ + $ etc..
                If Char.IsSymbol(char1) Then
                    pasarAMayusc = True
                    puedoAnhadir = False
                End If
                ' Caracteres de control ascii ( \n, \t, \r )
                If Char.IsControl(char1) Then
                    pasarAMayusc = True
                    puedoAnhadir = False
                End If
                ' Only a word's first character changes case; the rest is appended as written and
                ' no letter is ever lowered, so "DOS" stays "DOS". A digit at a word start uses up
                ' the upper-case turn without changing, so the letter after it stays as written:
                ' "1en" gives "1en".
                If puedoAnhadir Then
                    If pasarAMayusc Then
                        ' Char.ToUpper without a culture argument applies the current culture's
                        ' casing rules.
                        resultado.Append(Char.ToUpper(char1))
                        pasarAMayusc = False
                    Else
                        resultado.Append(char1)
                    End If
                End If
            Next
            Return resultado.ToString

        Catch ex As Exception
            ' The message records local time, the module, type and method names from reflection,
            ' the trimmed input and the original message. Only this text is passed on, not the
            ' original exception object.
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
    ''' Runs four fixed cases through ToCamelCase and returns a report: "Ok" for each passing case,
    ''' or a "Problema" block with the original, expected and computed text. A mismatch is reported
    ''' in the text, not thrown.
    ''' </summary>
    Public Shared Function Test() As String

        Using sw As New StringWriter

            Dim descripcionTest As String
            Dim textoEntradaTest As String
            Dim textoEsperadoTest As String
            Dim textoCalculadoTest As String

            ' -------------------------- ToCamelCase -------------------------------------------

            '1 ------------------------------------------------------------------------------
            descripcionTest = "Test 001  "
            textoEntradaTest = " en un lugar de la mancha,de cuyo   nombre: no quiero.Acordarme. "
            textoEsperadoTest = "EnUnLugarDeLaManchaDeCuyoNombreNoQuieroAcordarme"
            textoCalculadoTest = ToCamelCase(textoEntradaTest)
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

            '1 ------------------------------------------------------------------------------
            descripcionTest = "Test 002  "
            ' Digits are kept like letters, so "1234  nombre" yields "1234Nombre" and the leading
            ' "1en" stays lower case.
            textoEntradaTest = " 1en un-lugar+de_la mancha,de cuyo  1234  nombre: no quiero.Acordarme. "
            textoEsperadoTest = "1enUnLugarDeLaManchaDeCuyo1234NombreNoQuieroAcordarme"
            textoCalculadoTest = ToCamelCase(textoEntradaTest)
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

            '1 ------------------------------------------------------------------------------
            descripcionTest = "Test 003  "
            ' The input is built with WriteLine, so it contains line endings. Trim removes the
            ' final one, and the inner one is dropped as a control character.
            Using strWriter As New StringWriter
                strWriter.WriteLine(" Uno; DOS: TRES_")
                strWriter.WriteLine(" cuatro, cinco +-*/=")
                strWriter.Flush()
                textoEntradaTest = strWriter.ToString
            End Using
            textoEsperadoTest = "UnoDOSTRESCuatroCinco"
            textoCalculadoTest = ToCamelCase(textoEntradaTest)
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

            '1 ------------------------------------------------------------------------------
            descripcionTest = "Test 004  "
            Using strWriter As New StringWriter
                ' Each {0} becomes a double quote, which is punctuation and is removed like the
                ' commas.
                strWriter.WriteLine(" Uno {0}DOS{0}, TRES", """")
                strWriter.WriteLine(" {0}cuatro{0}, cinco, +-*/", """")
                strWriter.Flush()
                textoEntradaTest = strWriter.ToString
            End Using
            textoEsperadoTest = "UnoDOSTRESCuatroCinco"
            textoCalculadoTest = ToCamelCase(textoEntradaTest)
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


#Region "IValueConverter"

    Function Convert(paramTextoOriginal As String) As String
        Return ToCamelCase(paramTextoOriginal)
    End Function

    Function ConvertBack(paramTextoCamelCase As String) As String
        Throw New NotImplementedException
    End Function

    ''' <summary>
    ''' A null value gives an empty string. A target type other than String throws ArgumentException
    ''' outside the Try, so it reaches the caller. Failures during conversion become
    ''' DependencyProperty.UnsetValue, which a WPF binding treats as no value and replaces with its
    ''' fallback.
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
    ''' Null input and a wrong target type throw. Any other input reaches the string ConvertBack,
    ''' which always throws NotImplementedException; that exception is caught, so the binding
    ''' receives DependencyProperty.UnsetValue.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

        If value Is Nothing Then
            Throw New ArgumentNullException("value", "El valor de entrada no debe de ser nulo")
        End If

        If targetType IsNot GetType(String) Then
            Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.String] ", "targetType")
        End If

        Dim resultado As Object
        Try
            resultado = ConvertBack(System.Convert.ToString(value))

        Catch ex As Exception
            resultado = DependencyProperty.UnsetValue

        End Try

        Return resultado

    End Function


    ''' <summary>
    ''' Returning the same instance lets XAML create the converter inline in a binding's Converter
    ''' property.
    ''' </summary>
    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object

        Return Me

    End Function

#End Region


End Class
End Namespace

Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup


Namespace Util.Converter

    ''' <summary>
    ''' Convierte una frase en formato:
    ''' de 
    ''' " la palabra al estilo camel Case  "
    ''' a
    ''' "LaPalabraAlEstiloCamelCase"
    ''' </summary>
    ''' <remarks></remarks>
    <ValueConversion(GetType(String), GetType(String))>
    Public Class TextoToTextoCamelCaseConverter
        Inherits MarkupExtension
        Implements IValueConverter, IDisposable

        'Para controlar las llamadas redundantes
        Private campoDisposedValue As Boolean = False



        ''' <summary>
        ''' Función que calcula la frase camel case a partir de una frase con espacios, etc
        ''' La dejo public porque se pueda usar de forma stática sin instanciar el convertidor
        ''' </summary>
        ''' <param name="paramFraseDeEntrada"></param>
        ''' <returns></returns>
        Public Shared Function ToCamelCase(ByVal paramFraseDeEntrada As String) As String

            ' Nothing, empty and whitespace-only input give String.Empty without entering the
            ' loop.
            If String.IsNullOrWhiteSpace(paramFraseDeEntrada) Then Return String.Empty


            Try

                ' Variables
                Dim sb As StringBuilder = New StringBuilder()
                Dim len As Integer

                ' Quito los espacios de los extremos
                paramFraseDeEntrada = paramFraseDeEntrada.Trim()
                len = paramFraseDeEntrada.Length


                ' Variables para el bucle

                ' Si estoy o no al principio del texto
                Dim posicionEnElTexto As Integer = 0

                ' Si el siguiente caracter tiene que ser en mayusculas
                Dim proximoEnMayusculas As Boolean = False

                ' Si el caracter es del tipo proximoValido
                Dim proximoValido As Boolean = False


                ' Creo el bucle
                For Each letra As Char In paramFraseDeEntrada

                    ' Por defecto antes de tratarlo todo el siguiente char es validoi
                    proximoValido = True
                    ' Loop rule: a character is dropped when it is punctuation, a separator, a
                    ' symbol or a control character, and the next kept character is upper-cased.
                    ' Kept characters that are not upper-cased keep their original case; nothing
                    ' is lowered.
                    posicionEnElTexto += 1

                    ' Si es el primero tiene que estar en mayusculas
                    If posicionEnElTexto = 1 Then

                        proximoEnMayusculas = True
                        proximoValido = True

                    End If

                    ' Si es del tipo puntuacion no es válido y el próximo en mayusculas
                    If Char.IsPunctuation(letra) Then

                        proximoEnMayusculas = True
                        proximoValido = False
                    End If

                    ' Si es un separador lo no válido y próximo en mayuscula
                    If Char.IsSeparator(letra) Then

                        proximoEnMayusculas = True
                        proximoValido = False
                    End If

                    ' Los símbolos (+, =, $ ...)
                    If Char.IsSymbol(letra) Then

                        proximoEnMayusculas = True
                        proximoValido = False
                    End If

                    ' El control del teclado
                    If Char.IsControl(letra) Then

                        ' Line breaks and tabs are control characters, so text over several lines
                        ' joins into one sequence: "uno\r\ndos" gives "UnoDos".
                        proximoEnMayusculas = True
                        proximoValido = False
                    End If


                    ' Escribo sólo si es válido
                    If proximoValido Then
                        If proximoEnMayusculas Then

                            ' Char.ToUpper uses the current culture, so some letters depend on the
                            ' thread culture.
                            sb.Append(Char.ToUpper(letra))

                            proximoEnMayusculas = False
                        Else

                            sb.Append(letra)

                        End If
                    End If

                Next


                Return sb.ToString()


            Catch ex As Exception

                ' Any failure is rethrown as a plain Exception whose Message holds the local time,
                ' the method, the input and the original message. The original exception is not
                ' kept as InnerException.
                Using sw As New StringWriter

                    sw.WriteLine("----")
                    sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F"))
                    sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                    sw.WriteLine("Error no previsto.")
                    sw.WriteLine("Texto Tratado ")
                    sw.WriteLine("[{0}]", paramFraseDeEntrada)
                    sw.WriteLine("Mensaje de error del sistema:")
                    sw.WriteLine("[{0}]", ex.Message)
                    sw.WriteLine("/ Eof")
                    sw.Flush()

                    Throw New Exception(sw.ToString)

                End Using

            End Try

        End Function


        ''' <summary>
        ''' Returns a text report with one "Ok" line per case, or a block with input, expected and
        ''' computed text. A mismatch is only reported, never thrown.
        ''' </summary>
        Private Shared Function Test() As String

            Using Sw As New StringWriter

                Dim Entrada As String
                Dim Calculado As String
                Dim Esperado As String

                ' Spaces, the comma, the colon and the periods are dropped, and each following
                ' letter is upper-cased.
                Entrada = " en un lugar de la mancha,de cuyo   nombre: no quiero.Acordarme. "
                Esperado = "EnUnLugarDeLaManchaDeCuyoNombreNoQuieroAcordarme"

                Calculado = ToCamelCase(Entrada)

                Sw.Write("Test 001  ")
                If Not String.Equals(Esperado, Calculado) Then

                    Sw.WriteLine("Problema")
                    Sw.WriteLine("texto Original  [{0}]", Entrada)
                    Sw.WriteLine("texto Esperado  [{0}]", Esperado)
                    Sw.WriteLine("texto Calculado [{0}]", Calculado)
                    Sw.WriteLine("/Eof")

                Else

                    Sw.WriteLine("      Ok  ")

                End If


                ' Digits are kept as they are. "-" and "_" count as punctuation and "+" as a
                ' symbol, so all three are dropped.
                Entrada = " 1en un-lugar+de_la mancha,de cuyo  1234  nombre: no quiero.Acordarme. "
                Esperado = "1enUnLugarDeLaManchaDeCuyo1234NombreNoQuieroAcordarme"

                Calculado = ToCamelCase(Entrada)
                Sw.Write("Test 002  ")
                If Not String.Equals(Esperado, Calculado) Then

                    Sw.WriteLine("Problema")
                    Sw.WriteLine("texto Original  [{0}]", Entrada)
                    Sw.WriteLine("texto Esperado  [{0}]", Esperado)
                    Sw.WriteLine("texto Calculado [{0}]", Calculado)
                    Sw.WriteLine("/Eof")

                Else

                    Sw.WriteLine("      Ok  ")

                End If


                Using ssr As New StringWriter()

                    ' The line break written by WriteLine ends up as control characters inside the
                    ' input.
                    ssr.WriteLine(" Uno; DOS: TRES_")
                    ssr.WriteLine(" cuatro, cinco +-*/=")

                    ssr.Flush()
                    Entrada = ssr.ToString()

                End Using
                Esperado = "UnoDOSTRESCuatroCinco"

                Calculado = ToCamelCase(Entrada)
                Sw.Write("Test 003  ")
                If Not String.Equals(Esperado, Calculado) Then

                    Sw.WriteLine("Problema")
                    Sw.WriteLine("texto Original  [{0}]", Entrada)
                    Sw.WriteLine("texto Esperado  [{0}]", Esperado)
                    Sw.WriteLine("texto Calculado [{0}]", Calculado)
                    Sw.WriteLine("/Eof")

                Else

                    Sw.WriteLine("      Ok  ")

                End If


                Using ssr As New StringWriter()

                    ' The {0} argument inserts a double quote, which is punctuation and is
                    ' dropped.
                    ssr.WriteLine(" Uno {0}DOS{0}, TRES", """")
                    ssr.WriteLine(" {0}cuatro{0}, cinco, +-*/", """")

                    ssr.Flush()
                    Entrada = ssr.ToString()

                End Using
                Esperado = "UnoDOSTRESCuatroCinco"

                Calculado = ToCamelCase(Entrada)
                Sw.Write("Test 004  ")
                If Not String.Equals(Esperado, Calculado) Then

                    Sw.WriteLine("Problema")
                    Sw.WriteLine("texto Original  [{0}]", Entrada)
                    Sw.WriteLine("texto Esperado  [{0}]", Esperado)
                    Sw.WriteLine("texto Calculado [{0}]", Calculado)
                    Sw.WriteLine("/Eof")

                Else

                    Sw.WriteLine("      Ok  ")

                End If


                Sw.Flush()
                Return Sw.ToString()

            End Using

        End Function



        '-------------------------------------------
        '------------ PROGRAMACION DEL API
        '------------    DEL CONVERTER

        ''' <summary>
        ''' 
        ''' Entrada:
        ''' "ta 123 estilo camel case!!!   Brrr, Ui"
        ''' 
        ''' Salida
        ''' "Ta123EstiloCamelCaseBrrrUi"
        ''' 
        ''' </summary>
        ''' <param name="paramTextoOriginal"></param>
        ''' <returns></returns>
        Public Shared Function Convert(ByVal paramTextoOriginal As String) As String

            ' The instance IValueConverter.Convert reaches this overload after turning the value
            ' into a String.
            Return ToCamelCase(paramTextoOriginal)

        End Function


        Public Shared Function ConvertBack(ByVal paramTextoCamelCase As String) As String

            Throw New NotImplementedException

        End Function



        Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

            ' Entrada del valor
            If value Is Nothing Then
                ' Nothing, like an empty string, gives String.Empty.
                Return String.Empty
            End If

            ' El tipo de salida tiene que ser String
            If Not targetType Is GetType(String) Then
                ' Only exactly String passes; a target typed as Object or any other type throws.
                Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.string] ", "targetType")
            End If


            Try

                ' Global is needed because Convert alone would name this class's own methods.
                Return Convert(Global.System.Convert.ToString(value))

            Catch ex As Exception

                ' Any failure, including the exception rethrown by ToCamelCase, becomes
                ' UnsetValue, so the binding shows its FallbackValue.
                Return DependencyProperty.UnsetValue

            End Try

        End Function

        Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack

            ' Entrada del valor
            If value Is Nothing Then
                Throw New ArgumentNullException("value", "El valor de entrada no debe de ser nulo")
            End If

            ' El tipo de salida tiene que ser String
            If Not targetType Is GetType(String) Then
                Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.String] ", "targetType")
            End If


            Try

                ' The NotImplementedException from the Shared ConvertBack lands in this Catch.
                ' Once the two checks above pass, a write back returns UnsetValue instead of
                ' throwing.
                Return ConvertBack(Global.System.Convert.ToString(value))

            Catch ex As Exception

                Return DependencyProperty.UnsetValue

            End Try

        End Function


        ''' <summary>
        ''' Aqui retorna el contexto del Binding (Esto se pone cuando el enlace se realiza en XAML Pelado)
        ''' de esta manera al usar el binding en el XAML Directamente solo hay que poner nombre de clase
        ''' sin necesidad de crear una referencia estatica usando XMLNS
        ''' 
        ''' Normalmente esta función retornara "Me" que es el contexto en el que estamos o algun valor calculado
        ''' que se inicializara previamente en el constructor de la clase (Ejemplo Binding Path)
        ''' 
        ''' </summary>
        ''' <param name="serviceProvider"></param>
        ''' <returns></returns>
        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object

            'EN ESTE CASO NO VOY A DEVOLVER BINDINGS PATH
            Return Me

        End Function


#Region "Cerrar con Dispose Reutilizable"

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)

            ' Calls after the first Dispose(True) do nothing, and a call with False never sets the
            ' flag. Convert does not read the flag.
            If Not campoDisposedValue Then

                'Voy a permitir que me llamen muchas veces sin que de error
                If paramQuienMeLLama Then

                    campoDisposedValue = True

                    MyBase.Finalize()

                Else


                    'Recursos NO administrados


                End If


            End If

        End Sub

        ''' <summary>
        ''' Libera la memoria usada por los contenidos de este objeto
        ''' de forma manual y NO esperar a que el GC lo libere de forma automática
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)

            'Revocar la Llamada al finalize si tengo el método Dispose
            Call GC.SuppressFinalize(Me)
        End Sub

#End Region
    End Class

End Namespace

Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup

Namespace Util.Converter

    ''' <summary>
    ''' Convierte:
    ''' de 
    ''' " la primera letra de cada palabra en mayúscula  "
    ''' a
    ''' " La Primera Letra De Cada Palabra En Mayúscula  "
    ''' </summary>
    ''' <remarks></remarks>
    <ValueConversion(GetType(String), GetType(String))>
    Public Class TextoToTextoPonerEnMayusculasCadaPalabraConverter
        Inherits MarkupExtension
        Implements IValueConverter, IDisposable

        Private campoDisposedValue As Boolean = False


        ''' <summary>
        ''' Función que calcula la frase tipo "Titulo" en la que la primer letra de cada palabra
        ''' esta en Mayuscula
        ''' </summary>
        ''' <param name="paramFraseDeEntrada"></param>
        ''' <returns></returns>
        Public Shared Function PonerEnMayusculasCadaPalabra(ByVal paramFraseDeEntrada As String) As String

            ' Nothing, empty and whitespace-only input give String.Empty. Other input is not
            ' trimmed, so leading and trailing spaces stay.
            If String.IsNullOrWhiteSpace(paramFraseDeEntrada) Then Return String.Empty

            Try

                ' Variables
                Dim sb As StringBuilder = New StringBuilder()
                Dim len As Integer

                ' Paso a minusculas
                paramFraseDeEntrada = paramFraseDeEntrada.ToLower()
                len = paramFraseDeEntrada.Length


                ' Variables para el bucle

                ' Si estoy o no al principio del texto
                Dim posicionEnElTexto As Integer = 0

                ' Si el siguiente caracter tiene que ser en mayusculas
                Dim proximoEnMayusculas As Boolean = False

                ' Si el siguiente caracter tiene que ser un espacio
                Dim proximoSeparador As Boolean = False


                ' Creo el bucle
                For Each letra As Char In paramFraseDeEntrada

                    ' Loop rules: punctuation is kept, and the next letter or digit gets upper
                    ' case with a space before it. Separators are kept and cancel that pending
                    ' space. Letters and digits are kept. Everything else, such as symbols and
                    ' control characters, is dropped without starting a new word, so "a+b" gives
                    ' "Ab".
                    posicionEnElTexto += 1

                    ' Si es el primero tiene que estar en mayusculas
                    If posicionEnElTexto = 1 Then proximoEnMayusculas = True

                    ' Si es del tipo puntuacion que vaya en mayusculas y lo meto
                    If Char.IsPunctuation(letra) Then
                        proximoEnMayusculas = True
                        ' For example, "mancha,de" gives "Mancha, De" and "l'agua" gives "L'
                        ' Agua", while "mancha, de" keeps a single space because the separator
                        ' clears the flag. Punctuation at the end adds no space.
                        proximoSeparador = True
                        sb.Append(letra)
                    End If

                    ' Si es un separador lo dejo como esta y el próximo en mayusculas
                    If Char.IsSeparator(letra) Then
                        proximoEnMayusculas = True
                        proximoSeparador = False
                        sb.Append(letra)
                    End If

                    ' Si es una letra o un numero pongo en mayusculas si hay que hacerlo
                    If Char.IsLetterOrDigit(letra) Then

                        ' Si había que meter un espacio lo meto
                        If proximoSeparador Then
                            sb.Append(" "c)
                            proximoSeparador = False
                        End If

                        If proximoEnMayusculas Then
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
        ''' Returns a text report with one "Ok" line, or a block with input, expected and computed
        ''' text. A mismatch is only reported, never thrown.
        ''' </summary>
        Public Shared Function Test() As String

            Using Sw As New StringWriter

                Dim Entrada As String
                Dim Calculado As String
                Dim Esperado As String

                ' The comma and both periods are kept and followed by an inserted space, and the
                ' leading space is preserved.
                Entrada = " en un lugar de la mancha,de cuyo nombre: no quiero.Acordarme."
                Esperado = " En Un Lugar De La Mancha, De Cuyo Nombre: No Quiero. Acordarme."

                Calculado = PonerEnMayusculasCadaPalabra(Entrada)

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

                Sw.Flush()
                Return Sw.ToString()

            End Using

        End Function


        '-------------------------------------------
        '------------ PROGRAMACION DEL API
        '------------    DEL CONVERTER


        ''' <summary>
        '''  Pasar de "en un lugar de la mancha"
        ''' a "En Un Lugar De La Mancha"
        ''' 
        ''' </summary>
        ''' <param name="paramTextoOriginal"></param>
        ''' <returns></returns>
        Public Function Convert(ByVal paramTextoOriginal As String) As String

            ' This is an instance method here, unlike the Shared Convert of the camel-case
            ' converter.
            Return PonerEnMayusculasCadaPalabra(paramTextoOriginal)

        End Function


        Public Function ConvertBack(ByVal paramTextoTipoTitulo As String) As String

            Throw New NotImplementedException("No implementada")

        End Function


        Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

            ' Entrada del valor
            If value Is Nothing Then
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

                Return DependencyProperty.UnsetValue

            End Try

        End Function

        ''' <summary>
        ''' The exception goes straight to the binding engine. Unlike the camel-case converter,
        ''' nothing here turns it into UnsetValue, so only one-way bindings can use this converter.
        ''' </summary>
        Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack

            Throw New NotImplementedException("No implementada")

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

Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup

Namespace Util.Conversiones
''' <summary>
''' Binding converter between Decimal and binary text. Because it is a MarkupExtension it can be
''' written inline in XAML, and ProvideValue hands back the instance itself.
''' </summary>
<ValueConversion(GetType(Decimal), GetType(String))>
Public Class DecimalToStringBinarioConverter
    Inherits MarkupExtension
    Implements IValueConverter
    Implements IDisposable


    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Repeated division by 2, collecting remainders from the right. For 6: remainder 0, quotient
    ''' 3; then remainder 1, quotient 1; the last quotient becomes the leading bit, giving "110".
    ''' Negative values are processed as their magnitude and get "-" in front, so -6 gives "-110".
    ''' </summary>
    Private Shared Function ConvertirDecimalABinario(NumBaseDecimal As Decimal) As String
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '++ DESCRIPCION                                                         +            
        '++                                                                     +              
        '++ Convierte un numero decimal R10 al equivalente en binario R2,      +
        '++ es decir, una cadena de ceros y unos.                              +
        '++ Los numeros negativos llevan el signo menos delante.               +
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Dim esNegativo As Boolean
        Dim retResultado As String
        Dim deciBase As Decimal
        'dicimal entrante como valor absoluto
        Dim deciBase2 As Decimal
        Dim decidivisor As Integer = 2

        ' The early return is needed because the loop below runs at least once, so 0 would
        ' otherwise come out as "00".
        If NumBaseDecimal = 0 Then
            Return "0"
        Else
            deciBase = NumBaseDecimal
            If deciBase < 0 Then
                esNegativo = True
                deciBase = Math.Abs(deciBase)
            End If
        End If
        retResultado = String.Empty

        ' The loop stops once the quotient drops below 2. That last quotient, held in deciBase2,
        ' is prepended after the loop as the most significant bit unless it is zero.
        Do
            Dim bitResto As Integer
            ' The remainder is the lowest remaining bit. Prepending it keeps the most significant
            ' bit on the left.
            bitResto = System.Convert.ToInt32(Decimal.Remainder(Decimal.Truncate(deciBase), decidivisor))
            ' Truncate drops the .5 left by halving an odd number, so 7 / 2 = 3.5 becomes 3.
            deciBase2 = Decimal.Truncate(Decimal.Divide(deciBase, decidivisor))
            retResultado = bitResto & retResultado
            deciBase = deciBase2

        Loop Until deciBase < decidivisor
        'Aquí es cuando se acaba el proceso iterativo

        If deciBase2 > 0 Then retResultado = deciBase2 & retResultado
        'convertir a cadena y concatenar la parte decimal de la iteracion 
        If esNegativo Then
            retResultado = "-" & retResultado
        End If
        Return retResultado
    End Function

    ''' <summary>
    ''' Parses a string of "0" and "1" with an optional leading "-". Empty input and a lone "-"
    ''' return 0. Too many characters, or any other character, shows a message box and returns 0
    ''' instead of throwing. Any other exception is shown and then rethrown.
    ''' </summary>
    Private Shared Function ConvertirBinarioADecimal(NumBinario As String) _
                                                              As Decimal

        Dim deciResultado As Decimal
        Dim numBinDec As Boolean
        Dim caracterActual As Char
        Dim numeroElemE As Integer

        ' A Nothing string fails here, outside the Try, so it reaches the caller without a message
        ' box.
        If NumBinario.Length = 0 Then
            Return deciResultado
        Else
            numeroElemE = NumBinario.Length
            Try
                ' The length is counted before the sign is removed, so a negative value may have
                ' at most 53 digits.
                If numeroElemE > 54 Then
                    Throw New OverflowException
                Else
                    Dim j As Integer
                    caracterActual = NumBinario(0)
                    If caracterActual = "-" Then
                        numBinDec = True

                        If numeroElemE = 1 Then
                            ' Se acabó el pregunta y no hay ningún numero para convertir
                            Return deciResultado
                        Else
                            NumBinario = NumBinario.Substring(1, numeroElemE - 1)
                            ' Quitar el signo menos
                            numeroElemE = NumBinario.Length ' Recacular la cantidad de caracteres

                        End If
                    End If
                    ' El último caracter se halla en [cantidadCarac - 1]
                    Dim valorDigito As Integer
                    ' Guarda el multiplicador binario usado
                    Dim paso2NumeroDecimal As Decimal
                    ' Almacena el resultado a aumentar
                    Dim k As Integer = numeroElemE - 1
                    '  Es equivalente a la potencia porque cuanto mayo es el numero de caracteres aumenta la potencia en la conversion
                    For j = 0 To numeroElemE - 1
                        ' Digit j carries the weight 2^k, with k starting at length - 1 for the
                        ' leftmost digit. For example "101" gives 4 + 0 + 1 = 5.
                        caracterActual = NumBinario.Chars(j)
                        If Not (caracterActual = "0" Or caracterActual = "1") Then
                            Throw New ArgumentException
                        ElseIf caracterActual = "0" Then
                            valorDigito = 0
                        Else
                            valorDigito = 1

                        End If
                        ' The weight is computed as a Long, and the product is converted to Decimal on
                        ' assignment.
                        paso2NumeroDecimal = valorDigito * (1L << k)
                        ' Realiza la multiplicación del digito actual
                        deciResultado += paso2NumeroDecimal
                        ' Lo aumenta al resultado
                        k -= 1               ' Disminuye la potencia en 1 y continua     
                    Next
                    ' The sign is applied last, after the whole magnitude has been summed.
                    If numBinDec Then deciResultado = Decimal.MinusOne * deciResultado

                End If
            Catch deciOverErr As OverflowException
                Dim mensajeErr As String
                Using miniwriter As New StringWriter(CultureInfo.CurrentCulture)
                    miniwriter.WriteLine("Error de desbordamiento")
                    miniwriter.WriteLine("Problema detectado")
                    miniwriter.WriteLine("El Número Binario recibido [")
                    miniwriter.WriteLine("[" & NumBinario & "]")
                    miniwriter.WriteLine("Es demasiado grande, tiene " & numeroElemE.ToString(CultureInfo.CurrentCulture) & " caracteres")
                    miniwriter.WriteLine("No se puede convertir en un numero")
                    miniwriter.WriteLine("porque el resultado de la conversion no sera correcto ")
                    miniwriter.WriteLine("Solución Adoptada")
                    miniwriter.WriteLine("   Se devuelve el valor [0] (cero)")
                    miniwriter.Flush()
                    mensajeErr = miniwriter.ToString
                End Using

                MostrarMensajeError(mensajeErr)
                deciResultado = 0
            Catch deciOutRanErr As ArgumentOutOfRangeException
                Dim mensajeErr As String
                Using miniwriter As New StringWriter(CultureInfo.CurrentCulture)
                    miniwriter.WriteLine("Error Fuera de Rango")
                    miniwriter.WriteLine("Problema detectado")
                    miniwriter.WriteLine("   El Número Binario recibido [")
                    miniwriter.WriteLine(NumBinario)
                    miniwriter.WriteLine("] es demasiado grande")
                    miniwriter.WriteLine("   y no se puede convertir en un numero")
                    miniwriter.WriteLine("Solución Adoptada")
                    miniwriter.WriteLine("   Se devuelve el valor [0] (cero)")
                    miniwriter.Flush()
                    mensajeErr = miniwriter.ToString
                End Using
                'Llamada a la función para visualizar el error
                MostrarMensajeError(mensajeErr)

                deciResultado = 0
            Catch deciArgErr As ArgumentException
                Dim mensajeErr As String
                Using miniwriter As New StringWriter(CultureInfo.CurrentCulture)
                    miniwriter.WriteLine("Numero Binario Incorrecto")
                    miniwriter.WriteLine("El Número Binario recibido: ")
                    miniwriter.WriteLine("[" & NumBinario & "]")
                    miniwriter.WriteLine("Tiene caracteres extraños, diferentes del '0' y del '1' ")
                    miniwriter.WriteLine("Solución Adoptada")
                    miniwriter.WriteLine("   Se devuelve el valor [0] (cero)")
                    miniwriter.Flush()
                    mensajeErr = miniwriter.ToString
                End Using

                'Llamada a la función para visualizar el error
                MostrarMensajeError(mensajeErr)
                deciResultado = 0
            Catch umErr As Exception
                Dim msgError As String
                Using miniWi As New StringWriter(CultureInfo.CurrentCulture)
                    miniWi.WriteLine("ERROR EN: >" & System.Reflection.MethodBase.GetCurrentMethod().Module.Name _
                         & ">" & System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name _
                         & ">" & System.Reflection.MethodBase.GetCurrentMethod().Name)
                    miniWi.WriteLine("")
                    miniWi.WriteLine(umErr.Message)
                    miniWi.Flush()
                    msgError = miniWi.ToString
                End Using

                MostrarMensajeError(msgError)
                ' Throw without an argument keeps the original stack trace.
                Throw
            End Try
            Return deciResultado
        End If
    End Function

    ''' <summary>
    ''' Shows a modal error box and blocks until the user presses OK.
    ''' </summary>
    Private Shared Sub MostrarMensajeError(ByVal paramMensaje As String)
        ' Procedimiento para visualizar los mensajes de error
        Dim miCaption As String
        Dim miMessage As String
        Dim miButton As System.Windows.MessageBoxButton
        Dim miImage As System.Windows.MessageBoxImage

        Dim miDefaultResult As System.Windows.MessageBoxResult
        Dim miOptions As System.Windows.MessageBoxOptions

        Dim msgres As MessageBoxResult

        miCaption = "Error"
        miMessage = paramMensaje
        miButton = System.Windows.MessageBoxButton.OK
        miImage = System.Windows.MessageBoxImage.Error
        miDefaultResult = System.Windows.MessageBoxResult.OK
        miOptions = System.Windows.MessageBoxOptions.None

        msgres = MessageBox.Show(miMessage, miCaption,
            miButton, miImage, miDefaultResult, miOptions)

    End Sub

    Public Function Convert(paramNumeroEnBaseDecimal As Decimal) As String
        Return ConvertirDecimalABinario(paramNumeroEnBaseDecimal)
    End Function

    Public Function ConvertBack(paramNumeroEnBinario As String) As Decimal
        Return ConvertirBinarioADecimal(paramNumeroEnBinario)
    End Function

#Region "Metodos de interfaces"
    ''' <summary>
    ''' Binding entry point. The parameter, targetType and culture arguments are ignored. Any
    ''' failure returns DependencyProperty.UnsetValue, so the binding falls back instead of
    ''' throwing.
    ''' </summary>
    Public Function Convert(value As Object,
                            targetType As Type,
                            parameter As Object,
                            culture As CultureInfo
                                ) As Object Implements IValueConverter.Convert
        Try
            ' VB converts Nothing to 0 here, so a null source shows "0". A value that VB cannot
            ' convert to Decimal throws and ends in UnsetValue.
            Dim valorDeEntrada As Decimal = CType(value, Decimal)
            Return Convert(valorDeEntrada)
        Catch exc As Exception
            ' Devuelve un valor especial que le indica al enlace 
            ' de datos que ignore el valor del elemento 
            ' de origen de datos, en su lugar el destino establece su 
            ' valor predeterminado
            Return DependencyProperty.UnsetValue
        End Try
    End Function

    Public Function ConvertBack(value As Object,
                                targetType As Type,
                                parameter As Object,
                                culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Try
            ' Nothing stays Nothing and fails inside ConvertirBinarioADecimal, which ends in
            ' UnsetValue. Parse errors inside that function show a message box and yield 0
            ' instead.
            Dim valorCadena As String = CType(value, String)
            Return ConvertBack(valorCadena)
        Catch exc As Exception
            ' Devuelve un valor especial que le indica al enlace 
            ' de datos que ignore el valor del elemento 
            ' de origen de datos, en su lugar el destino establece su 
            ' valor predeterminado
            Return DependencyProperty.UnsetValue
        End Try
    End Function

#End Region

#Region "Metodos para Markup"
    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        Return Me
    End Function
#End Region

#Region "IDisposable Support"
    Private campoDisposedValue As Boolean
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ''' <summary>
    ''' IsDisposed becomes True only through the explicit Dispose() path.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        If Not campoDisposedValue Then
            If paramQuienMeLLama Then
                campoDisposedValue = True
                LiberarRecursosNoAdministrados()
            Else
                'Si se libera de Finalize()
                LiberarRecursosNoAdministrados()
            End If
        End If
    End Sub

    Private Sub LiberarRecursosNoAdministrados()
        '//Liberar los Objetos 

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' After an explicit Dispose there is nothing left for a finalizer to do.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace

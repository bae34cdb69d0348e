Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Markup


Namespace Util.Converter

    ''' <summary>
    ''' Converte entre un número flotante que representa el valor de Bytes y un STring 
    ''' con el representativo de las unidades en Bytes, Kb, Mb, GB, TB ...
    ''' </summary>
    <ValueConversion(GetType(Single), GetType(String))>
    Public Class FileSizeBytesToStringMenorTamañoPosibleConverter
        Inherits MarkupExtension
        Implements IValueConverter, IDisposable

        Private campoDisposedValue As Boolean = False

        ''' <summary>
        ''' Divides by 1024 while the next unit would hold at least one whole unit, stopping at TB.
        ''' For example, 1000 gives "1000.00 Bytes", 1536 gives "1.50 KB" and 2048 TB stays "2048.00
        ''' TB". Negative values are never divided and stay in Bytes.
        ''' </summary>
        Public Function Convert(ByVal Bytes As Single) As String

            Dim currentSize As Single = Bytes

            ' Bytes to Kb to Mb to Gb to Tb to ...
            Dim units As String() = {"Bytes", "KB", "MB", "GB", "TB"}

            Dim i As Integer = 0

            While Math.Floor(currentSize / 1024) > 0 AndAlso i < units.Length - 1

                currentSize = currentSize / 1024
                i += 1

            End While

            ' Two decimals in the current thread culture, not the culture passed to the converter,
            ' so the decimal separator may be a comma.
            Return String.Format("{0:0.00} {1}", currentSize, units(i))
        End Function


        Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert

            ' Entrada del valor
            If value Is Nothing Then
                ' Nothing throws instead of returning UnsetValue.
                Throw New ArgumentNullException("value", "El valor de entrada no debe de ser nulo")
            End If


            ' Conversión del valor
            Try

                ' Convierto a Single
                Dim numeroOriginal As Single
                ' CSng accepts numbers and numeric strings. Anything else throws and is turned
                ' into UnsetValue below, so the binding shows its FallbackValue.
                numeroOriginal = CSng(value)

                ' Conversión del número a un String con Bytes, Kb, Mb, ...
                Return Convert(numeroOriginal)


            Catch ex As Exception

                Return DependencyProperty.UnsetValue

            End Try

        End Function


        Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object,
                                    ByVal culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack

            ' Only one-way bindings can use this converter.
            Throw New NotImplementedException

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

        ''' <summary>
        ''' Only sets the flag. Convert does not read it, so the converter keeps working after
        ''' Dispose.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            If Not campoDisposedValue Then
                campoDisposedValue = True
                If paramQuienMeLLama Then
                End If
            End If
        End Sub

        ''' <summary>
        ''' Libera la memoria de forma descendente.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub


#End Region

    End Class


End Namespace

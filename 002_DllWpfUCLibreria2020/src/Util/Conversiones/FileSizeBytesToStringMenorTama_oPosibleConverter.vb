#Region "Option"

Option Explicit On
Option Strict On
Option Infer On

#End Region

#Region "Imports"

Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Markup
Imports System.Windows

#End Region

Namespace Util.Conversiones


''' <summary>
''' Convierte un número real en una cadena 
''' con el tamaño más pequeño de bytes posible
''' ( Bytes, KB, MB, GB, TB )
''' </summary>
''' <remarks>
''' Ejemplo: 
''' Convierte 1 en "1.00 Bytes"
''' Convierte 1024 en  "1.00 KB"
''' Convierte 1024 * 1024 "1.00 MB" 
''' </remarks>
<ValueConversion(GetType(Single), GetType(String))>
Public Class FileSizeBytesToStringMenorTamañoPosibleConverter
    Inherits MarkupExtension
    Implements IValueConverter, IDisposable


    ''' <summary>
    ''' Convierte un número real en una cadena 
    ''' con el tamaño más pequeño de bytes posible
    ''' ( Bytes, KB, MB, GB, TB )
    ''' </summary>
    Public Function Convert(Bytes As Single) As String

        ' Index into this array is the unit; the loop below never lets it go past TB.
        Dim Size() As String = {"Bytes", "KB", "MB", "GB", "TB"}
        Dim unit As Integer = 0

        ' Divides by 1024 while the whole part of the quotient is at least 1, stopping at TB.
        ' Example: 1536 gives 1.5 and shows "1.50 KB". Negative values stay in Bytes. The
        ' quotient is compared as Single, so large inputs (disk sizes) reach TB.
        While Fix(Bytes / 1024) > 0 AndAlso unit < Size.Length - 1
            Bytes = CSng(Bytes / 1024)
            unit += 1
        End While

        ' No format provider is passed, so the thread culture sets the decimal mark ("1,50 KB"
        ' under es-ES); the culture argument of the binding is not used.
        Return String.Format("{0:0.00} {1}", Bytes, Size(unit))

    End Function

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

        ' Thrown outside the Try, so null reaches the binding instead of becoming UnsetValue.
        If value Is Nothing Then
            Throw New ArgumentNullException("value", "El valor de entrada no debe de ser nulo")
        End If

        Dim resultado As Object
        Try

            Dim bytes As Single = CType(value, Single)
            resultado = Convert(bytes)
        Catch ex As Exception
            ' Any conversion failure returns UnsetValue, so the binding uses its FallbackValue or
            ' default.
            resultado = DependencyProperty.UnsetValue

        End Try

        Return resultado

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function


    Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
        ' Returning the same instance lets the class be written directly as a markup extension in
        ' XAML.
        Return Me
    End Function


#Region "Inplementacion IDisposable"

    Private campoDisposedValue As Boolean

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

        If Not campoDisposedValue Then
            campoDisposedValue = True
            If paramQuienMeLLama Then
            End If

        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose

        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

#End Region


End Class
End Namespace

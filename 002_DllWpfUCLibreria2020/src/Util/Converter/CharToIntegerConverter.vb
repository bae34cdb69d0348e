Imports System.Windows
Imports System.Windows.Data
Imports System.Globalization


Namespace Util.Converter


''' <summary>
'''  Clase que convierte un caracter en su valor ASCII
''' </summary>
<ValueConversion(GetType(Char), GetType(Integer))>
Public Class CharToIntegerConverter

	Inherits System.Windows.Markup.MarkupExtension
	Implements IValueConverter
	Implements IDisposable

#Region "IDisposable Support"
	Private campoDisposedValue As Boolean
#End Region


	''' <summary>
	''' Método estático que retorna un valor Integer del rango de 0 a 255
	''' </summary>
	''' <param name="caracter"></param>
	''' <returns></returns>
	Public Shared Function Convert(caracter As Char) As Integer

		' This gives the character's UTF-16 code, which can be anything from 0 to 65535. For
		' example, 'A' gives 65.
		Return System.Convert.ToInt32(caracter)

	End Function


	''' <summary>
	''' Método estático que recibe un valor byte [0... 255] y retorna el char correspondiente
	''' El valor del numero recibido tiene que estar en el rango [0....255]
	''' </summary>
	''' <param name="numero"></param>
	''' <returns></returns>
	Public Shared Function ConvertBack(numero As Integer) As Char

		' Only 0 to 255 is accepted. For example, 256 or -1 throws, while 65 gives back 'A'.
		If (numero > 255 OrElse numero < 0) Then

			Dim mensajeError = String.Format(CultureInfo.CurrentCulture, "El numero recibido [{0}] excede del rango permitido para un valor byte que es entre [0] y [255] ", numero)
			Throw New ArgumentOutOfRangeException(NameOf(numero), mensajeError)

		End If

		Return System.Convert.ToChar(numero)

	End Function


	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

		If value Is Nothing Then
			Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
		End If

		' The target type must be exactly Integer. A binding whose target is Object or Double
		' throws here instead of returning UnsetValue.
		If targetType IsNot GetType(Integer) Then
			Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.Int32] ", NameOf(targetType))
		End If


		Try

			' ToChar accepts a Char, a one-character string or a numeric value. Anything else is
			' caught below.
			Dim t As Integer = CharToIntegerConverter.Convert(System.Convert.ToChar(value))
			Return t

		Catch ex As Exception

			' UnsetValue tells WPF that no value was produced, so the binding falls back to its
			' FallbackValue or default.
			Return DependencyProperty.UnsetValue

		End Try

	End Function

	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

		If value Is Nothing Then
			Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
		End If

		If targetType IsNot GetType(Char) Then
			Throw New ArgumentException("El tipo convertido tiene que ser exactamente [Char] ", NameOf(targetType))
		End If


		Try

			' The range exception from the shared ConvertBack is caught here. For example, 300
			' yields UnsetValue instead of an error.
			Dim t As Char = CharToIntegerConverter.ConvertBack(System.Convert.ToInt32(value))
			Return t

		Catch ex As Exception

			Return DependencyProperty.UnsetValue

		End Try

	End Function

	''' <summary>
	'''     When implemented in a derived class, returns an object that is provided as the
	'''     value of the target property for this markup extension.
	''' </summary>
	''' <param name="serviceProvider">Object that can provide services for the markup extension.</param>
	''' <returns>The object value to set on the property where the extension is applied.</returns>
	Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object

		' Returning the instance lets XAML use the converter inline as a markup extension, with
		' one instance per use.
		Return Me

	End Function

	Public ReadOnly Property IsDisposed As Boolean
		Get
			Return campoDisposedValue
		End Get
	End Property

	Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)

		If Me.campoDisposedValue = False Then

			If paramQuienMeLLama Then
				' Setting the flag first makes later Dispose calls do nothing.
				campoDisposedValue = True
				MyBase.Finalize()
			End If

		End If

	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose

		Me.Dispose(True)
		GC.SuppressFinalize(Me)

	End Sub

End Class
End Namespace

' Turns either a file path string or a FileInfo into a WPF BitmapImage so that a binding can show
' an image file. The shared ConvertFileInfoToBitmapImage does the real work and can be called
' directly. The IValueConverter Convert only checks its arguments and hands the value to it. If it
' throws, Convert returns DependencyProperty.UnsetValue, so a bad source leaves the target unset
' instead of breaking the binding. ProvideValue hands back the instance so the converter can be
' written inline in XAML, and conversion back is one-way only.
Imports System.Windows
Imports System.Windows.Data
Imports System.IO
Imports System.Globalization
Imports System.Windows.Media.Imaging


Namespace Util.Converter


''' <summary>
'''     Clase para convertir un FileInfo o una ruta de fichero en un objeto BitmapImage
''' </summary>
<ValueConversion(GetType(FileInfo), GetType(BitmapImage))>
Public Class FileInfoToBitmapImageConverter

	Inherits System.Windows.Markup.MarkupExtension
	Implements IValueConverter
	Implements IDisposable

#Region "IDisposable Support"
	''' <summary>
	''' Set only by Dispose(True) and read through IsDisposed.
	''' </summary>
	Private campoDisposedValue As Boolean
#End Region


	''' <summary>
	''' 	Método estático que convierte la ruta a imagen en un objeto BitmapImage
	''' </summary>
	''' <param name="paramNombreCompletoDeFichero">Nombre completo del fichero de la imagen</param>
	''' <returns>BitmapImage</returns>
	Public Shared Function ConvertFileInfoToBitmapImage(paramNombreCompletoDeFichero As Object) As BitmapImage

		' Stays Nothing and is returned as such for input that is neither String nor FileInfo, for
		' a blank string, and for a FileInfo whose file does not exist.
		Dim t As BitmapImage = Nothing
		' ruta and fichero live outside the Try so the Catch block can report which input was
		' being handled when the failure happened.
		Dim ruta As String = String.Empty
		Dim fichero As FileInfo = Nothing

		Try

			If paramNombreCompletoDeFichero IsNot Nothing Then

				If (TypeOf paramNombreCompletoDeFichero Is String) OrElse
				   (TypeOf paramNombreCompletoDeFichero Is FileInfo) Then

					If TypeOf paramNombreCompletoDeFichero Is String Then

						ruta = CStr(paramNombreCompletoDeFichero)

						If (Not String.IsNullOrWhiteSpace(ruta)) Then

							' RelativeOrAbsolute accepts both full and relative paths. Unlike the
							' FileInfo branch, the file is not checked for existence here, so any
							' failure building the image lands in the Catch below.
							Dim uriSource = New Uri(ruta, UriKind.RelativeOrAbsolute)
							t = New BitmapImage(uriSource)

						End If

					End If

					If TypeOf paramNombreCompletoDeFichero Is FileInfo Then

						fichero = DirectCast(paramNombreCompletoDeFichero, FileInfo)

						If fichero IsNot Nothing Then

							' A missing file yields Nothing rather than an exception.
							If fichero.Exists Then

								Dim uriSource = New Uri(fichero.FullName, UriKind.RelativeOrAbsolute)
								t = New BitmapImage(uriSource)

							End If

						End If

					End If

				End If

			End If

			Return t

		Catch ex As Exception

			' Builds a multi-line diagnostic text with the local time, module, type and method
			' names, the expected input, the current ruta and fichero values, and the exception
			' type and message.
			Dim msg As String

			Using sW As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

				sW.WriteLine("----")
				sW.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F", CultureInfo.CurrentCulture))
				sW.WriteLine("ERROR {0} > {1} > {2}", Reflection.MethodBase.GetCurrentMethod().Module.Name, Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name, Reflection.MethodBase.GetCurrentMethod().Name)
				sW.WriteLine("Esta clase recibe por parámetro:")
				sW.WriteLine("O bien, un objeto FileInfo")
				sW.WriteLine("O bien, Un string con un nombre completo de un fichero")
				sW.WriteLine("El fichero DEBE ser el de una imagen")
				sW.WriteLine("La clase lee el fichero y lo devuelve en un objeto [BitmapImage]")
				sW.WriteLine("PROBLEMAS")
				sW.WriteLine("----")
				sW.WriteLine("Valores de trabajo de la clase")

				If String.IsNullOrWhiteSpace(ruta) Then
					sW.WriteLine("La cadena con el nombre completo del fichero tiene un valor [NULL]")
				Else
					sW.WriteLine("Cadena con el nombre del fichero: [{0}]", ruta)
				End If

				If fichero Is Nothing Then
					sW.WriteLine("El Objeto FileInfo con el nombre completo del fichero tiene un valor [NULL]")
				Else
					sW.WriteLine("El Objeto FileInfo tiene el valor: [{0}]", fichero.FullName)
				End If

				sW.WriteLine("----")
				sW.WriteLine("Datos del error")
				sW.WriteLine("Mensaje de error del sistema:")

				If ex Is Nothing Then
					sW.WriteLine("Problema, el valor de la excepción recibida es Null")
				Else


					If (ex.GetType() Is Nothing) Then
						sW.WriteLine("Problema, el valor de la excepción [ex.GetType] recibida es Null")
					Else
						sW.WriteLine("GetType: [{0}]", ex.GetType().ToString)
					End If
					sW.WriteLine("Message: [{0}]", ex.Message)

				End If

				sW.WriteLine("/ Eof")
				sW.Flush()

				msg = sW.ToString

			End Using

			' The diagnostic text is written as an error entry to the application log before
			' anything is thrown, and the Using disposes the log afterwards.
			Using miLog As Dll_Wpf_UC_Libreria_2020.Util.Log.LogAplicacion2020 = New Dll_Wpf_UC_Libreria_2020.Util.Log.LogAplicacion2020("ErroresEnInfraestructura")

				miLog.WriteEntryError(msg, "D:\NET\Definitivos\lnfraestructura_2020\SharedInfraestructura_2020\04_Entity_Layer\04_22_Infraestructura\04_22_30_UtilConverter\FileInfoToBitmapImageConverter.vb")

			End Using

			' Rethrown as an ArgumentException carrying the whole diagnostic text, without the
			' original exception attached as inner exception.
			Throw New ArgumentException(msg, NameOf(paramNombreCompletoDeFichero))

		End Try

	End Function

	''' <summary>
	''' Para que me obliguen desarrollarlo lo desarrollo pero no lo implemento
	''' </summary>
	Public Sub ConvertBack()
		' Not part of IValueConverter and always throws.
		Throw New NotImplementedException("No es posible convertir una imagen [BitmapImage] en un nombre de fichero completo")
	End Sub

	Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

		If value Is Nothing Then Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
		' A Nothing targetType skips the check. IsAssignableFrom also lets through base types of
		' BitmapImage such as ImageSource or Object.
		If targetType IsNot Nothing Then
			If Not targetType.IsAssignableFrom(GetType(BitmapImage)) Then Throw New ArgumentException("El tipo  convertido tiene que ser exactamente [System.Windows.Media.Imaging.BitmapImage] ", NameOf(targetType))
		End If

		Try

			Dim t As BitmapImage = FileInfoToBitmapImageConverter.ConvertFileInfoToBitmapImage(value)
			Return t

		Catch ex As Exception

			' Every failure, including the ArgumentException above, becomes UnsetValue, so the
			' binding falls back to its FallbackValue or the property default. The log entry has
			' already been written by then.
			Return DependencyProperty.UnsetValue

		End Try

	End Function


	Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

		' The converter is one-way, so a TwoWay binding through it throws on the way back.
		Throw New NotImplementedException("No es posible convertir una imagen [BitmapImage] en un nombre de fichero completo")

	End Function


	''' <summary>
	'''     When implemented in a derived class, returns an object that is provided as the
	'''     value of the target property for this markup extension.
	''' </summary>
	''' <param name="serviceProvider">Object that can provide services for the markup extension.</param>
	''' <returns>The object value to set on the property where the extension is applied.</returns>
	Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object

		' Returning the instance itself lets XAML use the converter directly as a markup extension
		' without declaring it as a resource first.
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
				campoDisposedValue = True
				MyBase.Finalize()
			End If

		End If

	End Sub

	''' <summary>
	''' Only sets the disposed flag, since the class holds no resources of its own.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose

		Me.Dispose(True)
		GC.SuppressFinalize(Me)

	End Sub
End Class
End Namespace

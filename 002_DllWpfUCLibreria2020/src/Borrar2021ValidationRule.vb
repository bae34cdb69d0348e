Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls

''' <summary>
''' Accepts any non-Nothing Borrar2021 and rejects everything else with a text message. It does not
''' inspect field values.
''' </summary>
<Serializable>
Friend Class Borrar2021ValidationRule
	Inherits System.Windows.Controls.ValidationRule
	Implements IDisposable

	''' <summary>
	''' Realiza una Validación de datos.
	''' Esta disparará cada vez que se le solicite
	''' </summary>
	Public Overrides Function Validate(ParamValue As Object, ParamCultureInfo As CultureInfo) As System.Windows.Controls.ValidationResult

		Dim resultado As New ValidationResult(True, Nothing)

		' Si no indicara que quiero usar la cultura High Coulture Info
		' entonces como default se debe de usar la cultura "actual".
		If ParamCultureInfo Is Nothing Then
			' This culture also formats the error messages below.
			ParamCultureInfo = CultureInfo.CurrentCulture
		End If

		' Objeto que contiene el valor a validar
		Dim miObjeto As Borrar2021

		If ParamValue Is Nothing Then
			' emite un mensaje de error
			' Creo el StringWriter con un formateador
			Using miMensaje As New StringWriter(ParamCultureInfo)
				miMensaje.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [ Borrar2021]")
				miMensaje.WriteLine("y en realidad contiene un valor [Nothing] ")
				miMensaje.Flush()
				resultado = New ValidationResult(False, miMensaje.ToString)
				' Returning inside Using still disposes the writer, after ToString has already
				' produced the message.
				Return resultado
			End Using
		Else
			' intenta convertir ParamValue a un objeto Borrar2021
			Try
				' A value of another type throws InvalidCastException. The Catch turns it into a
				' failed result that includes the exception text.
				miObjeto = DirectCast(ParamValue, Borrar2021)
			Catch ex As Exception
				' emite un mensaje de error
				' Creo el StringWriter con un formateador
				Using miMensaje As New StringWriter(ParamCultureInfo)
					miMensaje.WriteLine("Problemas de conversión")
					miMensaje.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [Borrar2021]")
					miMensaje.WriteLine("Problema: {0}", ex.Message)
					miMensaje.Flush()
					resultado = New ValidationResult(False, miMensaje.ToString)
					Return resultado
				End Using
			End Try

		End If

		' Reaching here means the cast worked, so the valid result from the start is returned.
		Return resultado
	End Function

#Region " Patrón Dispose con IDisposable "

	Dim campoDisposedValue As Boolean

	''' <summary>
	''' Indica si este objeto ha liberado los recursos de memoria
	''' </summary>
	Public ReadOnly Property IsDisposed As Boolean
		Get
			Return Me.campoDisposedValue
		End Get
	End Property

	''' <summary>
	''' Libera recursos de Memoria de este objeto
	''' </summary>
	Protected Overridable Sub Dispose(ParamQuienMeLLama As Boolean)
		If Not Me.campoDisposedValue Then
			If ParamQuienMeLLama Then
				' Nothing is held, so disposing only sets the flag. Repeat calls do nothing.
				Me.campoDisposedValue = True
			Else

			End If
		End If
	End Sub

	''' <summary>
	''' Liberar recursos no-administrados deliberadamente
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose

		' Indicamos, que quiero que el Garbage Collector
		' libere los recursos ocupados por este objeto:
		Me.Dispose(True)

		' Indico que libere la propia instancia actual
		' porque YO la estoy liberando ahora mismo con
		' este objeto que estoy ejecutando
		System.GC.SuppressFinalize(Me)
	End Sub

#End Region

End Class

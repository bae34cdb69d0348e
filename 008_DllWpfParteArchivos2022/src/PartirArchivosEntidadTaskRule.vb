' Validates a PartirArchivosEntidadDatosProcesoTask as a WPF ValidationRule and returns a failed
' ValidationResult whose text explains each problem found. The value is first checked for Nothing
' and then for being of the expected type, and each of these failures returns at once with its own
' message. Otherwise the directory, source-file and part-size checks are collected into one list
' and reported together, followed by the object's own ToInforme report. The Dispose members only
' track whether disposal has happened.
Option Explicit On
Option Strict On
Option Infer On

Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls

<Serializable>
Friend Class PartirArchivosEntidadTaskRule
	Inherits System.Windows.Controls.ValidationRule

	Implements IDisposable

	Public Sub New()
		MyBase.New()
	End Sub

	Public Overrides Function Validate(ByVal paramValue As Object,
																								ByVal paramCultureInfo As CultureInfo) As System.Windows.Controls.ValidationResult

		' Starts as a success with an empty message and is returned unchanged when the error list
		' stays empty.
		Dim oResultadoModelRule As New ValidationResult(True, String.Empty)

		' A missing culture falls back to the current one, so the StringWriters below always get a
		' format provider.
		If (paramCultureInfo Is Nothing) Then
			paramCultureInfo = CultureInfo.CurrentCulture
		End If

		If (paramValue Is Nothing) Then

			Using sw As New StringWriter(paramCultureInfo)
				sw.WriteLine("En teoría... el objeto [paramValue] debe contener un objeto [ PartirArchivosEntidadDatosProcesoTask]")
				sw.WriteLine("y en realidad contiene un valor [Nothing] ")

				sw.Flush()
				oResultadoModelRule = New ValidationResult(False, sw.ToString)
				Return oResultadoModelRule

			End Using

		End If

		'-----
		Dim oPartirArchivosEntidadDatosProcesoTask As PartirArchivosEntidadDatosProcesoTask

		Try

			' CType fails for any other type, and the catch turns that exception into a failed
			' result instead of letting it propagate.
			oPartirArchivosEntidadDatosProcesoTask = CType(paramValue, PartirArchivosEntidadDatosProcesoTask)

		Catch ex As Exception

			Using sw As New StringWriter(paramCultureInfo)
				sw.WriteLine("Problemas de conversión")
				sw.WriteLine("En teoría... el objeto [paramValue] debe contener (en realidad) un objeto [PartirArchivosEntidadDatosProcesoTask]")
				sw.WriteLine("Problema: {0}", ex.Message)

				sw.Flush()
				oResultadoModelRule = New ValidationResult(False, sw.ToString)
				Return oResultadoModelRule

			End Using

		End Try

		'------
		Dim oListaErrores As New List(Of String)

		' The directory must already exist; this rule never creates it.
		If (oPartirArchivosEntidadDatosProcesoTask.DirectorioConLosFicherosMultipartDI Is Nothing) Then
			oListaErrores.Add("Directorio de salida tiene un valor NULL")
		Else 'Hay doble -ELSE para dar informes más detallados
			If (oPartirArchivosEntidadDatosProcesoTask.DirectorioConLosFicherosMultipartDI.Exists = False) Then
				oListaErrores.Add("Directorio de salida NO EXISTE en el disco")
			End If
		End If

		' The file checks are nested, so at most one of null, missing, empty or too small is
		' reported for the file.
		If (oPartirArchivosEntidadDatosProcesoTask.NombreFicheroOriginalFI Is Nothing) Then
			oListaErrores.Add("El fichero a trocear tiene un valor NULL")
		Else 'Hay doble -ELSE para dar informes más detallados
			If (oPartirArchivosEntidadDatosProcesoTask.NombreFicheroOriginalFI.Exists = False) Then
				oListaErrores.Add("El fichero que se va a trocear no existe en el disco")
			Else

				If (oPartirArchivosEntidadDatosProcesoTask.NombreFicheroOriginalFI.Length = 0) Then
					oListaErrores.Add("El fichero que se va a trocear esta vacío [EMPTY]. No se puede trocear un fichero vacío")
				Else
					' The comparison runs only for a positive size, which leaves a zero or
					' negative size to the separate check below so it is not reported twice. For
					' example, a 1000-byte file with a 1000-byte part size fails because its
					' length is not above the size, while a 999-byte part size passes.
					If (oPartirArchivosEntidadDatosProcesoTask.TamañoDeUnaParteSolicitadoPorElClienteEnBytes > 0) Then
						If (oPartirArchivosEntidadDatosProcesoTask.NombreFicheroOriginalFI.Length <= oPartirArchivosEntidadDatosProcesoTask.TamañoDeUnaParteSolicitadoPorElClienteEnBytes) Then
							oListaErrores.Add("El tamaño de cada parte (que solicita el cliente) es mayor que el tamaño del fichero")
						End If
					End If
				End If

			End If
		End If

		' Runs whatever the file checks found, so a null file and a zero size both appear in the
		' list.
		If (oPartirArchivosEntidadDatosProcesoTask.TamañoDeUnaParteSolicitadoPorElClienteEnBytes <= 0) Then
			oListaErrores.Add("El tamaño de cada parte (que solicita el cliente) no puede ser de Cero(0) bytes")

		End If

		' The header counts the problems; two errors, for example, give "PROBLEMAS: (hay 2)". Each
		' error is then listed before the object's report.
		If (oListaErrores.Count > 0) Then
			Using sw As New StringWriter(paramCultureInfo)
				If (oListaErrores.Count = 1) Then
					sw.WriteLine("PROBLEMA: (solo 1)")
				Else
					sw.WriteLine("PROBLEMAS: (hay {0})", oListaErrores.Count)
				End If

				For Each oError As String In oListaErrores
					sw.WriteLine(" - {0}", oError)
				Next

				sw.WriteLine("----")
				sw.WriteLine("Valores de trabajo de la clase")
				sw.WriteLine(oPartirArchivosEntidadDatosProcesoTask.ToInforme)

				sw.WriteLine("/ Eof")
				sw.Flush()
				oResultadoModelRule = New ValidationResult(False, sw.ToString)

			End Using
		End If

		Return oResultadoModelRule
	End Function

#Region "IDisposable Support"
	Private campoDisposedValue As Boolean

	Public ReadOnly Property IsDisposed As Boolean
		Get
			Return campoDisposedValue
		End Get
	End Property

	''' <summary>
	''' Follows the same disposal-flag pattern as the data class, but this class has no state to
	''' clear.
	''' </summary>
	Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
		If campoDisposedValue Then
			' Deja de hacerlo porque el objeto no existe en la memoria
			Exit Sub
		End If

		If paramQuienMeLLama = True Then
			' Evita (de forma severa) el problema de la doble liberación de recursos
			'-----
			campoDisposedValue = True

			' Libera TUS recursos no administrados de forma sincronizada
			Call LiberarRecursosNoAdministrados()

			'------
		Else ' Alguien nos mando a hacer laxoq ue se tercia....
			' Libera TUS recursos no administrados aquí, si llamas a otros objetos
			' libéralos en tu método Dispose
			Call LiberarRecursosNoAdministrados()
		End If

	End Sub

	Private Sub LiberarRecursosNoAdministrados()
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose

		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region

End Class

' Checks whether a directory path can be used in a search and reports the outcome as a
' ResultadoValidacionPersonalizada instead of throwing. The options object decides which
' conditions are tolerated: missing, empty, read-only, hidden, system or drive root. Each
' condition met adds one formatted line to a message list, and any condition that is not tolerated
' makes the result invalid. The Validate overloads all put the path into
' DirectorioQueSeAnalizaString and then run the parameterless Validate, which stores its outcome
' in ResultadoValidacion for IsValid to read. Dispose also disposes the options object held by the
' rule.
Imports Dll_Wpf_UC_Libreria_2020.Util.Ficheros.Busquedas

Namespace Util.Ficheros.Busquedas
Public Class DirectorioStringValidationRule
	Implements IDisposable

	''' <summary>
	''' Holds the outcome of the latest Validate call; it starts as a default-constructed result and
	''' is replaced on every call.
	''' </summary>
	Public ReadOnly Property ResultadoValidacion As ResultadoValidacionPersonalizada
	Public ReadOnly Property IsValid As Boolean
		Get
			' Reads the stored result, so it reflects the last Validate call, not the current
			' value of the path property.
			Return ResultadoValidacion.IsValid
		End Get
	End Property
	Public Property OpcionesDeBusqueda As OpcionesDeBusquedaVO
	Public Property DirectorioQueSeAnalizaString As String
	''' <summary>
	''' Set only when a Validate call ends valid; a later failing call leaves the earlier value in
	''' place.
	''' </summary>
	Public ReadOnly Property DirectorioQueSeAnalizaDI As System.IO.DirectoryInfo

	''' <summary>
	''' Every constructor chains here, so ResultadoValidacion holds a result even before the first
	''' Validate call.
	''' </summary>
	Sub New()
		_ResultadoValidacion = New ResultadoValidacionPersonalizada()
	End Sub
	Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO, paramDirectorioQueSeAnalizaString As String)
		Me.New()
		OpcionesDeBusqueda = paramOpcionesBusqueda
		DirectorioQueSeAnalizaString = paramDirectorioQueSeAnalizaString
	End Sub

	''' <summary>
	''' With an empty path, calling Validate() without first setting DirectorioQueSeAnalizaString
	''' ends with the ArgumentException kind.
	''' </summary>
	Sub New(paramOpcionesBusqueda As OpcionesDeBusquedaVO)
		Me.New(paramOpcionesBusqueda, String.Empty)
	End Sub

	''' <summary>
	''' Builds one line of the report. The flag is padded to five characters so "True " and "False"
	''' line up, and the problem kind is shown when it is not None, otherwise the directory name.
	''' Example: False, a path, DirectoryEmpty and "ERROR - El directorio esta vacío" give " ** Ruta
	''' IsValid False | DirectoryEmpty | ERROR - El directorio esta vacío  ", with the path left out
	''' because a kind is present.
	''' </summary>
	Private Function ComponerMensajeParaErrorContent(paramIsValid As Boolean,
													 paramNombreDirectorio As String,
													 paramTipoProblema As TipoProblemaValidacionE,
													 paramDescripcionDelProblema As String) As String
		Using strWriterDatos As New System.IO.StringWriter
			strWriterDatos.Write(" ** Ruta IsValid {0,-5} |", Convert.ToString(paramIsValid))
			If paramTipoProblema <> TipoProblemaValidacionE.None Then
				strWriterDatos.Write(" {0} |", paramTipoProblema.ToString)
			ElseIf Not String.IsNullOrWhiteSpace(paramNombreDirectorio) Then
				strWriterDatos.Write(" {0} |", paramNombreDirectorio)
			End If
			If Not String.IsNullOrWhiteSpace(paramDescripcionDelProblema) Then
				strWriterDatos.Write(" {0} ", paramDescripcionDelProblema)
			End If
			strWriterDatos.Write(" ")
			strWriterDatos.Flush()
			Return strWriterDatos.ToString
		End Using
	End Function

	''' <summary>
	''' Overwrites the stored path before validating, so the object keeps the last path checked.
	''' </summary>
	Public Function Validate(paramNombreDirectorioString As String) As ResultadoValidacionPersonalizada
		DirectorioQueSeAnalizaString = paramNombreDirectorioString
		Return Validate()
	End Function
	''' <summary>
	''' Validates the directory's full path as a string; the DirectoryInfo passed in is not itself
	''' kept.
	''' </summary>
	Public Function Validate(paramNombreDirectorioFileInfo As System.IO.DirectoryInfo) As ResultadoValidacionPersonalizada
		Return Validate(paramNombreDirectorioFileInfo.FullName)
	End Function
	''' <summary>
	''' Runs the checks in a fixed order. An empty path or missing options returns at once, before
	''' the Try, with a single message; after that come existence, emptiness, read-only, hidden and
	''' system. resultado only ever moves from True to False, while tipoProblema keeps the kind of
	''' the last condition met. An invalid result can therefore carry a later tolerated kind rather
	''' than the one that failed.
	''' </summary>
	Public Function Validate() As ResultadoValidacionPersonalizada
		_ResultadoValidacion = New ResultadoValidacionPersonalizada()

		Dim resultado As Boolean = True
		Dim tipoProblema As TipoProblemaValidacionE = TipoProblemaValidacionE.None
		Dim mensajeCompuesto = String.Empty
		' Collects one line per condition met; the Finally block joins them into the final
		' message.
		Dim mensajesCompuesto As New List(Of String)

		If String.IsNullOrWhiteSpace(DirectorioQueSeAnalizaString) Then
			resultado = False
			tipoProblema = TipoProblemaValidacionE.ArgumentException
			mensajeCompuesto = ComponerMensajeParaErrorContent(resultado,
															  System.Reflection.MethodBase.GetCurrentMethod().Name,
															  tipoProblema,
															  "La cadena de entrada que debería contener un objeto [String], tiene un valor [Empty] o [WhiteSpace]")
			_ResultadoValidacion = New ResultadoValidacionPersonalizada(resultado, tipoProblema, mensajeCompuesto)
			Return _ResultadoValidacion
		End If
		'-
		If OpcionesDeBusqueda Is Nothing Then
			resultado = False
			tipoProblema = TipoProblemaValidacionE.ArgumentNullException
			mensajeCompuesto = ComponerMensajeParaErrorContent(resultado,
															  System.Reflection.MethodBase.GetCurrentMethod().Name,
															  tipoProblema,
															  "El objeto que contiene las opciones de búsqueda, tiene un valor [NULL]")
			_ResultadoValidacion = New ResultadoValidacionPersonalizada(resultado, tipoProblema, mensajeCompuesto)
			Return _ResultadoValidacion
		End If
		'-
		Try
			' Creating the DirectoryInfo and reading its contents and attributes can throw; the
			' Catch blocks below turn each exception into an invalid result.
			Dim oDirectoryInfo = New System.IO.DirectoryInfo(DirectorioQueSeAnalizaString)
			If Not oDirectoryInfo.Exists Then
				'- - - - -
				tipoProblema = TipoProblemaValidacionE.DirectoryNotFoundException
				' A missing directory ends the checks either way: when it is not allowed, GoTo
				' Salir leaves the Try, and the Finally block still builds the result before the
				' return.
				If Not OpcionesDeBusqueda.PermitirDirectoriosQueNoExistenEnDisco Then
					resultado = False
					mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, DirectorioQueSeAnalizaString, tipoProblema, "ERROR - El directorio no existe en el disco")
					mensajesCompuesto.Add(mensajeCompuesto)
					GoTo Salir
				Else
					mensajeCompuesto = ComponerMensajeParaErrorContent(True, DirectorioQueSeAnalizaString, tipoProblema, "OBSERVACION - Se permiten nombres de directorio que no existen en disco, pero este directorio no existe en el disco")
					mensajesCompuesto.Add(mensajeCompuesto)
					' A folder that is not on disk has no content or attributes to check. As with files,
					' the result stays valid with the DirectoryNotFoundException kind.
					Exit Try
				End If
			End If
			'- - - - -
			If oDirectoryInfo.GetDirectories.Count = 0 AndAlso oDirectoryInfo.GetFiles.Count = 0 Then
				'- - - - -
				tipoProblema = TipoProblemaValidacionE.DirectoryEmpty
				' Empty means no subdirectories and no files at the top level; nested content is
				' not examined.
				If Not OpcionesDeBusqueda.PermitirDirectoriosVacios Then
					resultado = False
					mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, DirectorioQueSeAnalizaString, tipoProblema, "ERROR - El directorio esta vacío")
					mensajesCompuesto.Add(mensajeCompuesto)
				Else
					mensajeCompuesto = ComponerMensajeParaErrorContent(True, DirectorioQueSeAnalizaString, tipoProblema, "OBSERVACION - Se permiten directorios vacíos, pero este directorio esta vacío")
					mensajesCompuesto.Add(mensajeCompuesto)
				End If
			End If
			'- - - - -
			If (oDirectoryInfo.Attributes And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
				'- - - - -
				tipoProblema = TipoProblemaValidacionE.DirectoryReadOnly
				' Read-only is tested on the directory's own attribute flags only.
				If Not OpcionesDeBusqueda.PermitirDirectoriosReadOnly Then
					resultado = False
					mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, DirectorioQueSeAnalizaString, tipoProblema, "ERROR - El directorio es ReadOnly")
					mensajesCompuesto.Add(mensajeCompuesto)
				Else
					mensajeCompuesto = ComponerMensajeParaErrorContent(True, DirectorioQueSeAnalizaString, tipoProblema, "OBSERVACION - Se permiten usar directorios ReadOnly, pero el directorio es ReadOnly")
					mensajesCompuesto.Add(mensajeCompuesto)
				End If
			End If
			'- - - - -
			Dim directorioOcultoYDeSistema As Boolean = False
			' Hidden directories split two ways: Hidden plus System is treated as a possible drive
			' root, while Hidden alone is governed by PermitirDirectoriosOcultos.
			If (oDirectoryInfo.Attributes And System.IO.FileAttributes.Hidden) = System.IO.FileAttributes.Hidden Then
				'- - - - -
				tipoProblema = TipoProblemaValidacionE.DirectorySystem
				'- - - - -
				If (oDirectoryInfo.Attributes And System.IO.FileAttributes.System) = System.IO.FileAttributes.System Then
					' - - - - - -
					' Es un directorio oculto y de sistema (suelen ser directorios raíz de unidades: C:\, D:\....
					directorioOcultoYDeSistema = True
					' The path passes only when the options allow drive roots and the upper-cased
					' drive name equals the upper-cased path, so any other hidden system directory
					' is rejected even with that option set.
					Dim dic As New System.IO.DriveInfo(DirectorioQueSeAnalizaString)
					'' Es critero de valor true, siempre que sea True para permitir exploraciones de los directorios raizes de las unidades.
					If OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades AndAlso
				   	 String.Equals(dic.Name.ToUpper, DirectorioQueSeAnalizaString.ToUpper) Then
						mensajeCompuesto = ComponerMensajeParaErrorContent(True, DirectorioQueSeAnalizaString, tipoProblema, "Se permite la exploración de directorio raíz de unidades (Hidden + System)")
						mensajesCompuesto.Add(mensajeCompuesto)
					Else
						resultado = False
						mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, DirectorioQueSeAnalizaString, tipoProblema, "No se permite la exploración de directorios de sistema ")
						mensajesCompuesto.Add(mensajeCompuesto)
					End If
					' - - - - - - 
				Else
					' - - - - - - 
					tipoProblema = TipoProblemaValidacionE.DirectoryHidden
					If Not OpcionesDeBusqueda.PermitirDirectoriosOcultos Then
						resultado = False
						mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, DirectorioQueSeAnalizaString, tipoProblema, "ERROR - El directorio es oculto (Hidden)")
						mensajesCompuesto.Add(mensajeCompuesto)
					Else
						mensajeCompuesto = ComponerMensajeParaErrorContent(True, DirectorioQueSeAnalizaString, tipoProblema, "OBSERVACION - Se permiten directorios ocultos, y El directorio es oculto (Hidden)")
						mensajesCompuesto.Add(mensajeCompuesto)
					End If
					' - - - - - - 
				End If
				' - - - - - -
			End If
			' Skipped when the Hidden plus System branch has already judged the directory, so the
			' System flag is not evaluated twice.
			If Not directorioOcultoYDeSistema Then
				' Reached for directories with the System flag but not Hidden; it uses the same
				' drive-name comparison and rejects the directory whenever drive roots are not
				' allowed.
				If (oDirectoryInfo.Attributes And System.IO.FileAttributes.System) = System.IO.FileAttributes.System Then
					''Los directorios de sistema son ocultos....
					tipoProblema = TipoProblemaValidacionE.DirectorySystem
					'' Es critero de valor true, siempre que sea True para permitir exploraciones en los directorios raizes de las unidades. 
					If OpcionesDeBusqueda.PermitirDirectoriosRaizDeUnidades Then
						Dim dir As New System.IO.DriveInfo(DirectorioQueSeAnalizaString)
						If String.Equals(dir.Name.ToUpper, DirectorioQueSeAnalizaString.ToUpper) Then
							mensajeCompuesto = ComponerMensajeParaErrorContent(True, DirectorioQueSeAnalizaString, tipoProblema, "Se permite la exploración de directorio raíz de unidades")
							mensajesCompuesto.Add(mensajeCompuesto)
						Else
							resultado = False
							mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, DirectorioQueSeAnalizaString, tipoProblema, "No se permite la exploración de directorio raíz de unidades ERROR - El directorio es oculto (Hidden)")
							mensajesCompuesto.Add(mensajeCompuesto)
						End If
					Else
						resultado = False
						mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, DirectorioQueSeAnalizaString, tipoProblema, "No se permite la exploración de directorio de sistema")
						mensajesCompuesto.Add(mensajeCompuesto)
					End If
				End If
			End If
			'- - - - - - - - - - -
			If resultado Then
				' Only a fully valid run records the DirectoryInfo and resets the kind to None, so
				' tolerated observations stay in the message but not in the kind.
				_DirectorioQueSeAnalizaDI = oDirectoryInfo
				tipoProblema = TipoProblemaValidacionE.None
				' Passing Nothing as the description leaves only the flag and directory name on
				' this closing line.
				mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, DirectorioQueSeAnalizaString, tipoProblema, Nothing)
				mensajesCompuesto.Add(mensajeCompuesto)
			End If
		Catch aEx As ArgumentNullException
			' ArgumentNullException is caught ahead of ArgumentException because it derives from
			' it; in the other order this clause would never be reached.
			resultado = False
			tipoProblema = TipoProblemaValidacionE.ArgumentNullException
			' The two argument clauses put the method name in the message instead of the path.
			mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, System.Reflection.MethodBase.GetCurrentMethod().Name, tipoProblema, "ERROR - La cadena de entrada tiene un valor [Nothing]")
			mensajesCompuesto.Add(mensajeCompuesto)
		Catch aEx As ArgumentException
			resultado = False
			tipoProblema = TipoProblemaValidacionE.ArgumentException
			mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, System.Reflection.MethodBase.GetCurrentMethod().Name, tipoProblema, "ERROR - La cadena de entrada tiene un valor [Empty] o [WhiteSpace]")
			mensajesCompuesto.Add(mensajeCompuesto)
		Catch aEx As UnauthorizedAccessException
			resultado = False
			tipoProblema = TipoProblemaValidacionE.UnauthorizedAccessException
			' From here on each clause appends the exception's own text after a fixed description.
			mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, DirectorioQueSeAnalizaString, tipoProblema, "Acceso a FileName denegado " & aEx.Message)
			mensajesCompuesto.Add(mensajeCompuesto)
		Catch aEx As Security.SecurityException
			resultado = False
			tipoProblema = TipoProblemaValidacionE.SecurityException
			mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, DirectorioQueSeAnalizaString, tipoProblema, "El llamador no dispone del permiso requerido " & aEx.Message)
			mensajesCompuesto.Add(mensajeCompuesto)
		Catch aEx As System.IO.PathTooLongException
			' PathTooLongException derives from IOException, so it must stay above that clause to
			' get its own kind.
			resultado = False
			tipoProblema = TipoProblemaValidacionE.PathTooLongException
			mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, DirectorioQueSeAnalizaString, tipoProblema, "Ruta demasiado larga " & aEx.Message)
			mensajesCompuesto.Add(mensajeCompuesto)
		Catch aEx As System.IO.IOException
			resultado = False
			tipoProblema = TipoProblemaValidacionE.IOException
			mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, DirectorioQueSeAnalizaString, tipoProblema, "Error no determinado de entrada / salida " & aEx.Message)
			mensajesCompuesto.Add(mensajeCompuesto)
		Catch aEx As NotSupportedException
			resultado = False
			tipoProblema = TipoProblemaValidacionE.NotSupportedException
			mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, DirectorioQueSeAnalizaString, tipoProblema, "FileName con cráteres extraños " & aEx.Message)
			mensajesCompuesto.Add(mensajeCompuesto)
		Catch aEx As Exception
			' The general Exception clause comes last so that every more specific clause above is
			' tried first.
			resultado = False
			tipoProblema = TipoProblemaValidacionE.Exception
			mensajeCompuesto = ComponerMensajeParaErrorContent(resultado, DirectorioQueSeAnalizaString, tipoProblema, "Error indeterminado " & aEx.Message)
			mensajesCompuesto.Add(mensajeCompuesto)
		Finally
			' Runs on every exit from the Try, including Exit Try, GoTo Salir and each Catch, so
			' the stored result always reflects the collected lines.
			Dim contador = 0
			Using strWriterDatos As New System.IO.StringWriter
				For Each mensajeStringIteracion In mensajesCompuesto
					' A line break goes between messages and never before the first, so three
					' messages give two breaks.
					If contador > 0 Then strWriterDatos.WriteLine()
					strWriterDatos.Write(mensajeStringIteracion)
					contador += 1
				Next
				strWriterDatos.Flush()
				mensajeCompuesto = strWriterDatos.ToString
			End Using
			' Removes the last two characters when the joined text ends with Environment.NewLine;
			' the loop adds no break after the last message.
			If mensajeCompuesto.EndsWith(Environment.NewLine) Then
				mensajeCompuesto = mensajeCompuesto.Remove(mensajeCompuesto.Length - 2)
			End If
			' resultado is False if any check failed, and tipoProblema is the last kind recorded.
			_ResultadoValidacion = New ResultadoValidacionPersonalizada(resultado, tipoProblema, mensajeCompuesto)
		End Try
' Reached by the GoTo after the Finally has set the result, and by normal fall-through; the early
' returns above the Try never get here.
Salir:
		Return _ResultadoValidacion
	End Function
#Region "Minimo"

	''' <summary>
	''' Set at the start of disposing so that repeated Dispose calls return at once.
	''' </summary>
	Private campoDisposedValue As Boolean

	Public ReadOnly Property IsDisposed As Boolean
		Get
			Return campoDisposedValue
		End Get
	End Property

	''' <summary>
	''' When called with True it also releases the result, the DirectoryInfo and the options; the
	''' path string is cleared in both cases.
	''' </summary>
	Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
		If campoDisposedValue Then Return ' Me Salgo si ya se ha liberado o bien se esta liberando
		'Nota: Me marco como liberados
		campoDisposedValue = True
		If paramQuienMeLLama Then
			'Libero (elimino) mis managed resources
			If ResultadoValidacion IsNot Nothing Then _ResultadoValidacion = Nothing
			If OpcionesDeBusqueda IsNot Nothing Then
				' The options object is disposed here, so any other code holding the same instance
				' will find it disposed afterwards.
				OpcionesDeBusqueda.Dispose()
				OpcionesDeBusqueda = Nothing
			End If
			If DirectorioQueSeAnalizaDI IsNot Nothing Then _DirectorioQueSeAnalizaDI = Nothing
		End If
		DirectorioQueSeAnalizaString = Nothing
	End Sub

	' Visual Basic agrega este código para implementar correctamente el modelo descartable.
	Public Sub Dispose() Implements IDisposable.Dispose
		' No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
		Me.Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region
End Class
End Namespace

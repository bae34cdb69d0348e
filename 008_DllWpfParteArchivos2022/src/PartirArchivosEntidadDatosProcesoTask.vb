' Holds the settings for cutting one existing file into parts: the output directory, the source
' file, the requested part size in bytes, two option flags, and an optional progress reporter and
' cancellation token. The constructors first call Reset to clear everything and then set the three
' basic values. CargarValoresOpcionales adds the optional values after construction. Validate
' passes the whole object to PartirArchivosEntidadTaskRule, which checks the disk and the sizes
' and puts ToInforme's report into its failure message. Dispose drops the references and resets
' the values, and it does this only once.
Option Explicit On
Option Strict On
Option Infer On

Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls.ValidationResult
Imports Dll_Wpf_UC_Libreria_2020.Util.Numeros
Imports System.Threading

Public Class PartirArchivosEntidadDatosProcesoTask
	Implements IDisposable

	Public Property DirectorioConLosFicherosMultipartDI() As DirectoryInfo

	Public Property NombreFicheroOriginalFI As FileInfo

	''' <summary>
	''' To pass Validate, this must be above zero and strictly below the source file's length; Reset
	''' leaves it at 0.
	''' </summary>
	Public Property TamañoDeUnaParteSolicitadoPorElClienteEnBytes As Long

	Public Property SeEscribeElLog As Boolean
	Public Property SeCalculaElValorHashFicheroOriginal As Boolean

	Public Property Progress As IProgress(Of PorcentajeRealizadoEventArgs)
	Public Property TokenCancelacion As CancellationToken

	''' <summary>
	''' Sets the optional values apart from the constructors, so it is called after construction. If
	''' the token is omitted, the default token is kept, and ToInforme reports it as not defined; a
	''' Nothing progress reporter is also accepted.
	''' </summary>
	Public Sub CargarValoresOpcionales(ByVal paramSeEscribeElLog As Boolean, ByVal paramSeCalculaElValorHashFicheroOriginal As Boolean,
																		 Optional paramProgress As IProgress(Of PorcentajeRealizadoEventArgs) = Nothing,
																		Optional ByVal paramTokenCancelacion As CancellationToken = Nothing)

		Me.SeEscribeElLog = paramSeEscribeElLog
		Me.SeCalculaElValorHashFicheroOriginal = paramSeCalculaElValorHashFicheroOriginal

		Me.Progress = paramProgress
		Me.TokenCancelacion = paramTokenCancelacion
	End Sub

	''' <summary>
	''' Every public constructor chains here first, so each instance starts from the cleared state
	''' that Reset sets before the basic values are assigned.
	''' </summary>
	Protected Sub New()
		Call Reset()
	End Sub

	Public Sub New(ByVal paramRutaSalidaDI As DirectoryInfo,
								 ByVal paramNombreFicheroOriginalFI As FileInfo,
								 ByVal paramTamañoEnBytesDeCadaParte As Long)

		Me.New()
		Me.DirectorioConLosFicherosMultipartDI = paramRutaSalidaDI
		Me.NombreFicheroOriginalFI = paramNombreFicheroOriginalFI
		Me.TamañoDeUnaParteSolicitadoPorElClienteEnBytes = paramTamañoEnBytesDeCadaParte

	End Sub

	''' <summary>
	''' Copies only the three basic values; the flags, Progress and TokenCancelacion keep Reset's
	''' defaults. New DirectoryInfo and FileInfo objects are built from the paths, so the copy has
	''' its own info objects. The source must have both paths set, or reading FullName throws.
	''' </summary>
	Public Sub New(ByVal paramObjPartirArchivosEntidadTask As PartirArchivosEntidadDatosProcesoTask)
		Me.New()

		Me.DirectorioConLosFicherosMultipartDI = New DirectoryInfo(paramObjPartirArchivosEntidadTask.DirectorioConLosFicherosMultipartDI.FullName)
		Me.NombreFicheroOriginalFI = New FileInfo(paramObjPartirArchivosEntidadTask.NombreFicheroOriginalFI.FullName)
		Me.TamañoDeUnaParteSolicitadoPorElClienteEnBytes = paramObjPartirArchivosEntidadTask.TamañoDeUnaParteSolicitadoPorElClienteEnBytes

	End Sub

	''' <summary>
	''' Assigning Nothing gives each value its type default: null references, 0 for the size, False
	''' for both flags and the default cancellation token.
	''' </summary>
	Public Sub Reset()
		Me.DirectorioConLosFicherosMultipartDI = Nothing

		Me.NombreFicheroOriginalFI = Nothing
		Me.TamañoDeUnaParteSolicitadoPorElClienteEnBytes = Nothing
		Me.SeEscribeElLog = Nothing
		Me.SeCalculaElValorHashFicheroOriginal = Nothing
		Me.Progress = Nothing
		Me.TokenCancelacion = Nothing
	End Sub

	Public Function ToInforme() As String
		Const cMaxLet As Integer = 29
		' The label is padded with dots to 29 characters and left-aligned, and the value is
		' right-aligned in 15 characters with N0 grouping. For example, a length of 1048576 prints
		' as 1,048,576 in a culture that groups with commas, while string and Boolean values
		' ignore N0.
		Dim sDato As String = " - {0,-" & cMaxLet.ToString & "} : [{1,15:N0}]"

		Using sw As New StringWriter(CultureInfo.CurrentCulture)
			sw.WriteLine("----")
			sw.WriteLine("Clase [{0}]", System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)

			sw.WriteLine(" - ---- Datos Básicos")
			If (Me.DirectorioConLosFicherosMultipartDI Is Nothing) Then
				sw.WriteLine(sDato, "Ruta de salida ".PadRight(cMaxLet, "."c), "Problema - tiene un valor NULL")
			Else
				sw.WriteLine(sDato, "Ruta de salida ".PadRight(cMaxLet, "."c), Me.DirectorioConLosFicherosMultipartDI.FullName)
			End If

			If (Me.NombreFicheroOriginalFI Is Nothing) Then
				sw.WriteLine(sDato, "Fichero original ".PadRight(cMaxLet, "."c), "Problema - tiene un valor NULL")
			Else
				sw.WriteLine(sDato, "Fichero original ".PadRight(cMaxLet, "."c), Me.NombreFicheroOriginalFI.FullName)
				If (Me.NombreFicheroOriginalFI.Exists) Then
					sw.WriteLine(sDato, "Fichero original (Bytes) ".PadRight(cMaxLet, "."c), Me.NombreFicheroOriginalFI.Length)
				Else
					sw.WriteLine(sDato, "Fichero original (Bytes) ".PadRight(cMaxLet, "."c), "Problema - el fichero no existe")
				End If
			End If

			If (Me.TamañoDeUnaParteSolicitadoPorElClienteEnBytes <= 0) Then
				sw.WriteLine(sDato, "Problema - Tamaño de cada parte solicitado por el cliente - Tiene un valor CERO ", 0)
			Else
				sw.WriteLine(sDato, "Tamaño de cada parte ".PadRight(cMaxLet, "."c), Me.TamañoDeUnaParteSolicitadoPorElClienteEnBytes)
			End If

			sw.WriteLine(" - ---- Datos opcionales")
			sw.WriteLine(sDato, "Se escribe el Log ".PadRight(cMaxLet, "."c), Me.SeEscribeElLog)
			sw.WriteLine(sDato, "Se calcula Hash MD5 ".PadRight(cMaxLet, "."c), Me.SeCalculaElValorHashFicheroOriginal)

			If (Me.Progress Is Nothing) Then
				sw.WriteLine(sDato, "Progress ".PadRight(cMaxLet, "."c), "No esta definido. Se permiten valores NULL. (Tiene un valor NULL)")
			Else
				sw.WriteLine(sDato, "Progress ".PadRight(cMaxLet, "."c), "Tiene valor. Posiblemente se use con un TASK")
			End If
			' Compares with the default token, so a token passed explicitly as
			' CancellationToken.None is also reported as not defined.
			If (Me.TokenCancelacion = Nothing) Then
				sw.WriteLine(sDato, "TokenCancelacion ".PadRight(cMaxLet, "."c), "No esta definido. Se permiten valores NULL. (Tiene un valor NULL)")
			Else
				sw.WriteLine(sDato, "TokenCancelacion ".PadRight(cMaxLet, "."c), "Tiene valor. Posiblemente se use con un TASK")
			End If

			sw.Flush()

			Return sw.ToString
		End Using

	End Function

	''' <summary>
	''' Delegates every check to the rule class using the current culture; the initial True result
	''' is always replaced by the rule's result.
	''' </summary>
	Public Function Validate() As System.Windows.Controls.ValidationResult
		Dim oResultadoModelRule As New System.Windows.Controls.ValidationResult(True, Nothing)

		Using oTaskRule As New PartirArchivosEntidadTaskRule
			oResultadoModelRule = oTaskRule.Validate(Me, CultureInfo.CurrentCulture)
		End Using

		Return oResultadoModelRule

	End Function

	''' <summary>
	''' Reruns the full validation, including the disk checks, on every read.
	''' </summary>
	Public ReadOnly Property IsValid() As Boolean
		Get
			Return Me.Validate.IsValid
		End Get
	End Property

#Region "IDisposable Support"
	Private campoDisposedValue As Boolean

	Public ReadOnly Property IsDisposed As Boolean
		Get
			Return campoDisposedValue
		End Get
	End Property

	Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
		If campoDisposedValue Then
			' Deja de hacerlo porque el objeto no existe en la memoria
			Exit Sub
		End If

		' The flag is set before anything else, so a repeated Dispose call returns at the check
		' above.
		If paramQuienMeLLama = True Then
			' Evita (de forma severa) el problema de la doble liberación de recursos
			'-----
			campoDisposedValue = True

			' Libera TUS recursos no administrados de forma sincronizada
			Call LiberarRecursosNoAdministrados()

			'------
			If paramQuienMeLLama Then
				' Libera los recursos que se usan en esta clase
				' y que en ella se han creado
				' con el fin de garantizar que no quede basura

				If (Me.DirectorioConLosFicherosMultipartDI IsNot Nothing) Then
					Me.DirectorioConLosFicherosMultipartDI = Nothing
				End If
				If (Me.NombreFicheroOriginalFI IsNot Nothing) Then
					Me.NombreFicheroOriginalFI = Nothing
				End If

				If (Me.Progress IsNot Nothing) Then
					Me.Progress = Nothing
				End If

				If (Me.TokenCancelacion <> Nothing) Then
					Me.TokenCancelacion = Nothing
				End If

			End If

			Me.TamañoDeUnaParteSolicitadoPorElClienteEnBytes = Nothing

			Me.SeEscribeElLog = False
			Me.SeCalculaElValorHashFicheroOriginal = False

			'------
		Else ' Alguien nos mando a hacer laxoq ue se tercia....
			' Libera TUS recursos no administrados aquí, si llamas a otros objetos
			' libéralos en tu método Dispose
			Call LiberarRecursosNoAdministrados()
		End If

	End Sub

	Private Sub LiberarRecursosNoAdministrados()
	End Sub

	''' <summary>
	''' Suppresses finalization because Dispose(True) has already cleared the state.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose

		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region

End Class

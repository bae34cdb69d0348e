Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows.Controls

''' <summary>
''' Serializable data object with three string values. Every factory, constructor and copy method
''' moves exactly these three properties, so a new property must be added to Create, the
''' constructors, FromClone and ToClone.
''' </summary>
<Serializable>
Friend Class Borrar2021
	Implements IDisposable

	Public Property NombreCampo As String
	Public Property ApellidosCampo As String
	Public Property EmailCampo As String

	''' <summary>
	''' Protected, so only this class and derived classes can build an empty instance; outside code
	''' goes through CreateNew or Create.
	''' </summary>
	Protected Sub New()
		' Evito el intento de crear el objeto con el operador New
		' desde cualquier código externo a esta clase
	End Sub

	''' <summary>
	''' Devuelve una nueva instancia de la clase-objeto Borrar2021
	''' </summary>
	Public Shared Function CreateNew() As Borrar2021
		Return New Borrar2021
	End Function

	''' <summary>
	''' Devuelve una nueva instancia de la clase-objeto Borrar2021
	''' </summary>
	Public Shared Function Create(paramNombre As String, paramApellidos As String, paramEmail As String) As Borrar2021
		Return New Borrar2021() With {
			.NombreCampo = paramNombre,
			.ApellidosCampo = paramApellidos,
			.EmailCampo = paramEmail
		}
	End Function

	''' <summary>
	''' Devuelve una nueva instancia de la clase-objeto Borrar2021
	''' </summary>
	Public Sub New(paramNombre As String, paramApellidos As String, paramEmail As String)
		Me.NombreCampo = paramNombre
		Me.ApellidosCampo = paramApellidos
		Me.EmailCampo = paramEmail
	End Sub

	''' <summary>
	''' Devuelve una nueva instancia de la clase-objeto Borrar2021
	''' </summary>
	Public Sub New(paramObjetoBorrar2021 As Borrar2021)
		' The copy is done by FromClone, so a Nothing argument raises NullReferenceException here.
		Me.FromClone(paramObjetoBorrar2021)
	End Sub

	''' <summary>
	''' Devuelve una nueva instancia de la clase-objeto Borrar2021
	''' </summary>
	Public Shared Function Create(paramObjetoBorrar2021 As Borrar2021) As Borrar2021
		' A Nothing source gives an empty instance instead of an exception, unlike the copy
		' constructor.
		If paramObjetoBorrar2021 Is Nothing Then
			Return CreateNew()
		Else
			Return New Borrar2021(paramObjetoBorrar2021)
		End If
	End Function

	''' <summary>
	''' Sobrecargar en una clase derivada para copiar
	''' valores de propiedades de otra instancia
	''' </summary>
	Public Sub FromVO(paramBorrar2021 As Borrar2021)
		Me.FromClone(paramBorrar2021)
	End Sub

	''' <summary>
	''' Sobrecargar en una clase derivada para copiar
	''' valores de propiedades de otra instancia
	''' </summary>
	Public Sub FromClone(paramObjetoBorrar2021 As Borrar2021)
		' The argument must not be Nothing. Strings cannot change, so sharing the references gives
		' an independent copy.
		Me.NombreCampo = paramObjetoBorrar2021.NombreCampo
		Me.ApellidosCampo = paramObjetoBorrar2021.ApellidosCampo
		Me.EmailCampo = paramObjetoBorrar2021.EmailCampo

	End Sub

	''' <summary>
	''' Creamos una copia funcional de este objeto
	''' </summary>
	Public Function ToClone() As Borrar2021
		' The Protected constructor can be used here because the call is inside the class.
		Dim resultado As New Borrar2021
		resultado.NombreCampo = Me.NombreCampo
		resultado.ApellidosCampo = Me.ApellidosCampo
		resultado.EmailCampo = Me.EmailCampo

		Return resultado
	End Function

	''' <summary>
	''' A partir de los valores de las propiedades
	''' del objeto actual, crea y devuelve un nuevo objeto.
	''' </summary>
	Public Function ToVO() As Borrar2021
		' Same result as ToClone.
		Return Me.ToClone
	End Function

#Region " Validar objeto con el estándar "

	''' <summary>
	''' Solamente valida las reglas de validación del estándar
	''' </summary>
	Friend Function Validate() As ValidationResult

		' This value is always replaced by the validator's result.
		Dim resultado As New ValidationResult(True, Nothing)

		' Crear el validador. Usar USING para usar
		' patrón de liberación de recursos
		Using miValidador As New Borrar2021ValidationRule
			' Compruebo si son válidos los datos de campos
			' con respecto a las reglas que ellos mismos contienen
			resultado = miValidador.Validate(Me, CultureInfo.CurrentCulture)
		End Using

		Return resultado
	End Function

	''' <summary>
	''' Esta propiedad (solo lectura) indica si el objeto
	''' es válido con respecto a las reglas de validación
	''' </summary>
	Public ReadOnly Property IsValid As Boolean
		Get
			' Each read creates, uses and disposes a new validator. The rule checks only that the
			' value is a non-Nothing Borrar2021, so the field contents do not affect the result.
			Return Me.Validate.IsValid
		End Get
	End Property

#End Region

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
		' Only the first call with True marks the object disposed. A call with False runs the
		' release but leaves IsDisposed False.
		If Not Me.campoDisposedValue Then
			If ParamQuienMeLLama Then
				Me.campoDisposedValue = True
				Me.LiberarRecursosNoAdministrados()
			Else
				Me.LiberarRecursosNoAdministrados()
			End If
		End If
	End Sub

	''' <summary>
	''' Libera objetos de tipo archivo que podrían quedar abiertos
	''' o conexiones con Bases de Datos
	''' </summary>
	Private Sub LiberarRecursosNoAdministrados()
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

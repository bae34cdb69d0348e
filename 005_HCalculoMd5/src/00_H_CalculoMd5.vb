''' <summary>
''' Personalizaciones en la capa de Modelo de la Dll
''' </summary>
''' <remarks>
''' </remarks>
Public MustInherit Class ModeloVistaBase
	Inherits Dll_Wpf_UC_Libreria_2020.Util.Interfaces.ImplementacionINotifyDataErrorInfo

#Region "Recursos del Modelo"

#Region "Implementación de Dispose"

	' Patrón de diseño desechable implementado. 
	Private _disposedValue As Boolean

#End Region

#End Region

#Region "Constructores"


#End Region

#Region "Propiedaddes"


#End Region

#Region "Métodos públicos"


#End Region

#Region "Métodos protegidos"


#End Region

#Region "Métodos privados"


#End Region

#Region "Métodos funciones"


#End Region

#Region "Implementación de Dispose"

	''' <summary>
	''' Parte del patrón de diseño desechable implementado.
	''' </summary>
	''' <remarks>
	''' </remarks>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' The flag is set before the base call, so a second Dispose call, or one made during the
		' base call, does nothing.
		If Not Me._disposedValue Then
			Me._disposedValue = True
			If disposing Then
			End If
			MyBase.Dispose(True)
		End If
	End Sub

#End Region

End Class

#Region "Error del Modelo"

''' <summary>
''' Error en la capa Modelo
''' </summary>
<Serializable()>
Public Class ModeloVistaException
	Inherits Exception

#Region "Constructores"

	''' <summary>
	''' Constructor de la clase
	''' </summary>
	''' <param name="message"></param>
	''' <remarks></remarks>
	Protected Sub New(ByVal message As String)
		MyBase.New(message)
		' This runs after the base constructor, so a null, empty or whitespace-only message throws
		' ArgumentNullException even when the value is not null.
		If String.IsNullOrWhiteSpace(message) Then Throw New ArgumentNullException("message")
	End Sub

	''' <summary>
	''' Constructor de la clase
	''' </summary>
	''' <remarks></remarks>
	Protected Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Constructor de la clase
	''' </summary>
	''' <param name="innerException"></param>
	''' <remarks></remarks>
	Protected Sub New(ByVal innerException As Exception)
		' With a null message, Exception supplies its own default text, so only the inner
		' exception carries the detail.
		MyBase.New(Nothing, innerException)
		If innerException Is Nothing Then Throw New ArgumentNullException("inner")
	End Sub

	''' <summary>
	''' Constructor de la clase
	''' </summary>
	''' <param name="message"></param>
	''' <param name="innerException"></param>
	''' <remarks></remarks>
	Protected Sub New(ByVal message As String,
					  ByVal innerException As Exception)
		MyBase.New(message, innerException)
		If String.IsNullOrWhiteSpace(message) Then Throw New ArgumentNullException("message")
		' Both checks must pass. A valid message still fails when the inner exception is missing.
		If innerException Is Nothing Then Throw New ArgumentNullException("inner")
	End Sub

	''' <summary>
	''' Constructor de la clase
	''' </summary>
	''' <remarks></remarks>
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo,
					  ByVal context As System.Runtime.Serialization.StreamingContext)
		' The Serializable attribute needs this constructor to rebuild the exception during
		' deserialization.
		MyBase.New(info, context)
	End Sub

#End Region

End Class

#End Region

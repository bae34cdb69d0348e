Namespace Util.IO
''' <summary>
''' Exception for load and save failures whose public constructors check their input: a message must
''' not be null or blank and an inner exception must not be Nothing, otherwise ArgumentException is
''' thrown after the base constructor has run. WpfShowFileDialog wraps errors that have no inner
''' exception in it.
''' </summary>
<Serializable()>
Public Class LoadSaveException
    Inherits Exception
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
        If String.IsNullOrWhiteSpace(message) Then
            Throw New ArgumentException("Falta un mensaje describiendo el error", NameOf(message))
        End If
    End Sub
    ''' <summary>
    ''' The base message is taken from the inner exception, so it matches the wrapped error's text.
    ''' </summary>
    Public Sub New(innerException As Exception)
        MyBase.New(If(innerException IsNot Nothing, innerException.Message, Nothing), innerException)
        If innerException Is Nothing Then
            Throw New ArgumentException("Falta el objeto 'Exception' que contiene el error", innerException)
        End If
    End Sub
    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
        If String.IsNullOrWhiteSpace(message) Then
            Throw New ArgumentException("Falta un mensaje describiendo el error", NameOf(message))
        End If

        If innerException Is Nothing Then
            Throw New ArgumentException("Falta el objeto 'Exception' que contiene el error", innerException)
        End If
    End Sub
    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
End Namespace

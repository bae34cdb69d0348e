' Declares CRUDException, an exception whose constructors that take a message or an inner
' exception throw ArgumentException when the message is blank or the inner exception is missing.
Namespace LayerAccesoDatos
<Serializable>
Public Class CRUDException
    Inherits Exception

    Public Sub New()
        MyBase.New()

    End Sub

    Public Sub New(message As String)
        MyBase.New(message)

        ' The check runs after the base constructor, so the caller gets an ArgumentException
        ' instead of a CRUDException whose message is empty or whitespace.
        If String.IsNullOrWhiteSpace(message) Then Throw New ArgumentException("Falta un mensaje describiendo el error", NameOf(message))

    End Sub

    Public Sub New(innerException As Exception)
        ' Takes the message from the inner exception; the If guard keeps a Nothing argument from
        ' failing here, so the check below can throw instead.
        MyBase.New(If(innerException IsNot Nothing, innerException.Message, Nothing), innerException)

        If innerException Is Nothing Then Throw New ArgumentException("Falta el objeto 'Exception' que contiene el error", innerException)

    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)

        If String.IsNullOrWhiteSpace(message) Then Throw New ArgumentException("Falta un mensaje describiendo el error", NameOf(message))
        If innerException Is Nothing Then Throw New ArgumentException("Falta el objeto 'Exception' que contiene el error", innerException)

    End Sub


    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub



End Class
End Namespace

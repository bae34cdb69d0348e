''' <summary>
''' Serializable exception base whose constructors are all Protected, so it is created only through
''' derived types. The constructors that take a message throw ArgumentNullException for a null,
''' empty or whitespace message. Those that take innerException throw for Nothing. These checks run
''' after MyBase.New, since that call must come first. The SerializationInfo constructor rebuilds
''' the exception when it is deserialized.
''' </summary>
<Serializable>
Public Class ModeloVistaException
    Inherits Exception

    Protected Sub New()
        MyBase.New()
    End Sub

    Protected Sub New(message As String)
        MyBase.New(message)

        'Miramos nuestros parámetros de entrada
        If String.IsNullOrWhiteSpace(message) Then
            Throw New ArgumentNullException(paramName:="message")
        End If

    End Sub

    Protected Sub New(innerException As Exception)
        MyBase.New(Nothing, innerException)

        'Miramos nuestros parámetros de entrada
        If innerException Is Nothing Then
            Throw New ArgumentNullException(paramName:="inner")
        End If

    End Sub

    Protected Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)

        'Miramos nuestros parámetros de entrada
        If String.IsNullOrWhiteSpace(message) Then
            Throw New ArgumentNullException(paramName:="message")
        End If

        'Miramos nuestros parámetros de entrada
        If innerException Is Nothing Then
            Throw New ArgumentNullException(paramName:="inner")
        End If

    End Sub

    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo,
                      context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class

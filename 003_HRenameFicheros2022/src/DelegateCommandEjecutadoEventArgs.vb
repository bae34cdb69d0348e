''' <summary>
''' Event data for a command run: the constructor stores the parameter and any exception. Both
''' fields are fixed from then on, because neither property has a setter. IsValid is True exactly
''' when the exception passed in was Nothing. Exception is typed as Object, so readers need a cast
''' to reach Exception members.
''' </summary>
Public Class DelegateCommandEjecutadoEventArgs
    Inherits EventArgs

    Private _ex As Exception = Nothing
    Private _parameter As Object = Nothing

    Public ReadOnly Property Exception As Object
        Get
            Return Me._ex
        End Get
    End Property

    Public ReadOnly Property Parameter As Object
        Get
            Return Me._parameter
        End Get
    End Property

    ''' <summary>
    ''' Propiedad que indica que al ejecucion fue correcta,
    ''' 'No lanzo excepciones'
    ''' </summary>
    ''' <value>True/ NoHayexcepciones, False/Existe excepcion</value>
    Public ReadOnly Property IsValid As Boolean
        Get
            If Me._ex Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Sub New(parameter As Object, ex As Exception)
        Me._ex = ex
        Me._parameter = parameter
    End Sub

End Class

Namespace Util.Command
    ' Esta clase sera utilizada pr todos los controles
    ' que lo necesiten para sus procedimientos internos
    ' El parametro de entrada [parameter] sera el mismo que tenga la propiedad
    ' [CommandParameter] de la propiedad dependencia que se le haya instanciado.
    Public Class DelegateCommandEjecutadoEventArgs
        Inherits EventArgs
#Region "Campos o Miembros Privados "

        Private ReadOnly _ex As Exception = Nothing
        Private ReadOnly _parameter As Object = Nothing
#End Region

#Region "Propiedades Publicas"
        ''' <summary>
        ''' Typed as Object although the field holds an Exception, so cast before reading exception
        ''' members.
        ''' </summary>
        Public ReadOnly Property Exception As Object
            Get
                Return _ex
            End Get
        End Property

        Public ReadOnly Property Parameter As Object
            Get
                Return _parameter
            End Get
        End Property

        ''' <summary>
        ''' True only when no exception was given; Parameter can be Nothing either way.
        ''' </summary>
        Public ReadOnly Property IsValid() As Boolean
            Get
                If _ex Is Nothing Then
                    Return True
                End If

                Return False

            End Get
        End Property

#End Region

#Region "Constructores"
        ''' <summary>
        ''' Both arguments may be Nothing; a Nothing exception marks a successful run.
        ''' </summary>
        Public Sub New(parameter As Object, ex As Exception)
            _ex = ex
            _parameter = parameter
        End Sub

#End Region

    End Class

End Namespace

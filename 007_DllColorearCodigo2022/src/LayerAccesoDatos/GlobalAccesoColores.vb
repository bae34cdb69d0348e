' Holds one shared colour-set instance, created on first read.
Namespace LayerAccesoDatos
    Public Class GlobalAccesoColores
        Private Shared campoColoresDisponibles As ColoresDisponiblesSingleton = Nothing
        <ComponentModel.Browsable(False)>
        Public Shared Property GlobalColoresDisponibles() As ColoresDisponiblesSingleton
            Get
                ' Setting the property to Nothing makes the next read call GetInstance again
                ' rather than return Nothing.
                If campoColoresDisponibles Is Nothing Then
                    campoColoresDisponibles = ColoresDisponiblesSingleton.GetInstance
                End If

                Return campoColoresDisponibles
            End Get
            Set(value As ColoresDisponiblesSingleton)
                campoColoresDisponibles = value
            End Set
        End Property
    End Class
End Namespace

Namespace LayerVistas
Public Class VentanaEsperaFacade

    Implements IDisposable

#Region "Miembros"
    ''' <summary>
    ''' Instancia de un objeto: WindowEspera
    ''' </summary>
    ''' <remarks></remarks>
    Private objEspera As WindowEspera
#End Region 'Miembros

    Sub New()
        objEspera = Nothing
    End Sub

    Public Sub VentanaEsperaShow()

        ' Only one waiting window exists at a time; showing again closes the previous one first.
        If objEspera IsNot Nothing Then
            VentanaEsperaClose()
        End If

        'Crear la Ventana de los datos
        objEspera = New WindowEspera()
        objEspera.Topmost = True

        objEspera.Show()
    End Sub
    Public Sub VentanaEsperaClose()
        If objEspera IsNot Nothing Then
            objEspera.Hide()
            objEspera.Close()
            objEspera.Dispose()
            objEspera = Nothing
        End If
    End Sub

#Region "IDisposable Support"
    Private campoDisposedValue As Boolean ' Para detectar llamadas redundantes

    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' The flag is set before cleanup, so repeated Dispose calls do nothing.
        If Not Me.campoDisposedValue Then
            Me.campoDisposedValue = True
            ' The window is closed only when Dispose(True) is called, which happens through the
            ' public Dispose.
            If paramQuienMeLLama Then
                Me.VentanaEsperaClose()
            End If
        End If
    End Sub

    ' Visual Basic agrega este código para implementar correctamente el modelo Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Ponga el código de limpieza en el Dispose(ByVal paramQuienMeLlama As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region 'IDisposable Support
End Class
End Namespace

Imports System.ComponentModel

Namespace Util.Interfaces

    ''' <summary>
    ''' Clase base de los modelos: implementa INotifyPropertyChanged y el patrón Dispose, para que
    ''' las clases derivadas liberen sus objetos sobrescribiendo Dispose(Boolean).
    ''' </summary>
    Public Class ImplementacionINotifyPropertyChanged
        Implements INotifyPropertyChanged, IDisposable

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#Region "IDisposableSupport"

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region
    End Class
End Namespace

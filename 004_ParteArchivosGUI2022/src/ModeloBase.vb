' Base model class over ImplementacionINotifyDataErrorInfo. The protected constructor allows only
' subclasses, and the Dispose override sets a flag so the base Dispose(True) runs once per
' instance.
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces

Public Class ModeloBase
    Inherits ImplementacionINotifyDataErrorInfo

    Protected Sub New()
    End Sub

#Region " IDisposable Support "
    ' Detectar llamadas redundantes
    Private _disposedValue As Boolean

    ' Elimina recursos administrados y no administrados
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then

            _disposedValue = True
            If disposing Then
            End If

            MyBase.Dispose(True)
        End If
    End Sub
#End Region

End Class

Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces
Namespace LayerModelo
''' <summary>
''' Created on 27 de JULIO de 2020
''' </summary>
''' <remarks>
''' Clase ImplementacionINotifyDataErrorInfo para heredar
''' </remarks>
Public Class ModeloBase
    Inherits ImplementacionINotifyDataErrorInfo

    ''' <summary>
    ''' Protected, so only derived classes can create instances.
    ''' </summary>
    Protected Sub New()
        MyBase.New()
    End Sub

#Region "IDisposable HeredaDeEsta"
    ' Para detectar llamadas redundantes
    Private _disposedValue As Boolean


    ''' <summary>
    ''' The flag makes the base Dispose run only once; the base is called with True whatever
    ''' disposing is.
    ''' </summary>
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
End Namespace

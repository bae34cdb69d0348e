' Abstract base for view models that extends ImplementacionINotifyDataErrorInfo, adding only a
' once-only guard around disposal.
Imports Dll_Wpf_UC_Libreria_2020.Util.Interfaces

Public MustInherit Class ModeloVistaBase
    Inherits ImplementacionINotifyDataErrorInfo

    Protected Sub New()
        MyBase.New()

    End Sub

#Region "IDisposable Support"
    Private _disposedValue As Boolean ' To detect redundant calls

    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me._disposedValue Then
            ' The flag is set first, so a repeated Dispose skips everything, and the base call
            ' always receives True.
            Me._disposedValue = True
            If disposing Then
            End If

            MyBase.Dispose(True)
        End If
    End Sub
#End Region


End Class

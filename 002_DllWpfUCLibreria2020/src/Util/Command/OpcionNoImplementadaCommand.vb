' Defines a placeholder command that is always enabled and, whatever its parameter, shows an
' information message box saying the option is not implemented.
Imports System.Windows

Namespace Util.Command
Public NotInheritable Class OpcionNoImplementadaCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()
        Me._executeAction = AddressOf CmdExecute
        Me._canExecuteAction = AddressOf CmdCanExecute
        Me.ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        Me.ComandoDescripcion = "Opción No Implementada"
        ' Unlike the edit commands, this one sets no KeyGesture and no TextoParaInterfazUsuario.
        Me.DispararEventosExecuterStartCompleted = False
    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        ' The parameter is ignored, and the text appears right-aligned with a single OK button.
        MessageBox.Show("Esta opción no está implementada",
            "Opción no implementada",
            MessageBoxButton.OK,
            MessageBoxImage.Information,
            MessageBoxResult.OK,
            MessageBoxOptions.RightAlign
            )
    End Sub

    ''' <summary>
    ''' Optional, so it can be called with no argument; it returns True in every case.
    ''' </summary>
    Private Function CmdCanExecute(Optional ByVal parameter As Object = Nothing) As Boolean
        Return True
    End Function

    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not MyBase._disposedValue Then
            MyBase._disposedValue = True
            If disposing Then
            End If
            MyBase.Dispose(True)
        End If
    End Sub
End Class
End Namespace

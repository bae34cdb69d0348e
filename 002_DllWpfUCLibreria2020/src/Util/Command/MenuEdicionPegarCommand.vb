' Defines the Ctrl+V command that pastes clipboard text into a TextBox through its own Paste
' method. Unlike the other edit commands here, it needs no text in the box, so an empty TextBox is
' a valid target.
Option Strict On
Imports System.Windows.Controls
Imports System.Windows.Input


''' CQS Command Ctrl+C,Ctrl+X,Ctrl+V,Ctrl+TA (Maximizar el uso del teclado/keyboard/acessibilidad) (Desacoplar componentes)
''' Ejemplo
''' Como Copiar Cortar Pegar desde TextBox Editable a TextBox sólo lectura
Namespace Util.Command
Public NotInheritable Class MenuEdicionPegarCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()
        Me._executeAction = AddressOf CmdExecute
        Me._canExecuteAction = AddressOf CmdCanExecute
        Me.ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        Me.ComandoDescripcion = "Pega (Inserta) un texto que esta en el portapapeles en la posición del cursor en el TextBox"
        Me.KeyGesture = New KeyGesture(Key.V, ModifierKeys.Control, "Ctrl+V")
        Me.DispararEventosExecuterStartCompleted = False
        Me.TextoParaInterfazUsuario = "Pegar"
    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        If parameter Is Nothing Then Exit Sub
        Dim tmpTextBox As TextBox = Nothing
        Try
            tmpTextBox = TryCast(parameter, TextBox)
            ' The null-conditional call turns a parameter that is not a TextBox into a no-op
            ' instead of an error. Whether anything is inserted is left to Paste.
            tmpTextBox?.Paste()

        Catch ex As Exception
        Finally
            If Not tmpTextBox Is Nothing Then tmpTextBox = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Enabled for any TextBox, including an empty one, and the clipboard content is never checked.
    ''' </summary>
    Private Function CmdCanExecute(ByVal parameter As Object) As Boolean
        Dim blnRetorno As Boolean = False
        If parameter Is Nothing Then Return blnRetorno
        Dim tmpTextBox As TextBox = TryCast(parameter, TextBox)
        If tmpTextBox Is Nothing Then Return blnRetorno
        blnRetorno = True
        Return blnRetorno
    End Function
    ''' <summary>
    ''' The base flag is set before the base Dispose is called, so later calls do nothing.
    ''' </summary>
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

' Defines the Ctrl+E command that selects all the text of a TextBox and gives that box keyboard
' focus. The command is enabled and acts only when the box holds text.
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace Util.Command
Public NotInheritable Class MenuEdicionSelectAllCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()
        Me._executeAction = AddressOf CmdExecute
        Me._canExecuteAction = AddressOf CmdCanExecute
        Me.ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        Me.ComandoDescripcion = " Selecciona TODO el contenido del Cuadro de texto"
        Me.KeyGesture = New KeyGesture(Key.E, ModifierKeys.Control, "Ctrl+E")
        Me.DispararEventosExecuterStartCompleted = False
        Me.TextoParaInterfazUsuario = "SelectAll"
    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        If parameter Is Nothing Then Exit Sub
        Dim tmpTextBox As TextBox = Nothing
        Try
            tmpTextBox = TryCast(parameter, TextBox)
            If tmpTextBox Is Nothing Then Exit Sub
            If tmpTextBox.Text.Length = 0 Then Exit Sub
            ' Focus follows SelectAll, so the box that now holds the full selection is also the
            ' one that receives keystrokes. An empty box is neither selected nor focused.
            tmpTextBox.SelectAll()
            tmpTextBox.Focus()
        Catch ex As Exception
        Finally
            If Not tmpTextBox Is Nothing Then tmpTextBox = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only for a TextBox with non-empty text, matching the checks in CmdExecute.
    ''' </summary>
    Private Function CmdCanExecute(ByVal parameter As Object) As Boolean
        Dim blnRetorno As Boolean = False
        If parameter Is Nothing Then Return blnRetorno
        Dim tmpTextBox As TextBox = TryCast(parameter, TextBox)
        If tmpTextBox Is Nothing Then Return blnRetorno
        If tmpTextBox.Text.Length = 0 Then Return blnRetorno
        blnRetorno = True
        Return blnRetorno
    End Function
    ''' <summary>
    ''' The base flag is set before the base Dispose is called, so repeated calls do nothing.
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

' Defines the Ctrl+Shift+C command that copies the whole text of a TextBox to the clipboard
' without changing what the user had selected. It saves selection start, length and caret, selects
' all, copies, plays the system beep as feedback, and writes the saved values back.
Imports System.Media
Imports System.Windows.Controls
Imports System.Windows.Input


Namespace Util.Command
Public NotInheritable Class MenuEdicionCopiarTodoCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()
        Me._executeAction = AddressOf CmdExecute
        Me._canExecuteAction = AddressOf CmdCanExecute
        Me.ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        Me.ComandoDescripcion = "Copiar TODO el contenido de un TextBox en el portapapeles"
        ' The gesture binds Ctrl+Shift+C, which is also its display text.
        Me.KeyGesture = New KeyGesture(Key.C, ModifierKeys.Control Or ModifierKeys.Shift, "Ctrl+Shift+C")
        Me.DispararEventosExecuterStartCompleted = False
        Me.TextoParaInterfazUsuario = "Copiar Todo"
    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        If parameter Is Nothing Then Exit Sub
        Dim tmpTextBox As TextBox = Nothing
        Try
            tmpTextBox = TryCast(parameter, TextBox)
            If tmpTextBox Is Nothing Then Exit Sub
            If tmpTextBox.Text.Length = 0 Then Exit Sub
            Dim tmpSelectionStart = tmpTextBox.SelectionStart
            Dim tmpSelectionLength = tmpTextBox.SelectionLength
            Dim tmpCaretIndex = tmpTextBox.CaretIndex
            ' SelectAll is needed because Copy takes only the selection. For example, with text
            ' "abcdef" and "cd" selected, the clipboard gets "abcdef" and the selection returns to
            ' start 2, length 2.
            tmpTextBox.SelectAll()
            tmpTextBox.Copy()
            System.Media.SystemSounds.Beep.Play()
            ' These three assignments undo the SelectAll, so the user sees the same selection and
            ' caret as before the command.
            tmpTextBox.SelectionStart = tmpSelectionStart
            tmpTextBox.SelectionLength = tmpSelectionLength
            tmpTextBox.CaretIndex = tmpCaretIndex
        Catch ex As Exception
        Finally
            If Not tmpTextBox Is Nothing Then tmpTextBox = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Enabled for any TextBox with non-empty text; a selection is not required because the whole
    ''' text is copied.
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

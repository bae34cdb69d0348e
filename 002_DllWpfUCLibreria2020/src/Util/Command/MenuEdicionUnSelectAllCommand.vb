' Defines the Ctrl+Shift+E command that clears the selection of a TextBox, the opposite of the
' Ctrl+E select-all command. CanExecute and Execute both require text and a non-empty selection,
' so the command is only enabled when there is something to unselect.
Option Strict On
Imports System.Windows.Controls
Imports System.Windows.Input


Namespace Util.Command
Public NotInheritable Class MenuEdicionUnSelectAllCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()
        Me._executeAction = AddressOf CmdExecute
        Me._canExecuteAction = AddressOf CmdCanExecute
        Me.ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        Me.ComandoDescripcion = " De selecciona TODO el contenido del Cuadro de texto"
        ' The gesture binds Ctrl+Shift+E, which is also its display text.
        Me.KeyGesture = New KeyGesture(Key.E, ModifierKeys.Control Or ModifierKeys.Shift, "Ctrl+Shift+E")
        Me.DispararEventosExecuterStartCompleted = False
        Me.TextoParaInterfazUsuario = "UnSelectAll"
    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        If parameter Is Nothing Then Exit Sub
        Dim tmpTextBox As TextBox = Nothing
        Try
            tmpTextBox = TryCast(parameter, TextBox)
            If tmpTextBox Is Nothing Then Exit Sub
            If tmpTextBox.Text.Length = 0 Then Exit Sub
            If tmpTextBox.SelectionLength = 0 Then Exit Sub
            ' Length is set to 0 first, then the start moves to 0. For example, a selection at
            ' start 3, length 4 ends as an empty selection at position 0, leaving the caret at the
            ' beginning of the text.
            tmpTextBox.SelectionLength = 0
            tmpTextBox.SelectionStart = 0
        Catch ex As Exception
        Finally
            If Not tmpTextBox Is Nothing Then tmpTextBox = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the copy and cut commands, this check also requires a selection, so it agrees exactly
    ''' with the early exits in CmdExecute.
    ''' </summary>
    Private Function CmdCanExecute(ByVal parameter As Object) As Boolean
        Dim blnRetorno As Boolean = False
        If parameter Is Nothing Then Return blnRetorno
        Dim tmpTextBox As TextBox = TryCast(parameter, TextBox)
        If tmpTextBox Is Nothing Then Return blnRetorno
        If tmpTextBox.Text.Length = 0 Then Return blnRetorno
        If tmpTextBox.SelectionLength = 0 Then Return blnRetorno
        blnRetorno = True
        Return blnRetorno
    End Function
    ''' <summary>
    ''' The base flag is set before the base Dispose is called, so the base Dispose runs at most
    ''' once from here.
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

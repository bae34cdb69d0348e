' Defines the Ctrl+C copy command for a TextBox. It copies the current selection to the clipboard
' and then puts back the selection and caret it saved before copying. Any TextBox with text
' enables the command, with or without a selection, but Execute copies only when something is
' selected.
Option Strict On
Imports System.Windows.Controls
Imports System.Windows.Input

''' CQS command/CTRL+C,CTRL+V,CTRL+X,CTRL+TA (Maximizar el uso del teclado/keyboard/accesibilidad) (Desacoplar componentes)
''' Ejemplo codigo:
''' Como Copiar Cortar Pegar desde TextBox Editable a TextBox sólo lectura
Namespace Util.Command
''' <summary>
''' The constructor stores CmdExecute and CmdCanExecute as the base's execute and can-execute
''' delegates and fills in its name, description, gesture and menu text.
''' </summary>
Public NotInheritable Class MenuEdicionCopiarCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()
        Me._executeAction = AddressOf CmdExecute
        Me._canExecuteAction = AddressOf CmdCanExecute
        Me.ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        Me.ComandoDescripcion = "Copiar el texto seleccionado de un TextBox en el portapapeles"
        Me.KeyGesture = New KeyGesture(Key.C, ModifierKeys.Control, "Ctrl+C")
        Me.DispararEventosExecuterStartCompleted = False
        Me.TextoParaInterfazUsuario = "Copiar"
    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        If parameter Is Nothing Then Exit Sub
        Dim tmpTextBox As TextBox = Nothing
        Try
            tmpTextBox = TryCast(parameter, TextBox)
            If tmpTextBox Is Nothing Then Exit Sub
            If tmpTextBox.Text.Length = 0 Then Exit Sub
            ' Selection start, length and caret are saved before Copy and written back after it.
            ' The write-back runs even when nothing was selected and nothing was copied.
            Dim tmpSelectionStart = tmpTextBox.SelectionStart
            Dim tmpSelectionLength = tmpTextBox.SelectionLength
            Dim tmpCaretIndex = tmpTextBox.CaretIndex
            If tmpSelectionLength > 0 Then tmpTextBox.Copy()
            tmpTextBox.SelectionStart = tmpSelectionStart
            tmpTextBox.SelectionLength = tmpSelectionLength
            tmpTextBox.CaretIndex = tmpCaretIndex
        Catch ex As Exception
            ' Any exception ends the command quietly, with no message shown.
            Exit Sub
        Finally
            If Not tmpTextBox Is Nothing Then tmpTextBox = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Returns False for a null parameter, a parameter that is not a TextBox, or a TextBox with
    ''' empty text, and True otherwise.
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
    ''' The base flag is set before the base Dispose is called, so repeated calls after the first do
    ''' nothing.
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

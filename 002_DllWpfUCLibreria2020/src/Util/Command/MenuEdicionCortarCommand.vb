' Defines the Ctrl+X command that moves the selected text of a TextBox to the clipboard.
' CanExecute only asks for non-empty text, so Execute also checks for a selection and does nothing
' without one.
Option Strict On
Imports System.Windows.Controls
Imports System.Windows.Input


''' CQS Command Ctrl+C,Ctrl+X,Ctrl+V,Ctrl+TA (Maximizar el uso del teclado/keyboard/accesibilidad) (Desacoplar componentes)
''' Ejemplo codigo:
''' Como Copiar Cortar Pegar desde TextBox Editable a TextBox sólo lectura
Namespace Util.Command
Public NotInheritable Class MenuEdicionCortarCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()
        Me._executeAction = AddressOf CmdExecute
        Me._canExecuteAction = AddressOf CmdCanExecute
        Me.ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        Me.ComandoDescripcion = "*Cortar el texto seleccionado de un TextBox y pegarlo en el portapapeles*"
        Me.KeyGesture = New KeyGesture(Key.X, ModifierKeys.Control, "Ctrl+X")
        Me.DispararEventosExecuterStartCompleted = False
        Me.TextoParaInterfazUsuario = "Cortar"
    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        If parameter Is Nothing Then Exit Sub
        Dim tmpTextBox As TextBox = Nothing
        Try
            tmpTextBox = TryCast(parameter, TextBox)
            If tmpTextBox Is Nothing Then Exit Sub
            If tmpTextBox.Text.Length = 0 Then Exit Sub
            ' With no selection, the command returns without touching the clipboard or the text.
            If tmpTextBox.SelectionLength = 0 Then Exit Sub
            ' The work is left to the TextBox's own Cut, which both copies the selection and
            ' removes it from the text.
            tmpTextBox.Cut()
        Catch ex As Exception

        Finally
            ' Setting the local to Nothing only drops this method's reference; the TextBox itself
            ' is untouched.
            If Not tmpTextBox Is Nothing Then tmpTextBox = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True for any TextBox with text, even with no selection, and False for null,
    ''' non-TextBox or empty input.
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
    ''' Because the base flag is set first, the base Dispose runs from this override at most once.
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

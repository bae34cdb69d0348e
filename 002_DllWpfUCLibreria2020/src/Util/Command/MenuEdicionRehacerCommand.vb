Option Strict On
Imports System.Windows.Controls
Imports System.Windows.Input


''' Crear un RelayCommand llamado RedoCommand en el vm?
''' SOLUCION
''' Crear un RelayCommand llamado RedoCommand en el vm?
''' Hay un par de peculiaridades para RichTextBox / TextBox a tener en cuenta:
''' * undo / redo se pone en cola cuando se escribe en lugar de cuando se pierde el foco.El vm debe verificar el estado de deshacer / rehacer para cada teclado predeterminado.
'''   clave incluyendo tabulador, espacio, retorno, borrar ...
''' Implemente esto de acuerdo con el requisito para editar / escribir en vm y la vista de código también.
''' * el método de escritura debe borrar la pila de deshacer / rehacer
''' * necesita llamar a CommandManager.InvalidateRequerySuggest cada vez que se escribe / borra
''' Entonces hay una vista algo impura y un vm / POCO impuro en la desalineación general de deshacer / rehacer y escribir y borrar.
''' Puedes comer el helado y quedarte con la bandera.O coja un POCO de WinForms no sellado que anulará el delegado puro de WPF
''' * convertir los comandos a algo que ejecute e ignore los parámetros.
'''   El Command.Execute (parámetro muy-impuro) convertido necesita verificar el tipo del parámetro y refactorizarlo con DelegatingCommand.DoExecute (...)
'''   Probablemente necesitará más de uno ya que al menos dos tendrán más de un destino en el ViewModel.Descubrirá rápidamente que el código es repetitivo.
'''   Si todavía edita los comandos como DelegateCommand con parámetros No-Opcionales, necesita su código para crear las instancias DelegateCommand<string>.
'''   * En el constructor, coloque MyRelayCommand en algún lugar de la clase base, PropertyChanged puede sobrescribir el método de clase base o hacerlo 'DynamicProxy' cuando construya el controlador.Establecer Command.Raise (...) lo hace, pero no quiero convertirme en un verdadero creyente. so paso por ahora.
''' Intente dejar de lado las partes impuras (vista / modelo) si puede.Al menos saldrás por delante.La mayoría de las veces.


Namespace Util.Command
''' <summary>
''' Redoes the last undone edit of the TextBox given as parameter. It is enabled when that TextBox
''' reports CanRedo.
''' </summary>
Public NotInheritable Class MenuEdicionRehacerCommand
    Inherits DelegateCommand

    Public Sub New()
        MyBase.New()
        Me._executeAction = AddressOf CmdExecute
        Me._canExecuteAction = AddressOf CmdCanExecute
        Me.ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        Me.ComandoDescripcion = "[Redo] [REHACER] la ultima operación"
        ' Ctrl+Y matches the usual redo key of text controls.
        Me.KeyGesture = New KeyGesture(Key.Y, ModifierKeys.Control, "Ctrl+Y")
        Me.DispararEventosExecuterStartCompleted = False
        Me.TextoParaInterfazUsuario = "Redo"
    End Sub

    Private Sub CmdExecute(ByVal parameter As Object)
        If parameter Is Nothing Then Return
        Dim tmpTextBox As TextBox = Nothing
        Try
            tmpTextBox = TryCast(parameter, TextBox)
            If tmpTextBox Is Nothing Then Return
            ' Does nothing when there is nothing left to redo. Empty text can still be redone.
            If tmpTextBox.CanRedo = False Then Return
            tmpTextBox.Redo()
        Catch ex As Exception
        Finally
            If Not tmpTextBox Is Nothing Then tmpTextBox = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Only a TextBox parameter can enable the command, and then CanRedo alone decides, as it does
    ''' in CmdExecute.
    ''' </summary>
    Private Function CmdCanExecute(ByVal parameter As Object) As Boolean
        Dim blnRetorno As Boolean = False
        If parameter Is Nothing Then Return blnRetorno
        Dim tmpTextBox As TextBox = TryCast(parameter, TextBox)
        If tmpTextBox Is Nothing Then Return blnRetorno
        blnRetorno = tmpTextBox.CanRedo
        Return blnRetorno
    End Function
    ''' <summary>
    ''' Marks the instance disposed before calling the base, so a repeated call does nothing here.
    ''' This class holds no resources of its own.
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

Imports System.Windows.Controls
Imports System.Windows.Input

Namespace Util.Command
''' <summary>
''' Clase que borra el contenido de texto de un control <see cref="TextBox"/>.
''' </summary>
Public Class MenuArchivoNuevoMasBorrarCommand
    Inherits DelegateCommand

    Public Sub New()
        _executeAction = New Action(Of Object)(AddressOf CmdExecute)
        _canExecuteAction = New Predicate(Of Object)(AddressOf CmdCanExecute)
        ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        ComandoDescripcion = "Borra el contenido de texto de un control TextBox pasado por parámetro"
        DispararEventosExecuterStartCompleted = True
        ' Delete with no modifier. The command is enabled only when the box has text.
        KeyGesture = New KeyGesture(Key.Delete, ModifierKeys.None, "Supr")
        TextoParaInterfazUsuario = "Borrar"
    End Sub

    ''' <summary>
    ''' Proceso que se realizará en el trabajo.
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <remarks>Objeto que se comprobará y realizará el trabajo</remarks>
    Friend Sub CmdExecute(ByVal parameter As Object)
        '.Se comprueba si existe parámetro
        If parameter IsNot Nothing Then

            'Se declara el objeto
            Dim txtBox As TextBox = Nothing

            Try
                'Se instancia el objeto 
                txtBox = TryCast(parameter, TextBox)

                'Se comprueba si la instancia tiene éxito
                If txtBox IsNot Nothing Then
                    ' El control esta instanciado
                    '
                    ' Podemos borrar el texto segun la estategia
                    ' Si existe texto
                    If txtBox.Text.Length > 0 Then
                        ' Necesitamos saber si Selecciono parte del texto
                        ' Si remarco parte del texto borro la zona de texto
                        If txtBox.SelectionLength > 0 Then
                            ' Only the selected range is removed and the rest of the text stays.
                            ' With no selection, the whole text is cleared.
                            txtBox.SelectedText = String.Empty
                        Else
                            ' Si No remarco parte del texto, Borramos todo
                            txtBox.Clear()
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Vamos a ver si pasa algo 
            Finally
                'Se destruye el objeto
                If txtBox IsNot Nothing Then
                    txtBox = Nothing
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Proceso Que Comprueba si se realiza la tarea del comando.
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <returns>
    ''' EL comando realizará su trabajo si devuleve un *TRUE*
    ''' En el caso que devuelva *FALSO* el control no se disparará su trabajo
    ''' </returns>
    ''' <remarks>Objeto que se comprobará para realizar su trabajo</remarks>
    Private Function CmdCanExecute(ByVal parameter As Object) As Boolean
        '.Se comprueba si tiene parámetro
        Dim passTest As Boolean = False

        If parameter IsNot Nothing Then

            Dim txtBox As TextBox = TryCast(parameter, TextBox)
            If txtBox IsNot Nothing Then
                ' El control esta instanciado
                '
                ' Vamos a comprobar si tiene texto
                If txtBox.Text.Length > 0 Then
                    ' Tiene texto lo cualificado para borrar
                    passTest = True
                End If
            End If
        End If
        Return passTest
    End Function

    ''' <summary>
    ''' The flag is set before anything else, so a second call does nothing. The base class is told
    ''' True even when disposing is False.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then
            ' Defina _disposedValue como True para detectar llamadas redundantes.
            _disposedValue = True
            If disposing Then
                ' Liberar recursos gestionados de forma explícita.
            End If
            '.Llamamos al padre
            MyBase.Dispose(True)
        End If
    End Sub

End Class
End Namespace

Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Wpf_UC_Libreria_2020.Util.IO

Namespace Util.Command
''' <summary>
''' Clase que busca en el disco duro un nombre de fichero
''' y lo mete (la cadena) en el objeto <see cref="TextBox"/> pasado por parámetro.
''' </summary>
Public NotInheritable Class MenuArchivoLoadNombreFicheroCommand
    Inherits DelegateCommand

    Public Sub New()
        Dim descriptionOutPut As String
        Using miTxt As New System.IO.StringWriter
            miTxt.WriteLine("Buscar un nombre de fichero en el disco duro con un cuadro [OpenFileDialog]")
            miTxt.WriteLine("y cargar (el nombre) en el [TextBox] recibido por parámetro")
            miTxt.Flush()
            descriptionOutPut = miTxt.ToString
        End Using
        _executeAction = New Action(Of Object)(AddressOf CmdExecute)
        _canExecuteAction = New Predicate(Of Object)(AddressOf CmdCanExecute)
        ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        ComandoDescripcion = descriptionOutPut
        DispararEventosExecuterStartCompleted = False
        ' Ctrl+U, as opposed to Ctrl+O, which loads the file contents.
        KeyGesture = New KeyGesture(Key.U, ModifierKeys.Control, "Ctrl+U")
        TextoParaInterfazUsuario = "Buscar un nombre de fichero"
    End Sub

    ''' <summary>
    ''' Proceso que se realizará en el trabajo.
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <remarks>Objeto que se comprobará y realizará el trabajo</remarks>
    Private Sub CmdExecute(ByVal parameter As Object)
        '.Se comprueba si existe parámetro
        If parameter IsNot Nothing Then

            'Se declara el objeto
            Dim txtBox As TextBox = Nothing

            Try
                'Se instancia el objeto 
                txtBox = TryCast(parameter, TextBox)

                'Se comprueba si la instancia tiene éxito
                If txtBox IsNot Nothing Then

                    'Creamos el objeto Crear Dialogo
                    Using miDialogo As New WpfShowFileDialog

                        ' Proceso para comprobar Existe TAG o NO
                        Dim valor01 As String = CType(txtBox.Tag, String)
                        ' Tag carries the full path of the last file chosen, and here it seeds the
                        ' dialog's default. A Tag that is not a string makes the cast throw, so
                        ' the command ends without changing the box.
                        If String.IsNullOrWhiteSpace(valor01) = False Then
                            miDialogo.FicheroSalidaValorPorDefecto = New System.IO.FileInfo(valor01)
                        End If

                        'La clase tiene Properties para hacer cambios.
                        miDialogo.ShowOpenFileDialog()

                        'Tiene los valores para realizar el guardado del archivo.
                        If miDialogo.FicheroSalidaValorElegido IsNot Nothing Then
                            ' Paso por perfecto
                            txtBox.Tag = miDialogo.FicheroSalidaValorElegido.FullName
                            ' Tag and Text get the same full path, so the next run opens the
                            ' dialog on this file. When the dialog gives no file, both stay as
                            ' they were.
                            txtBox.Text = miDialogo.FicheroSalidaValorElegido.FullName
                        End If
                    End Using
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

            ' Only the type is checked. An empty box is accepted because its text is replaced, not
            ' read.
            Dim txtBox As TextBox = TryCast(parameter, TextBox)
            If txtBox IsNot Nothing Then
                passTest = True
            End If
        End If
        Return passTest
    End Function

    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)
        ' Si el objeto se ha liberado salgo
        If IsDisposed Then
            ' Salgo porque ya se libero
            Exit Sub
        End If
        If paramQuienMeLLama Then
            MyBase.Dispose(paramQuienMeLLama)
        Else
            ' Aquí no sé es como gestionarlo
        End If
    End Sub

End Class
End Namespace

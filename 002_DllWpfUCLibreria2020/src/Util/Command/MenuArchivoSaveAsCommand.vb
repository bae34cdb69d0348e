Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Wpf_UC_Libreria_2020.Util.IO

Namespace Util.Command
''' <summary>
''' Clase que que graba el contenido de un <see cref="TextBox"/> en un fichero del disco duro.
'''
''' La idea es abrir un <see cref="SaveFileDialog"/> y a permitir guardar el fichero con otro nombre
''' Independientemente de que exista el fichero con anterioridad.
''' </summary>
Public Class MenuArchivoSaveAsCommand
    Inherits DelegateCommand

    Public Sub New()
        Dim descriptionOutPut As String
        Using miTxt As New System.IO.StringWriter
            miTxt.WriteLine("")
            miTxt.WriteLine("Comando para el menu File [SaveAs]")
            miTxt.WriteLine("Lanza el cuadro de dialogo SaveFile, para escoger el nombre del fichero")
            miTxt.WriteLine("Graba en el fichero, (o no) el contenido de un TextBox que se pasa por parámetro")
            miTxt.WriteLine("")
            descriptionOutPut = miTxt.ToString
        End Using
        _executeAction = New Action(Of Object)(AddressOf CmdExecute)
        _canExecuteAction = New Predicate(Of Object)(AddressOf CmdCanExecute)
        ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        ComandoDescripcion = descriptionOutPut
        DispararEventosExecuterStartCompleted = False
        KeyGesture = New KeyGesture(Key.S, ModifierKeys.Control Or ModifierKeys.Shift, "Ctrl+Shift+S")
        TextoParaInterfazUsuario = "Guardar como"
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
                    ' An empty box writes nothing and opens no dialog. This matches CmdCanExecute,
                    ' which disables the command then.
                    If txtBox.Text.Length > 0 Then
                        ' Si existe texto llamamos al Dialogo
                        '
                        'Creamos el objeto Crear Dialogo
                        Using miDialogo As New WpfShowFileDialog

                            ' Proceso para comprobar Existe TAG o NO
                            Dim valor01 As String = CType(txtBox.Tag, String)
                            ' A previous load or save leaves its path in Tag, and here it seeds
                            ' the dialog. Save As always shows the dialog, even when Tag is set.
                            If String.IsNullOrWhiteSpace(valor01) = False Then
                                miDialogo.FicheroSalidaValorPorDefecto = New System.IO.FileInfo(valor01)
                            End If

                            miDialogo.TituloCuadroDialogo = "[Save file dialog] - Escoge un fichero para guardar el [TextBox.Text]"

                            'La clase tiene Properties para hacer cambios.
                            miDialogo.ShowSaveFileDialog()

                            'Tiene los valores para realizar el guardado del archivo.
                            If miDialogo.FicheroSalidaValorElegido IsNot Nothing Then
                                ' Instanciamos la clase de reacogida de datos y grabación (Disco duro)
                                Using miGrabarEnDisco As New FileSaveTxtCqs2021(miDialogo.FicheroSalidaValorElegido)

                                    ' Metemos el dato (A grabar) en la clase
                                    miGrabarEnDisco.TextoQueSeGrabaEnDisco = txtBox.Text

                                    ' Comprobamos el paso de parámetros
                                    If miGrabarEnDisco.CanExecute Then

                                        ' Hacemos lo que hay que hacer. Graba el contenido del texto en el disco duro la zona de datos
                                        ' recogida en el proceso anterior.
                                        miGrabarEnDisco.ExecuteTrabajo()

                                        ' Paso bueno -> Enemos que actualizar donde se dejo grabado para el próximo uso.
                                        txtBox.Tag = miDialogo.FicheroSalidaValorElegido.FullName
                                    End If
                                End Using

                            End If
                        End Using
                    Else
                        ' El control no tiene texto NO hay nada que guardar.
                    End If
                End If
            Catch ex As Exception
                ' Vamos a ver si pasa algo 
                System.Windows.MessageBox.Show("No se ha podido guardar el fichero." & Environment.NewLine & ex.Message, "Guardar como", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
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

        ' Requires a TextBox with at least one character. The same rule is repeated inside
        ' CmdExecute for direct calls.
        If parameter IsNot Nothing Then

            Dim txtBox As TextBox = TryCast(parameter, TextBox)
            If txtBox IsNot Nothing Then
                ' El control esta instanciado
                '
                ' Vamos a comprobar si tiene texto
                If txtBox.Text.Length > 0 Then
                    ' Tiene texto lo cualificado para grabar
                    passTest = True
                End If
            End If
        End If
        Return passTest
    End Function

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

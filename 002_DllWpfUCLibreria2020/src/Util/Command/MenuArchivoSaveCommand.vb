Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Wpf_UC_Libreria_2020.Util.IO

Namespace Util.Command
''' <summary>
''' Clase que que graba el contenido de un <see cref="TextBox"/> en un fichero del disco duro.
'''
''' - Comprueba si tiene un nombre de fichero
''' - Si tiene un nombre de fichero => Graba
''' - Si no tiene nombre de fichero, hace la gestión Como si fuese un SAVEAS
'''   Es decir lanza el Dialogo
'''
''' </summary>
Public Class MenuArchivoSaveCommand
    Inherits DelegateCommand

    Public Sub New()
        Dim descriptionOutPut As String
        Using miTxt As New System.IO.StringWriter
            miTxt.WriteLine("")
            miTxt.WriteLine("Comando para el menu File [Save]")
            miTxt.WriteLine("Comprueba si tiene un nombre de fichero almacenado del [Save] anterior")
            miTxt.WriteLine("Si existe Graba el contenido del TextBox (Recibido por parámetro")
            miTxt.WriteLine("Si no existe, Lanza el cuadro de dialogo SaveFile, para escoger el nombre del fichero")
            miTxt.WriteLine("Graba en el fichero, el contenido de un TextBox que se pasa por parámetro")
            miTxt.WriteLine("")
            descriptionOutPut = miTxt.ToString
        End Using
        _executeAction = New Action(Of Object)(AddressOf CmdExecute)
        _canExecuteAction = New Predicate(Of Object)(AddressOf CmdCanExecute)
        ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        ComandoDescripcion = descriptionOutPut
        DispararEventosExecuterStartCompleted = False
        KeyGesture = New KeyGesture(Key.S, ModifierKeys.Control, "Ctrl+S")
        TextoParaInterfazUsuario = "Save"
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
                    Dim miFicheroElegido As System.IO.FileInfo = Nothing
                    Dim proceso01 As String = String.Empty

                    ' An empty box is never written, so an existing file is not replaced by an
                    ' empty one through this command.
                    If txtBox.Text.Length > 0 Then
                        ' Si existe texto llamamos al Dialogo
                        '
                        ' Proceso para comprobar Existe TAG o NO
                        proceso01 = CType(txtBox.Tag, String)
                        ' With a path in Tag, the file is written straight to that path and no
                        ' dialog appears. Only an empty or blank Tag falls back to the Save As
                        ' style dialog.
                        If String.IsNullOrWhiteSpace(proceso01) = False Then
                            miFicheroElegido = New System.IO.FileInfo(proceso01)
                        Else
                            'Creamos el objeto Crear Dialogo
                            Using miDialogo As New WpfShowFileDialog
                                ' El filtro Solo me muestra Archivos txt
                                Dim filtroFichero As New WpfFiltros
                                ' The filter applies only on the dialog path. A path already in
                                ' Tag is used whatever its extension.
                                filtroFichero.Add("txt", "Ficheros de texto")
                                miDialogo.FiltrosFicheros = filtroFichero

                                'La clase tiene Properties para hacer cambios.
                                miDialogo.ShowSaveFileDialog()

                                'Tiene los valores para realizar el guardado del archivo.
                                If miDialogo.FicheroSalidaValorElegido IsNot Nothing Then
                                    ' Obtenemos la dirección de salida
                                    miFicheroElegido = miDialogo.FicheroSalidaValorElegido
                                End If
                            End Using
                            ' Fin Proceso para comprobar Existe TAG o NO
                        End If

                        ' Stays Nothing when the dialog gives no file. Nothing is then written and
                        ' Tag stays empty, so the next Save asks again.
                        If miFicheroElegido IsNot Nothing Then
                            ' Instanciamos la clase de reacogida de datos y grabación (Disco duro)
                            Using miGrabarEnDisco As New FileSaveTxtCqs2021(miFicheroElegido)

                                ' Metemos el dato (A grabar) en la clase
                                miGrabarEnDisco.TextoQueSeGrabaEnDisco = txtBox.Text

                                ' Comprobamos el paso de parámetros
                                If miGrabarEnDisco.CanExecute Then

                                    ' Hacemos lo que hay que hacer. Graba el contenido del texto en el disco duro la zona de datos
                                    ' recogida en el proceso anterior.
                                    miGrabarEnDisco.ExecuteTrabajo()

                                    ' Paso bueno -> Enemos que actualizar donde se dejo grabado para el próximo uso.
                                    txtBox.Tag = miGrabarEnDisco.NombreFicheroFileInfo.FullName
                                End If
                            End Using
                        End If
                    Else
                        ' El control no tiene texto NO hay nada que guardar.
                    End If
                End If
            Catch ex As Exception
                System.Windows.MessageBox.Show(ex.Message, TextoParaInterfazUsuario, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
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

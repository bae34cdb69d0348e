Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Dll_Wpf_UC_Libreria_2020.Util.IO

Namespace Util.Command
''' <summary>
''' Clase que busca en el disco duro un nombre de fichero
''' lee el contenido, y carga el texto (el contenido) en el objeto <see cref="TextBox"/> pasado por parámetro.
''' </summary>
Public Class MenuArchivoLoadTextoFicheroCommand
    Inherits DelegateCommand

    Public Sub New()
        Dim descriptionOutPut As String
        Using miTxt As New System.IO.StringWriter
            miTxt.WriteLine("Buscar un nombre de fichero en el disco duro con un cuadro [OpenFileDialog]")
            miTxt.WriteLine("Abrir el fichero, leerlo, y cargar todo el contenido en el [TextBox] recibido por parámetro")
            miTxt.Flush()
            descriptionOutPut = miTxt.ToString
        End Using
        _executeAction = New Action(Of Object)(AddressOf CmdExecute)
        _canExecuteAction = New Predicate(Of Object)(AddressOf CmdCanExecute)
        ComandoNombre = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        ComandoDescripcion = descriptionOutPut
        DispararEventosExecuterStartCompleted = False
        ' Ctrl+O. It replaces the whole text of the box, unlike Ctrl+U, which writes only the
        ' path.
        KeyGesture = New KeyGesture(Key.O, ModifierKeys.Control, "Ctrl+O")
        TextoParaInterfazUsuario = "Abrir y leer documento"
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

                    ' ------------------------------------------------------------
                    ' TRATAMIENTO Out Of Box para EVITAR BORRAR UDOCUMENTOS
                    If txtBox.Text.Length > 0 Then
                        ' Si tiene texto, es que hay algo grabado
                        ' Vamos a comprabar si la operación de Cargar el fichero está permitida.
                        If PreguntarSiGuardoTextoViejo(txtBox) = False Then
                            Return
                        End If
                    End If
                    ' ------------------------------------------------------------

                    'Creamos el objeto Crear Dialogo
                    Using miDialogo As New WpfShowFileDialog

                        ' Proceso para comprobar Existe TAG o NO
                        Dim valor01 As String = CType(txtBox.Tag, String)
                        ' Tag is the path shared with the Save commands. A non-empty value makes
                        ' the dialog start at the last file used.
                        If String.IsNullOrWhiteSpace(valor01) = False Then
                            miDialogo.FicheroSalidaValorPorDefecto = New System.IO.FileInfo(valor01)
                        End If

                        ' Texto para el cuadro de mensajes
                        miDialogo.TituloCuadroDialogo = "[Open file dialog] - Escoge un fichero para abrirlo"

                        'La clase tiene Properties para hacer cambios.
                        miDialogo.ShowOpenFileDialog()

                        'Tiene los valores para realizar el guardado del archivo.
                        If miDialogo.FicheroSalidaValorElegido IsNot Nothing Then
                            ' Paso por perfecto
                            ' Lectura del fichero de textos
                            Using miLeerTxt As New FileLoadTxtCqs2021(miDialogo.FicheroSalidaValorElegido)
                                ' The text is read fully first and then assigned in one step. The
                                ' box is never left half-filled.
                                miLeerTxt.ExecuteTrabajo()
                                txtBox.Text = miLeerTxt.TextoLeidoDelDisco
                            End Using
                            txtBox.Tag = miDialogo.FicheroSalidaValorElegido.FullName

                        End If
                    End Using
                End If
            Catch ex As Exception
                ' Vamos a ver si pasa algo 
                MessageBox.Show(ex.Message, "ERROR", MessageBoxButton.OK, MessageBoxImage.Error)
            Finally
                'Se destruye el objeto
                If txtBox IsNot Nothing Then
                    txtBox = Nothing
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Preguntar si quiere guardar el contenido del texto actual
    ''' antes de sustituirlo.
    ''' </summary>
    ''' <param name="parametroTextBox"></param>
    ''' <returns>
    ''' * TRUE => sigo el valor y borro.
    ''' * FALSE -> PROBLEMAS lo que sea contiene algo y no se borra.
    ''' </returns>
    ''' <remarks>.</remarks>
    Private Shared Function PreguntarSiGuardoTextoViejo(ByRef parametroTextBox As TextBox) As Boolean
        Dim siguiente As Boolean
        '.Mensaje de aviso del borrado
        Dim mensaje As String = "AVISO"

        '.Se establece el mensaje de borrado.
        Dim msgBorrado As String
        Using msgBorradoTxT As New System.IO.StringWriter
            msgBorradoTxT.WriteLine("Existe un texto (viejo) en el control")
            msgBorradoTxT.WriteLine("Vas a cargar un texto (nuevo) que destruirá el texto (viejo)")
            msgBorradoTxT.WriteLine("Pregunto")
            msgBorradoTxT.WriteLine(" ¿ Quieres Grabar el texto (viejo) ? ")
            msgBorradoTxT.Flush()
            msgBorrado = msgBorradoTxT.ToString
        End Using
        '.Se establecen los botones de la ventana.
        Dim btn As MessageBoxButton = MessageBoxButton.YesNo
        '.Se establece el icono de la ventana.
        Dim img As MessageBoxImage = MessageBoxImage.Question
        '.Se establece el valor por defecto.
        Dim valDef As MessageBoxResult = MessageBoxResult.No
        '.Se establecen el resto de calores de configuración.
        Dim confOption As MessageBoxOptions = MessageBoxOptions.None

        '.Se carga la ventana y se lanza.
        Dim result As MessageBoxResult = MessageBox.Show(msgBorrado, mensaje, btn, img, valDef, confOption)

        Try
            If result = MessageBoxResult.Yes Then
                ' SI quiero guardar antes del BORRADO
                Using mioAccion As New MenuArchivoSaveAsCommand()
                    ' This calls Save As directly, so its own rules apply. An empty box writes
                    ' nothing. If that dialog is closed without a file, the old text is still
                    ' replaced by the load.
                    mioAccion.Execute(parametroTextBox)
                End Using
            End If
            ' True is reached whenever the Save As call returns, whatever the user picked in the
            ' save dialog.
            siguiente = True
        Catch ex As Exception
            '.Se devuelve el valor que se generado.
            siguiente = False
        End Try
        Return siguiente
    End Function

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
                passTest = True
            End If
        End If
        Return passTest
    End Function

End Class
End Namespace

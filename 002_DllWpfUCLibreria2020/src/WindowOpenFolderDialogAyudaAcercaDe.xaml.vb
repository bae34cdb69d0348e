' Shows a help and "about" window for the folder dialog, filled with fixed Spanish text and
' remembering its size and placement between runs. On Initialized the text box gets its text and
' the saved bounds are read from an INI file; on Closing the current bounds are written back. Both
' INI methods name the file after the running module without its extension and the section after
' this class, so reads and writes meet the same keys. Closing can come from the close command or a
' right click, and either path runs the save.
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

Imports System.IO
Imports System.Reflection
Imports System.Windows

Public Class WindowOpenFolderDialogAyudaAcercaDe


    '*************************
    ' Botón Cerrar ventana
    '*************************

    Private Sub CloseCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        AccionCerrarVentana()
    End Sub

    ''' <summary>
    ''' The close command is never disabled, so any button or key bound to it always works.
    ''' </summary>
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    '****************************
    ' Cerrar
    '****************************

    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub

    '****************************
    ' Mover la ventana
    '****************************

    Private Sub Window_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' DragMove throws unless the left button is down, so only a left press starts moving the
        ' window.
        If e.ChangedButton = Input.MouseButton.Left Then
            Me.DragMove()
        End If
    End Sub

    '********************************************
    ' Boton derecho para cerrar
    '********************************************

    Private Sub Window_MouseRightButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' A right click anywhere on the window closes it, which still raises Closing and saves the
        ' bounds.
        AccionCerrarVentana()
    End Sub


    '***********************************************************
    ' Momentos de Inicio y Cierre de la ventana, inicio y fin
    '***********************************************************

    ''' <summary>
    ''' Se implementan y definen las propiedades y metodos de inicio
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' The text is set before the INI values are applied, and neither step depends on the
        ' other.
        InicializacionCamposFormulario()        ' controles del formulario
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Se implementan y definen las propiedades y metodos de final de ventana
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Runs on every close path, so size, position, Topmost and state are saved however the
        ' window is dismissed.
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub InicializacionCamposFormulario()
        ' Each read of the property builds a fresh string.
        textBoxContenidos.Text = GenerarTextoContenidos

    End Sub

    '*********************************************
    ' Lectura y comprobación del fichero de datos
    ' INI
    '*********************************************

    Private Sub LeerDatosVentanaDeIni()

        Try
            ' Declaración de variables
            Dim ini_File_Name As String
            Dim ini_Section_Name As String
            '
            ini_File_Name = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            ' DeclaringType is this window's class, so its settings sit in a section named after
            ' the class.
            ini_Section_Name = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name  ' Nombre de la sección '

            Using ini_file_handler As IniFile = New IniFile(ini_File_Name)
                ' A Width value above zero is taken as proof that bounds were saved before,
                ' wherever the window was placed.
                If (ini_file_handler.GetDouble(ini_Section_Name, "Width", 0) > 0) Then   ' Conprobación de que el fichero existe
                    ' With CenterOwner the window is placed relative to its owner, so stored Left
                    ' and Top are ignored and only the size is restored.
                    If Not (WindowStartupLocation = WindowStartupLocation.CenterOwner) Then ' Desactivado en algunos casos
                        Me.Left = ini_file_handler.GetDouble(ini_Section_Name, "Left", 0)
                        Me.Top = ini_file_handler.GetDouble(ini_Section_Name, "Top", 0)
                    End If
                    Me.Width = ini_file_handler.GetDouble(ini_Section_Name, "Width", 0)
                    Me.Height = ini_file_handler.GetDouble(ini_Section_Name, "Height", 0)
                End If
                ' Topmost and WindowState are read even without saved bounds; missing keys give
                ' False and 0, which is Normal.
                Me.Topmost = ini_file_handler.GetBoolean(ini_Section_Name, "Topmost", False)
                ' The stored integer is assigned straight to the enum property, so a saved 2
                ' reopens the window maximized.
                Me.WindowState = ini_file_handler.GetInt32(ini_Section_Name, "WindowState", 0)
                ' A window saved while minimized would reopen hidden in the taskbar, so that state
                ' is turned back into Normal.
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
                '
            End Using
            '
        Catch ex As Exception
            ' Any failure is rethrown with a Spanish header and an " /Eof" marker around the
            ' original message, keeping the original as the inner exception; since this runs from
            ' Initialized, the error surfaces while the window is created.
            Using sw As StringWriter = New StringWriter
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                '

                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
        '
    End Sub


    '****************************************************************
    ' Almacena las propiedades de la ventana en el fichero INI
    '****************************************************************

    Private Sub GuardarDatosVentanaEnIni()
        '
        Try
            ' Declaración de Variables
            Dim ini_File_Name As String
            Dim ini_Section_Name As String
            '
            ini_File_Name = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            ini_Section_Name = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name  ' Nombre de la sección '

            Using ini_file_handler As IniFile = New IniFile(ini_File_Name)
                ' In Normal state the live bounds are the ones to keep.
                If (Me.WindowState = Windows.WindowState.Normal) Then               ' solo se almacena si la ventana esta normal
                    ini_file_handler.WriteValue(ini_Section_Name, "Left", Me.Left)
                    ini_file_handler.WriteValue(ini_Section_Name, "Top", Me.Top)
                    ini_file_handler.WriteValue(ini_Section_Name, "Width", Me.Width)
                    ini_file_handler.WriteValue(ini_Section_Name, "Height", Me.Height)
                Else
                    ' When maximized or minimized, Left/Top/Width/Height describe that state, so
                    ' RestoreBounds is stored to keep the normal-size rectangle; a later maximized
                    ' reopen then restores to that size.
                    ini_file_handler.WriteValue(ini_Section_Name, "Left", Me.RestoreBounds.Left) ' si la ventana esta en otro estado se almacena 
                    ini_file_handler.WriteValue(ini_Section_Name, "Top", Me.RestoreBounds.Top)
                    ini_file_handler.WriteValue(ini_Section_Name, "Width", Me.RestoreBounds.Width)
                    ini_file_handler.WriteValue(ini_Section_Name, "Height", Me.RestoreBounds.Height)
                End If
                ini_file_handler.WriteValue(ini_Section_Name, "Topmost", Me.Topmost)
                ' The state is stored as its integer text, for example Maximized as "2", matching
                ' the GetInt32 read on startup.
                ini_file_handler.WriteValue(ini_Section_Name, "WindowState", CInt(Me.WindowState).ToString())   ' el estado maximizada/minimizada 
                ini_file_handler.Flush()
            End Using

        Catch ex As Exception
            ' Same wrapping as on read: a header line, the original message and an end marker,
            ' with the cause kept as the inner exception.
            Using sw As StringWriter = New StringWriter
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                '
                Throw New Exception(sw.ToString, ex)

            End Using
        End Try
        '

    End Sub

    ' Lista de métodos y propiedades de Clase
    '****************************************
    ' Propiedades de Clase en modo LIST
    '    GenerarTextoContenidos 


    Protected Friend ReadOnly Property GenerarTextoContenidos As String
        Get
            ' Each WriteLine ends with the platform newline, so the text shows one paragraph per
            ' line, with a blank line at the start and the end.
            Using sw As StringWriter = New StringWriter
                '
                sw.WriteLine("")
                sw.WriteLine("Este control esta escrito en VB.Net WPF")
                sw.WriteLine("Imita el funcionamiento del control de Windows.Forms [OpenFolderDialog]")
                sw.WriteLine("Su tarea es mostrar el árbol de directorios del disco y permitir la selección de un directorio determinado")
                sw.WriteLine("Opcionalmente permite añadir un nuevo directorio en el disco.")
                sw.WriteLine("")
                sw.WriteLine("El Botón [Aceptar] acepta como bueno el directorio seleccionado, y cierra la ventana")
                sw.WriteLine("El Botón [Cancelar] cierra la ventana y no acepta nada. ")
                sw.WriteLine("El Botón [Añadir nueva carpeta] (si esta visible), abre un nueva ventana. Este botón se puede activar o bien por programa, o bien a través del menú [Opciones].")
                sw.WriteLine("")
                sw.WriteLine("La Ventana [Añadir nueva carpeta] ")
                sw.WriteLine("Esa ventana, (de dialogo) muestra dos lineas:")
                sw.WriteLine("En la primera esta el nodo padre, ")
                sw.WriteLine("En la segunda introduciremos el nuevo nombre para la nueva carpeta. ")
                sw.WriteLine("Hay que pulsar el Botón [Generar] para que la ventana compruebe que ese nombre no existe en el disco y evitar colisiones de nombres. En caso de que exista se genera un nombre único que no exista en el disco. En este momento se puede pulsar el Botón [Aceptar] que dará como bueno el nuevo directorio, o el botón [Cancelar] que desechara todo lo  introducido  y no hará nada.")
                sw.WriteLine("")
                sw.Flush()
                '
                Return sw.ToString
                '
            End Using
        End Get
    End Property


End Class

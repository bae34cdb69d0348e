' Hosts the code-colouring control ControlColoreador behind a menu bar, and keeps the window's
' position, size, Topmost flag and WindowState in an INI file between runs. On Initialized the
' saved values are read and applied before the window is first shown; on Closing the current
' values are written back. Both INI methods build the same file name from the module name and the
' same section from the class name, so the two must stay in step. Menu command handlers either act
' on the control, load a file into it, or pass the work to the tool and help helpers. INI errors
' are rethrown wrapped in a framed message.
Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports Dll_ColorearCodigo2022.LayerVista
Imports Dll_Wpf_UC_Libreria_2020.Util.IO
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini
Imports Dll_Wpf_UC_Libreria_2020.Util.Menus
Imports Dll_Wpf_UC_Libreria_2020.Util.NomFic

''' <summary>
''' The constants below are the INI key names, shared by the read and write methods.
''' </summary>
Public Class WindowMenuSencillo

#Region "Constantes"
    ''' <summary>
    ''' Cadena usada como clave para guardar el valor del <see cref="Window.Left" />
    ''' </summary>
    Private Const CLAVE_LEFT As String = "Left"

    ''' <summary>
    ''' Cadena usada como clave para guardar el valor del <see cref="Window.Top" />
    ''' </summary>
    Private Const CLAVE_TOP As String = "Top"

    ''' <summary>
    ''' Cadena usada como clave para guardar el valor del <see cref="Window.Width" />
    ''' </summary>
    Private Const CLAVE_WIDTH As String = "Width"

    ''' <summary>
    ''' Cadena usada como clave para guardar el valor del <see cref="Window.Height" />
    ''' </summary>
    Private Const CLAVE_HEIGHT As String = "Height"

    ''' <summary>
    ''' Cadena usada como clave para guardar el valor de <see cref="Window.Topmost" />
    ''' </summary>
    Private Const CLAVE_TOP_MOST As String = "TopMost"

    ''' <summary>
    ''' Cadena usada como clave para guardar el valor de la propiedad
    ''' <see cref="Window.WindowState" />
    ''' </summary>
    Private Const CLAVE_WINDOW_STATE As String = "WindowState"

#End Region 'Constantes

#Region "Constructor"
    Public Sub New()

        ' Llamada necesaria al diseñador.
        InitializeComponent()
        'NO tocar nada más.
    End Sub

#End Region 'Constructor

#Region "Metodos Privados"


    ''' <summary>
    ''' Parte 1 de Inicio.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Initialized is raised before the window is shown, so the bounds applied by
        ' LeerDatosVentanaDeIni take effect before the first display.
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()


    End Sub


    ''' <summary>
    ''' La partes previas a ' LeerDatosVentanaDeIni() Son precargas. Se ejecutan a modo de inicio.
    ''' </summary>
    Private Sub InicializacionCamposFormulario()

    End Sub


    ''' <summary>
    ''' Lee la informacion de posicion y tamaño de <see cref="IniFile" />.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            ' Strips the extension from the module name, so a module named App.exe gives the INI
            ' name App; GuardarDatosVentanaEnIni repeats this exact expression so that it writes
            ' to the file read here.
            Dim nombreFichero As String = Path.GetFileNameWithoutExtension(
            System.Reflection.MethodBase.GetCurrentMethod.Module.Name)

            ' The section is the declaring class name, WindowMenuSencillo, so other windows using
            ' the same INI file keep separate entries.
            Dim nombreCabecera As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name

            Using ficheroIni As IniFile = New IniFile(nombreFichero)

                ' A missing key reads as 0, so on the first run the XAML size and CenterScreen
                ' stay. Saved bounds apply only when the stored Width is above zero.
                If ficheroIni.GetDouble(nombreCabecera, CLAVE_WIDTH, 0) > 0 Then
                    ' With CenterOwner the saved position is skipped and the window keeps centring
                    ' on its owner, but the saved size below is still applied.
                    If WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                        Left = ficheroIni.GetDouble(nombreCabecera, CLAVE_LEFT, 0)
                        Top = ficheroIni.GetDouble(nombreCabecera, CLAVE_TOP, 0)
                        ' CenterScreen would centre the window when shown, whatever Left and Top hold.
                        WindowStartupLocation = WindowStartupLocation.Manual
                    End If
                    ' Width and Height are applied only inside the stored-Width check, so the XAML
                    ' size is kept until a first close has saved real bounds.
                    Width = ficheroIni.GetDouble(nombreCabecera, CLAVE_WIDTH, 0)
                    Height = ficheroIni.GetDouble(nombreCabecera, CLAVE_HEIGHT, 0)
                End If
                ' These two reads are outside the Width check; missing keys give False and 0, and
                ' 0 casts to WindowState.Normal, while a stored 2 restores Maximized.
                Topmost = ficheroIni.GetBoolean(nombreCabecera, CLAVE_TOP_MOST, False)
                WindowState = CType(ficheroIni.GetInt32(nombreCabecera, CLAVE_WINDOW_STATE, 0), WindowState)
            End Using


        Catch ex As Exception
            ' Frames the message between "---" and " /Eof" and keeps the original exception as
            ' InnerException; because this runs from Initialized, the exception leaves window
            ' initialisation.
            Using w As StringWriter = New StringWriter
                w.WriteLine("---")
                w.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                w.WriteLine(ex.Message)
                w.WriteLine(" /Eof")
                w.Flush()
                Throw New Exception(w.ToString(), ex)
            End Using
        End Try
    End Sub
    ''' <summary>
    ''' Guarda la informacion de posicion y tamaño en <see cref="IniFile" />.
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim nombreFichero As String = Path.GetFileNameWithoutExtension(
            System.Reflection.MethodBase.GetCurrentMethod.Module.Name)

            Dim nombreCabecera As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
            Using ficheroIni As IniFile = New IniFile(nombreFichero)

                ' In the normal state the live Left, Top, Width and Height are the real bounds.
                If WindowState = WindowState.Normal Then
                    ficheroIni.WriteValue(nombreCabecera, CLAVE_LEFT, Left)
                    ficheroIni.WriteValue(nombreCabecera, CLAVE_TOP, Top)
                    ficheroIni.WriteValue(nombreCabecera, CLAVE_WIDTH, Width)
                    ficheroIni.WriteValue(nombreCabecera, CLAVE_HEIGHT, Height)
                Else
                    ' When maximised or minimised the live values do not describe the normal-size
                    ' window, so RestoreBounds is stored instead; the next start applies that
                    ' rectangle and then reapplies the saved state on top.
                    ficheroIni.WriteValue(nombreCabecera, CLAVE_LEFT, RestoreBounds.Left)
                    ficheroIni.WriteValue(nombreCabecera, CLAVE_TOP, RestoreBounds.Top)
                    ficheroIni.WriteValue(nombreCabecera, CLAVE_WIDTH, RestoreBounds.Width)
                    ficheroIni.WriteValue(nombreCabecera, CLAVE_HEIGHT, RestoreBounds.Height)
                End If
                ficheroIni.WriteValue(nombreCabecera, CLAVE_TOP_MOST, Topmost)
                ' The state is stored as its integer text, for example Maximized as "2", which
                ' GetInt32 reads back on the next start; a window closed while minimised is
                ' therefore stored as "1" and restored minimised.
                ficheroIni.WriteValue(nombreCabecera, CLAVE_WINDOW_STATE, CInt(WindowState).ToString())

                ficheroIni.Flush()

            End Using
        Catch ex As Exception
            Using w As StringWriter = New StringWriter
                w.WriteLine("---")
                w.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                w.WriteLine(ex.Message)
                w.WriteLine(" /Eof")
                w.Flush()
                Throw New Exception(w.ToString(), ex)
            End Using

        End Try

    End Sub

    ''' <summary>
    ''' Método que se ejecuta cuando se cierra la Ventana
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Every close goes through here, including the File Close menu and the control's cancel
        ' button, since both call Close; an INI write error is rethrown out of this handler.
        GuardarDatosVentanaEnIni()

    End Sub


    ''' <summary>
    ''' Closing the window from the control's cancel button raises Closing, so the bounds are saved
    ''' as on any other close.
    ''' </summary>
    Private Sub ControlColoreador_ZBotonCancelarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlColoreador.ZBotonCancelarPulsado
        Me.Close()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The command stays disabled only while ControlColoreador is Nothing; once the control exists
    ''' it is always enabled.
    ''' </summary>
    Private Sub OpcionMenuSiempreSeEjecutaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If ControlColoreador Is Nothing Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Enabled only when the control holds text: ZTextoOriginal of length 0 gives False, and any
    ''' longer text gives True.
    ''' </summary>
    Private Sub OpcionMenuDebeHaberAlgunTextoEnElTextBox_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If ControlColoreador Is Nothing Then
            e.CanExecute = False
        Else
            If ControlColoreador.ZTextoOriginal.Length > 0 Then
                e.CanExecute = True
            Else
                e.CanExecute = False
            End If
        End If
        e.Handled = True
    End Sub

    Private Sub MenuFicheroNewCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' The control clears its own content.
        ControlColoreador.ZClear()
        e.Handled = True
    End Sub

    Private Sub MenuFicheroOpenCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' AuxFileOpen returns String.Empty when the dialog is cancelled, so cancelling replaces
        ' the control's current text with an empty string.
        ControlColoreador.ZTextoOriginal = AuxFileOpen()

        e.Handled = True
    End Sub

    ''' <summary>
    ''' Shows the open-file dialog and, on acceptance, loads the chosen file through
    ''' FileLoadTxtCqs2021 and returns the text read; the result starts as String.Empty and stays so
    ''' on cancel.
    ''' </summary>
    Private Function AuxFileOpen() As String
        Dim s As String = String.Empty

        Using CuadroDeDialogoOpenFiledDialog2021 As NombreDeFicheroOpenFileDialog2021 = New NombreDeFicheroOpenFileDialog2021

            Dim rDialog As Boolean? = CuadroDeDialogoOpenFiledDialog2021.ShowDialog()
            ' GetValueOrDefault treats a Nothing dialog result like False, so only an explicit
            ' acceptance loads a file.
            If rDialog.GetValueOrDefault() Then
                Using fichTexto As FileLoadTxtCqs2021 = FileLoadTxtCqs2021.CreateNew()
                    ' The file name must be set before ExecuteTrabajo runs the load, and
                    ' TextoLeidoDelDisco is read afterwards, while the loader is still inside its
                    ' Using block.
                    fichTexto.NombreCompletoFicheroString = CuadroDeDialogoOpenFiledDialog2021.FullName
                    fichTexto.ExecuteTrabajo()

                    s = fichTexto.TextoLeidoDelDisco

                End Using

            End If
        End Using
        Return s
    End Function

    Private Sub MenuFicheroClose_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.Close()
        e.Handled = True
    End Sub

    Private Sub MenuVentanaSiempreVisibleCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Topmost follows the menu item's check state; a Nothing IsChecked converts to False, and
        ' the value set here is saved to the INI file on close.
        Me.Topmost = CType(MenuVentanaSiempreVisible.IsChecked, Boolean)
        e.Handled = True
    End Sub

    Private Sub MenuHerramientasCalculadoraCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' The tool commands pass straight to shared WpfMenuMisHerramientas methods and need no
        ' state from this window.
        WpfMenuMisHerramientas.AccionMenuHerramientasCalculadora()
        e.Handled = True
    End Sub

    Private Sub MenuHerramientasNotepadCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        WpfMenuMisHerramientas.AccionMenuHerramientasBlokDeNotas()
        e.Handled = True
    End Sub

    Private Sub MenuHerramientasNavegadorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        WpfMenuMisHerramientas.AccionMenuHerramientasNavegador()
        e.Handled = True
    End Sub

    Private Sub MenuHerramientasOpcionesCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Owner is set before ShowDialog so that the modal options dialog stays in front of this
        ' window while it is open.
        Dim dialog As WindowOpcionesDialog = New WindowOpcionesDialog
        dialog.Owner = Me
        Dim r As Boolean? = dialog.ShowDialog()
        e.Handled = True
    End Sub

    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Each help command creates a WpfMenuAyuda bound to this window, runs one action and
        ' disposes the helper at the end of the Using block.
        Using menuAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            menuAyuda.AccionMenuAyudaContenidos()
        End Using
    End Sub

    Private Sub MenuAyudaWikipediaPaginaInicioCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using menuAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            menuAyuda.AccionMenuAyudaWikypedia()
        End Using
    End Sub

    Private Sub MenuAyudaLicenciaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using menuAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            menuAyuda.AccionMenuAyudaLicencia()
        End Using
    End Sub

    Private Sub MenuAyudaSoporteTecnicoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using menuAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            menuAyuda.AccionMenuAyudaSoporteTecnico()
        End Using
    End Sub


    Private Sub MenuAyudaInformacionSistemaWinInstaladoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using menuAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            ' These system-tool commands follow the same pattern as the help commands, each using
            ' a fresh WpfMenuAyuda.
            menuAyuda.WpfLanzarAyudaHerramientaInformacionDelSistema()
        End Using
    End Sub

    Private Sub MenuAyudaInformacionSistemaDxDiagCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        Using menuAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            menuAyuda.WpfLanzarAyudaHerramientaDiagnosticoDirectX()
        End Using
    End Sub

    Private Sub MenuAyudaMonitorDeRecursosCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using menuAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            menuAyuda.WpfLanzarAyudaHerramientaMonitorDeRecursos()
        End Using
    End Sub


    Private Sub MenuAyudaMonitorDeRendimientoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using menuAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            menuAyuda.WpfLanzarAyudaHerramientaMonitorDeRendimiento()
        End Using
    End Sub

    Private Sub MenuAyudaPanelDeControlCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using menuAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            menuAyuda.WpfLanzarAyudaHerramientaPanelDeControl()
        End Using
    End Sub

    Private Sub MenuAyudaSimboloDelSistemaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using menuAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            menuAyuda.WpfLanzarAyudaHerramientaSimboloDelSistema()
        End Using
    End Sub

    Private Sub MenuAyudaVersionWindowsCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using menuAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            menuAyuda.WpfLanzarAyudaHerramientaVersionWindows()
        End Using
    End Sub

    Private Sub MenuAyudaInformarErrorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using menuAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            menuAyuda.AccionMenuAyudaInformarError()
        End Using
    End Sub

    Private Sub MenuAyudaProporcionarSugerenciaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using menuAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            ' The suggestion command calls the same AccionMenuAyudaInformarError as the
            ' report-error command, so both show the same action.
            menuAyuda.AccionMenuAyudaInformarError()
        End Using
    End Sub

    Private Sub MenuAyudaAcercaDeCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using menuAyuda As WpfMenuAyuda = New WpfMenuAyuda(Me)
            menuAyuda.AccionMenuAyudaAcercaDe()
        End Using
    End Sub


#End Region 'Metodos Privados

End Class

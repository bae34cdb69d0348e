Imports Dll_Wpf_UC_Libreria_2020
Imports Dll_Wpf_UC_Libreria_2020.Util

Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls

Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

Namespace LayerVista
''' <summary>
''' Dialog that hosts the colour options control and maps its Accept and Cancel buttons and the
''' Accept, Exit and Help menu commands to DialogResult. Its size, position, state and TopMost are
''' kept in an INI file.
''' </summary>
Public Class WindowOpcionesDialog

    '! La cadena utilizada para almacenar la posición izquierda de la ventana. 
    Const CLAVE_LEFT As String = "Left"
    ''' <summary>
    ''' La cadena utilizada para almacenar la posición superior de la ventana.
    ''' </summary>
    Const CLAVE_TOP As String = "Top"
    Const CLAVE_WIDTH As String = "Width"
    Const CLAVE_HEIGHT As String = "Height"
    Const CLAVE_TOP_MOST As String = "TopMost"
    Const CLAVE_WINDOW_STATE As String = "WindowState"

#Region " Constructores "
    Public Sub New()
        ' Llamada necesaria para el Diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de InitializeComponent().
    End Sub
#End Region

#Region "Métodos EventHadler de la Ventana"
    ''' <summary>
    ''' Fields are set up first, then the saved layout from the INI file is applied before the
    ''' window is shown.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Saving happens on Closing, so it runs on every close path: Accept, Cancel and the title-bar
    ''' button alike. An error raised while saving is not swallowed here.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Call GuardarDatosVentanaEnIni()
    End Sub
#End Region

#Region "Metodos Accesorios"
#Region "Metodos Accesorios - Metodos Propios"
    ''' <summary>
    ''' En este método se realiza la inicialización de los 
    ''' campos del formulario, tales como; poner a 'Visible' 
    ''' los campos de formulario, cargar los datos en las 
    ''' ListBoxes Etc.
    ''' </summary>
    Private Sub InicializacionCamposFormulario()

    End Sub

    ''' <summary>
    ''' Lee la configuración de la ventana desde INI.
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The file name is the module name without its extension, so every window in this
            ' module shares one INI file. The section is the class name, which keeps each window's
            ' keys apart.
            Dim objNombreFichero As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim objNombreSeccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using myIni = New Util.Ini.IniFile(objNombreFichero)
                ' A Width of 0, which includes a missing key read with default 0, counts as no
                ' saved layout, so the XAML size of 800 by 450 is kept.
                If (myIni.GetDouble(objNombreSeccion, CLAVE_WIDTH, 0)) > 0 Then
                    ' With CenterOwner the owner decides where the window goes, so only the saved
                    ' size is applied.
                    If Me.WindowStartupLocation <> WindowStartupLocation.CenterOwner Then
                        Me.Left = myIni.GetDouble(objNombreSeccion, CLAVE_LEFT, 0)
                        Me.Top = myIni.GetDouble(objNombreSeccion, CLAVE_TOP, 0)
                    End If
                    Me.Width = myIni.GetDouble(objNombreSeccion, CLAVE_WIDTH, 45)
                    Me.Height = myIni.GetDouble(objNombreSeccion, CLAVE_HEIGHT, 450)
                End If
                ' TopMost and WindowState are read even when no position was saved.
                Me.Topmost = myIni.GetBoolean(objNombreSeccion, CLAVE_TOP_MOST, False)
                Me.WindowState = myIni.GetInt32(objNombreSeccion, CLAVE_WINDOW_STATE, 0)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
            End Using
        Catch ex As System.Exception
            ' Rethrows with a header naming the INI read phase and keeps the original exception as
            ' InnerException.
            Using myStrW As New StringWriter()
                myStrW.WriteLine("---")
                myStrW.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                myStrW.WriteLine(ex.Message)
                myStrW.WriteLine(" /Eof")
                myStrW.Flush()
                Throw New Exception(myStrW.ToString(), ex)
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' Guarda la configuración de la ventana para INI. 
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim objNombreFichero As String = Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim objNombreSeccion As String = MethodBase.GetCurrentMethod().DeclaringType.Name
            Using myIni = New Util.Ini.IniFile(objNombreFichero)
                ' When the window is maximized or minimized, Left, Top, Width and Height describe
                ' that state. RestoreBounds gives the normal rectangle, so the next opening
                ' restores the normal size.
                If Me.WindowState = WindowState.Normal Then
                    myIni.WriteValue(objNombreSeccion, CLAVE_LEFT, Me.Left)
                    myIni.WriteValue(objNombreSeccion, CLAVE_TOP, Me.Top)
                    myIni.WriteValue(objNombreSeccion, CLAVE_WIDTH, Me.Width)
                    myIni.WriteValue(objNombreSeccion, CLAVE_HEIGHT, Me.Height)
                Else
                    myIni.WriteValue(objNombreSeccion, CLAVE_LEFT, Me.RestoreBounds.Left)
                    myIni.WriteValue(objNombreSeccion, CLAVE_TOP, Me.RestoreBounds.Top)
                    myIni.WriteValue(objNombreSeccion, CLAVE_WIDTH, Me.RestoreBounds.Width)
                    myIni.WriteValue(objNombreSeccion, CLAVE_HEIGHT, Me.RestoreBounds.Height)
                End If
                myIni.WriteValue(objNombreSeccion, CLAVE_TOP_MOST, Me.Topmost)
                myIni.WriteValue(objNombreSeccion, CLAVE_WINDOW_STATE, CInt(Me.WindowState).ToString)
                myIni.Flush()
            End Using
        Catch ex As System.Exception
            Using myStrW As New StringWriter()
                myStrW.WriteLine("---")
                myStrW.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                myStrW.WriteLine(ex.Message)
                myStrW.WriteLine(" /Eof")
                myStrW.Flush()
                Throw New Exception(myStrW.ToString(), ex)
            End Using
        End Try
    End Sub
#End Region

#Region "Metodos Accesorios - Metodos de Controles"
    ''' <summary>
    ''' Menu 'Archivo', 'Nuevo', que en esta ventana vamos a denonimar "Aceptar"
    ''' </summary>
    Private Sub MenuFicheroNewCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionAceptar()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Metodo que sirve de "puente" para habilitar/deshabilitar el menú.
    ''' </summary>
    Private Sub MenuFicheroNewCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Accept is always enabled; nothing is validated before it runs.
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Menu 'Archivo', 'Salir'
    ''' </summary>
    Private Sub MenuFicheroClose_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' The Exit menu item cancels the dialog rather than just closing it.
        AccionCancelar()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Menu 'Ayuda', 'Contenidos'
    ''' </summary>
    Private Sub MenuAyudaHelp_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionAyuda()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Método "Puente" para tratar el evento 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ControlOpcionesColores_ZBotonCancelarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlOpcionesColores.ZBotonCancelarPulsado
        AccionCancelar()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Método "Puente" para tratar el evento 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ControlOpcionesColores_ZBotonAceptarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlOpcionesColores.ZBotonAceptarPulsado
        AccionAceptar()
        e.Handled = True
    End Sub
#End Region
#End Region

#Region "Metodos Funcionales"
#Region "Acciones"
    ''' <summary>
    ''' Qué hacemos cuando se pulsa 'Cancelar'
    ''' </summary>
    Private Sub AccionCancelar()
        ' DialogResult can only be set on a window opened with ShowDialog; otherwise WPF throws
        ' InvalidOperationException.
        DialogResult = False
        Close()
    End Sub

    ''' <summary>
    ''' Qué hacemos cuando se pulsa 'Aceptar'
    ''' </summary>
    Private Sub AccionAceptar()
        DialogResult = True
        Close()
    End Sub

    ''' <summary>
    ''' Qué hacemos cuando se pulsa en 'Ayuda'
    ''' </summary>
    Private Sub AccionAyuda()
        ' The message box caption names this class, for example "Ayuda - WindowOpcionesDialog".
        Dim strNombreFuncion As String = "Ayuda - " + MethodBase.GetCurrentMethod().DeclaringType.Name

        Dim strNombreMensaje As String
        Using myStrW As New StringWriter()
            myStrW.WriteLine("Colorear código Dialog")
            myStrW.WriteLine("Esta ventana permite restablece los colores por defecto")
            myStrW.WriteLine("O bien, establecer unos nuevos colores, que serán")
            myStrW.WriteLine("usados en el proceso de colorear el código Vb.net o Xaml.")
            myStrW.WriteLine("/Eof")
            myStrW.Flush()
            strNombreMensaje = myStrW.ToString()
        End Using

        ' An information box with only OK; the result is not used.
        Dim ResultadoMensajeBox = MessageBox.Show(strNombreMensaje, strNombreFuncion, MessageBoxButton.OK, MessageBoxImage.Information, MessageBoxResult.OK, MessageBoxOptions.None)
    End Sub
#End Region
#End Region

End Class
End Namespace

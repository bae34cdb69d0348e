#Region "Imports"
Option Strict On
Option Explicit On
Option Infer Off

Imports System.IO
Imports System.Windows.Controls.Primitives
Imports System.Runtime.InteropServices
#End Region 'Imports
Namespace LayerVistas
Public Class WindowMostarEnNavegador
#Region "CONTROL DE LA VENTANA"

    ''' <summary>
    ''' MainWindow_Initialized: Al inicializar la ventana, cargar los datos de su topología,
    ''' que estan almacenados en el fichero 'INI'
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        LeerDatosVentanaDeIni()
    End Sub
    ''' <summary>
    '''MainWindow_Closing: Al cerrar la ventana, guardar los datos de su topología, en 
    '''el fichero 'INI'.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MainWindow_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub
    ''' <summary>
    ''' LeerDatosVentanaDeIni()
    ''' </summary>
    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The file name is the module name without its extension, and the section is this
            ' class's name, so each window class keeps its own section.
            Dim destFile As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim section As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name

            Using ini As Util.Ini.IniFile = New Util.Ini.IniFile(destFile)
                ' Position and size are restored only when the saved Width is greater than 0, so a
                ' first run keeps its XAML size of 800 by 450.
                If ini.GetDouble(section, "Width", 0) > 0 Then
                    ' A window centred on its owner keeps that placement; only its size comes from
                    ' the file.
                    If Not (WindowStartupLocation = Windows.WindowStartupLocation.CenterOwner) Then
                        Me.Left = ini.GetDouble(section, "Left", 0)
                        Me.Top = ini.GetDouble(section, "Top", 0)
                    End If
                    Me.Width = ini.GetDouble(section, "Width", 0)
                    Me.Height = ini.GetDouble(section, "Height", 0)
                End If
                Me.Topmost = ini.GetBoolean(section, "Topmost", False)
                Me.WindowState = CType(ini.GetInt32(section, "WindowState", 0), WindowState)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
            End Using 'ini
        Catch ex As Exception
            ' The original exception is kept as InnerException. This handler runs from Initialized
            ' and Closing, so the rethrow reaches the code that created or closed the window.
            Using sw As New StringWriter
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using 'sw
        End Try
    End Sub
    ''' <summary>
    ''' GuardarDatosVentanaEnIni()
    ''' </summary>
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim destFile As String = Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod.Module.Name)
            Dim section As String = System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name
            Using ini As Util.Ini.IniFile = New Util.Ini.IniFile(destFile)
                ' When maximized or minimized, RestoreBounds holds the normal-state rectangle, so
                ' a later restore gets the normal size rather than the full-screen size.
                If WindowState = WindowState.Normal Then
                    ini.WriteValue(section, "Left", Me.Left)
                    ini.WriteValue(section, "Top", Me.Top)
                    ini.WriteValue(section, "Width", Me.Width)
                    ini.WriteValue(section, "Height", Me.Height)
                Else
                    ini.WriteValue(section, "Left", Me.RestoreBounds.Left)
                    ini.WriteValue(section, "Top", Me.RestoreBounds.Top)
                    ini.WriteValue(section, "Width", Me.RestoreBounds.Width)
                    ini.WriteValue(section, "Height", Me.RestoreBounds.Height)
                End If
                ini.WriteValue(section, "Topmost", Me.Topmost)
                ini.WriteValue(section, "WindowState", CInt(Me.WindowState).ToString())
                ini.Flush()
            End Using 'ini
        Catch ex As Exception
            Using sw As New StringWriter
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using 'sw
        End Try
    End Sub
#End Region 'CONTROL DE LA VENTANA
#Region "ROUTED"
    ''' <summary>
    ''' Advertencia: En estado de inicialización el Command, causa una excepción, y se detiene
    ''' el proceso de depuración. No es muy agradable.
    ''' Esta advertencia solo es para saber que hacer si esto __SUCEDE.
    ''' Las excepciones son de la siguiente naturaleza:
    ''' O son NullReference o son Invalido XamlObject, es decir, no existen los componentes a los que enlaza,
    ''' con lo cual, ya sabemos enseguida a que es debido.
    ''' Para Hacerlo  funcionar, darle a Continuar depuración y no tener en cuenta esta excepción, hasta que 
    ''' el proceso de inicialización de los componentes haya terminado de realizarse.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FileClose_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' Closing raises the Closing event, which saves the window geometry.
        Me.Close()
        e.Handled = True
    End Sub
    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        '---------------------------------
        Using sonido As System.IO.Stream = My.Resources.Help_BeatlesTruncada
            Using myplayer As System.Media.SoundPlayer = New System.Media.SoundPlayer(sonido)
                ' Play loads the sound, returns at once and the sound runs on its own thread, so it
                ' keeps playing while the help dialog is open.
                myplayer.Play()
            End Using
        End Using
        '---------------------------------
        Dim ObjVentanaAyuda As WindowMuestraMensaje
        ObjVentanaAyuda = New WindowMuestraMensaje()
        ObjVentanaAyuda.ZCabecera = "Ayuda"
        ObjVentanaAyuda.ZMensaje = "Este control se comporta como un [NAVEGADOR] simplificado"
        ' This blocks until the help window is closed, and only then marks the command handled.
        ObjVentanaAyuda.ShowDialog()
        e.Handled = True
    End Sub
#End Region 'ROUTED
#Region "CODE FUENTE Y ASOCIATIVO"
#Region "Miembros de Instancia"
    ''' <summary>
    ''' Text: para la Clase WebBrowser
    ''' </summary>
    Public Property Text As String
        Get
            Dim doc As Object = myWebBrowser.Document
            If doc Is Nothing Then Return String.Empty
            Dim root As Object = CallByName(doc, "documentElement", CallType.Get)
            If root Is Nothing Then Return String.Empty
            Return CStr(CallByName(root, "outerHTML", CallType.Get))
        End Get
        Set(value As String)
            ' Null, empty or whitespace-only input shows a fixed notice instead of a blank page.
            If (String.IsNullOrWhiteSpace(value)) Then
                myWebBrowser.NavigateToString("PROBLEMA - No existe ningún documento para mostrar")
            Else
                myWebBrowser.NavigateToString(value)
            End If
        End Set
    End Property

    Public Sub New()
        ' Cargar XAML.
        InitializeComponent()
    End Sub
#End Region 'Miembros de Instancia
#Region "Control de Eventos"
    ''' <summary>
    ''' GoNavigateButton_Click: parta el componente WebBrowser
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GoNavigateButton_Click(sender As Object, e As RoutedEventArgs)
        ' Failures from the COM browser control are ignored. Other errors, such as a
        ' UriFormatException from text that cannot be parsed, are rethrown with their original
        ' stack.
        Try
            ' Make sure address is valid.
            Dim address As New Uri(addressTextBox.Text, UriKind.RelativeOrAbsolute)
            ' If address is not valid, alert the user and return.
            If Not address.IsAbsoluteUri Then
                MessageBox.Show("La dirección debe ser ABSOLUTA. Por ejemplo: 'http://www.microsoft.com'")
                Return
            End If

            ' Instruct control to navigate to address.
            myWebBrowser.Navigate(address)
        Catch ecom As COMException
            'Do nothing
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'Control de Eventos
#End Region 'CODE FUENTE Y ASOCIATIVO
End Class
End Namespace

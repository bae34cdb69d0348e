' A message window whose header and body text are set through two string properties, and which
' remembers its position, size, topmost flag and state in an INI file between uses. Geometry is
' read when the window initializes and written back when it closes, under a section named after
' this class in an INI file named after the containing module. Closing can come from the cancel
' command, the close command or a right click, and each one ends in the same save. A left drag
' moves the window, a double click opens a web page, and the help command plays an embedded sound
' and then shows an informational box.
Imports System.ComponentModel
Imports System.Media
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports Dll_Wpf_UC_Libreria_2020.Util.Ini

Public Class WindowMuestraMensaje
    Inherits Window

    Public Sub New()
        MyBase.New()
        ' Builds the XAML content, including the two text boxes that ZCabecera and ZMensaje read
        ' and write.
        Me.InitializeComponent()
    End Sub

    '<summary>
    ' Propiedad pública de lectura de ZCabecera, se puede leer o escribir
    '</summary>
    Public Property ZCabecera As String
        Get
            ' Returns String.Empty instead of Nothing, so callers can use the result without a
            ' null check.
            If LocalTextBoxCabecera.Text Is Nothing Then
                Return String.Empty
            End If
            Return LocalTextBoxCabecera.Text
        End Get
        Set(ByVal value As String)
            LocalTextBoxCabecera.Text = value
        End Set
    End Property

    '<summary>
    ' Propiedad pública de lectura de ZMensaje, se puede leer o escribir
    '</summary>
    Public Property ZMensaje As String
        Get
            ' Same null-to-empty rule as ZCabecera, applied to the message body.
            If LocalTextBox.Text Is Nothing Then
                Return String.Empty
            End If
            Return LocalTextBox.Text
        End Get
        Set(ByVal value As String)
            LocalTextBox.Text = value
        End Set
    End Property


    ''' <summary>
    ''' Loads the saved geometry as the window initializes, before it is shown.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        LeerDatosVentanaDeIni()
    End Sub

    ''' <summary>
    ''' Saves the geometry on every close path, since all of them go through Close.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnIni()
    End Sub

    Private Sub LeerDatosVentanaDeIni()
        Try
            'Gestión de leer el Fichero INI 
            Dim iniFileName As String = IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim iniSectionName As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Using ficheroIni As IniFile = New IniFile(iniFileName)
                ' Saved geometry is applied only when Width is above zero, so a first run without
                ' the key keeps the 500 x 300 XAML size.
                If ficheroIni.GetDouble(iniSectionName, "Width", 0.0) > 0.0 Then
                    ' With CenterOwner the saved Left/Top are ignored, so the owner-centred
                    ' position wins and only the size is restored.
                    If Not WindowStartupLocation = WindowStartupLocation.CenterOwner Then
                        Me.Left = ficheroIni.GetDouble(iniSectionName, "Left", 0.0)
                        Me.Top = ficheroIni.GetDouble(iniSectionName, "Top", 0.0)
                    End If
                    Me.Width = ficheroIni.GetDouble(iniSectionName, "Width", 0.0)
                    Me.Height = ficheroIni.GetDouble(iniSectionName, "Height", 0.0)
                End If
                Me.Topmost = ficheroIni.GetBoolean(iniSectionName, "Topmost", False)
                ' The state is stored as its integer value, for example 2 for Maximized; a missing
                ' key gives 0, which is Normal.
                Me.WindowState = CType(ficheroIni.GetInt32(iniSectionName, "WindowState", 0), WindowState)
                ' A window restored as Minimized would open hidden, so it is reopened as Normal.
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
            End Using
        Catch ex As System.Exception
            ' Wraps the message between a header line and " /Eof" and rethrows it with the
            ' original as the inner exception, so a bad INI read fails the window's
            ' initialization.
            Using sw As StringWriter = New StringWriter
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()
        Try
            'Gestión de Escribir en el Fichero INI 
            Dim iniFileName As String = IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim iniSectionName As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            Using ficheroIni As IniFile = New IniFile(iniFileName)
                ' When maximized or minimized, RestoreBounds holds the normal size. For example, a
                ' window maximized on a 1920-wide screen saves its earlier width, not 1920, so it
                ' reopens at its normal size.
                If Me.WindowState = System.Windows.WindowState.Normal Then
                    ficheroIni.WriteValue(iniSectionName, "Left", Me.Left)
                    ficheroIni.WriteValue(iniSectionName, "Top", Me.Top)
                    ficheroIni.WriteValue(iniSectionName, "Width", Me.Width)
                    ficheroIni.WriteValue(iniSectionName, "Height", Me.Height)
                Else
                    ficheroIni.WriteValue(iniSectionName, "Left", Me.RestoreBounds.Left)
                    ficheroIni.WriteValue(iniSectionName, "Top", Me.RestoreBounds.Top)
                    ficheroIni.WriteValue(iniSectionName, "Width", Me.RestoreBounds.Width)
                    ficheroIni.WriteValue(iniSectionName, "Height", Me.RestoreBounds.Height)
                End If
                ficheroIni.WriteValue(iniSectionName, "Topmost", Me.Topmost)
                ' Writes the state's integer, so LeerDatosVentanaDeIni can cast it back with
                ' GetInt32.
                ficheroIni.WriteValue(iniSectionName, "WindowState", CInt(Me.WindowState).ToString())
                ' Flushes explicitly before the Using block disposes the file.
                ficheroIni.Flush()
            End Using
        Catch ex As System.Exception
            Using sw As StringWriter = New StringWriter
                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using
        End Try
    End Sub

    Private Sub BotonCancelarCommandBinding_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        'Cerrar ventana
        AccionCerrarVentana()
        ' Marking the command handled stops it from routing further once the window is closing.
        e.Handled = True
    End Sub

    ' Accion de Cerrar Ventana
    Private Sub AccionCerrarVentana()
        ' Goes through Close so the Closing event saves geometry for every way of dismissing the
        ' window.
        Me.Close()
    End Sub

    'Botón derecho: cerrar ventana
    Private Sub Window_MouseRightButtonDown(ByVal sender As Object, e As MouseButtonEventArgs)
        'Cerrar ventana
        AccionCerrarVentana()
        e.Handled = True
    End Sub

    Private Sub Window_MouseDown(ByVal sender As Object, e As MouseButtonEventArgs)
        ' DragMove requires the left button to be down, so other buttons and releases are filtered
        ' out.
        If e.ChangedButton = MouseButton.Left AndAlso e.ButtonState = MouseButtonState.Pressed Then
            DragMove()
        End If
        e.Handled = True
    End Sub

    'Con esto abrimos esa dirección de internet en nuestro navegador
    ' Dobleclick 
    ' <param name="sender">El objeto desde el que se ejecuta el evento</param>
    ' <param name="e">Los argumentos del evento como los datos que provienen del click</param>
    Private Sub Window_MouseDoubleClick(ByVal sender As Object, e As MouseButtonEventArgs)
        Try
            ' Opens a fixed web address in the default browser; any failure to launch it is
            ' ignored, so the window stays open.
            System.Diagnostics.Process.Start("https://es.wikipedia.org/wiki/Bandera_de_Espa%C3%B1a", Nothing)
        Catch ex As Exception
        End Try
        e.Handled = True
    End Sub

    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Plays a sound from the project's embedded resources; both the stream and the player are
        ' disposed when the Using blocks end.
        Using sonido As System.IO.Stream = My.Resources.Help_BeatlesTruncada
            Using btm As New SoundPlayer(sonido)
                btm.Play()
            End Using
        End Using

        Dim caption As String = "Ayuda"
        Dim messageBoxText As String = "Este control se comporta como un [MessageBox]"
        Dim button As MessageBoxButton = MessageBoxButton.OK
        Dim icon As MessageBoxImage = MessageBoxImage.Asterisk
        Dim defaultResult As MessageBoxResult = MessageBoxResult.OK
        Dim options As MessageBoxOptions = MessageBoxOptions.None

        ' Shows a modal informational box with a single OK button on top of this window.
        Dim result As MessageBoxResult = MessageBox.Show(messageBoxText, caption, button, icon, defaultResult, options)
        e.Handled = True

    End Sub

    Private Function MontarTexto() As String
        Dim audio As New Microsoft.VisualBasic.Devices.Audio
        audio.PlaySystemSound(SystemSounds.Beep)

        Return String.Empty
    End Function


    Private Sub FileSaveCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim audio As New Microsoft.VisualBasic.Devices.Audio
        audio.PlaySystemSound(SystemSounds.Beep)

    End Sub

    Private Sub FilePrintCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim audio As New Microsoft.VisualBasic.Devices.Audio
        audio.PlaySystemSound(SystemSounds.Beep)
    End Sub

    Private Sub FileEnviarEmailCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim audio As New Microsoft.VisualBasic.Devices.Audio
        audio.PlaySystemSound(SystemSounds.Beep)
    End Sub

    ''' <summary>
    ''' Closes through the same path as the other commands, so the geometry is saved here too.
    ''' </summary>
    Private Sub FileClose_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        'Cerrar ventana
        AccionCerrarVentana()
    End Sub


End Class

' Keeps a WPF window's position, size, topmost flag and window state in an INI file between
' sessions. When the window is initialized, the saved values are read and applied. When it closes,
' the current values are written back. The file name comes from the code's module and the section
' name from the class, so the read and the write use the same place. A failure in either step is
' shown in an error box and then ignored, so the window still opens or closes normally.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows

Class WindowAydaUriDialog

#Region "Eventos_II_Form"
    ''' <summary>
    ''' Initialized is raised before the window is first shown, so the restored size and position
    ''' apply from its first appearance.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Call InicializacionCamposFormulario()
        Call LeerDatosVentanaDeIni()
    End Sub
    ''' <summary>
    ''' Closing is raised on every close path, including the close button, so the settings are saved
    ''' however the window is closed.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Call GuardarDatosVentanaEnIni()
    End Sub
#End Region

#Region "Inicializaciones_Ventana"
    Private Sub InicializacionCamposFormulario()
    End Sub
#End Region

#Region "Gestion_IniFile"
    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The module file name without its extension becomes the INI name; for example, a
            ' module named Lib.dll gives Lib.
            Dim fichero_nombre As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            ' The section is the class name, computed the same way as in GuardarDatosVentanaEnIni,
            ' so saved and read keys match.
            Dim seccion_nombre As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using _IniFile As New Dll_Wpf_UC_Libreria_2020.Util.Ini.IniFile(fichero_nombre)
                ' Size is applied only when the stored Width is above zero. A missing key reads as
                ' 0, so on first use the window keeps its XAML size.
                If _IniFile.GetDouble(seccion_nombre, "Width", 0) > 0 Then
                    'No es necesario mantener la posición y dimensiones de la ventana, porque
                    'aparecerá en el centro de la ventana que lo invoca
                    If Me.WindowStartupLocation = WindowStartupLocation.CenterOwner Then
                    Else
                        ' Left and Top are restored only when the window is not centered on its
                        ' owner, because in that mode WPF places it over the owner instead.
                        Me.Left = _IniFile.GetDouble(seccion_nombre, "Left", 0)
                        Me.Top = _IniFile.GetDouble(seccion_nombre, "Top", 0)
                    End If
                    Me.Width = _IniFile.GetDouble(seccion_nombre, "Width", 0)
                    Me.Height = _IniFile.GetDouble(seccion_nombre, "Height", 0)
                End If
                Me.Topmost = _IniFile.GetBoolean(seccion_nombre, "Topmost", False)
                ' The state is stored as an integer, so it is cast back to the enum; a missing key
                ' gives 0, which is Normal.
                Me.WindowState = CType(_IniFile.GetInt32(seccion_nombre, "WindowState", 0), WindowState)
                ' A minimized state is turned into Normal so the window does not reopen minimized.
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
            End Using

        Catch ex As Exception
            Dim sTittle As String = "Error"
            Dim sMessaggio As String = ""
            Using SW As New StringWriter
                ' The header names the module, class and method where the error happened, so the
                ' message shows which step failed.
                SW.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                SW.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)

                '--- Mensaje de alerta para el usuario
                SW.WriteLine("Error no previsto.")
                SW.WriteLine("Ocurrió durante el proceso de LECTURA de datos de 'INI' ")
                SW.WriteLine("En principio, se puede ignorar este error ")

                '--- Añadir mensaje de error del sistema operativo
                SW.WriteLine("Mensaje de error del sistema:")
                SW.WriteLine("[{0}]", ex.Message)
                SW.WriteLine("/Eof")
                SW.Flush()
                sMessaggio = SW.ToString
            End Using
            ' The user can only acknowledge the message; the window keeps whatever values were
            ' applied before the error.
            Dim result As MessageBoxResult = MessageBox.Show(sMessaggio, sTittle, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try
    End Sub

    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim fichero_nombre As String = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
            Dim seccion_nombre As String = MethodBase.GetCurrentMethod().DeclaringType.Name

            Using _IniFile As New Dll_Wpf_UC_Libreria_2020.Util.Ini.IniFile(fichero_nombre)
                ' Left, Top, Width and Height are read only in the Normal state; otherwise
                ' RestoreBounds holds the normal-state rectangle, so a maximized window reopens at
                ' its earlier normal size.
                If Me.WindowState = WindowState.Normal Then
                    _IniFile.WriteValue(seccion_nombre, "Left", Me.Left)
                    _IniFile.WriteValue(seccion_nombre, "Top", Me.Top)
                    _IniFile.WriteValue(seccion_nombre, "Width", Me.Width)
                    _IniFile.WriteValue(seccion_nombre, "Height", Me.Height)
                Else
                    _IniFile.WriteValue(seccion_nombre, "Left", Me.RestoreBounds.Left)
                    _IniFile.WriteValue(seccion_nombre, "Top", Me.RestoreBounds.Top)
                    _IniFile.WriteValue(seccion_nombre, "Width", Me.RestoreBounds.Width)
                    _IniFile.WriteValue(seccion_nombre, "Height", Me.RestoreBounds.Height)
                End If

                _IniFile.WriteValue(seccion_nombre, "Topmost", Me.Topmost)
                ' The state is written as its integer text, for example Maximized gives "2", which
                ' GetInt32 reads back on the next start.
                _IniFile.WriteValue(seccion_nombre, "WindowState", CInt(Me.WindowState).ToString)
                ' All keys are written before this call, and it runs before the IniFile is
                ' disposed at the end of the Using block.
                _IniFile.Flush()
            End Using

        Catch ex As Exception
            Dim sTittle As String = "Error"
            Dim sMessaggio As String = ""
            Using SW As New StringWriter
                SW.WriteLine("ERROR EN: >{0}>{1}>{2}", MethodBase.GetCurrentMethod().Module.Name, MethodBase.GetCurrentMethod().DeclaringType.Name, MethodBase.GetCurrentMethod().Name)
                SW.WriteLine(" Fecha (UTC) : {0}", Now.ToUniversalTime)

                '--- Mensaje de alerta para el usuario
                SW.WriteLine("Error no previsto.")
                SW.WriteLine("Ocurrió durante el proceso de ESCRITURA de datos de 'INI' ")
                SW.WriteLine("En principio, se puede ignorar este error ")

                '--- Añadir mensaje de error del sistema operativo
                SW.WriteLine("Mensaje de error del sistema:")
                SW.WriteLine("[{0}]", ex.Message)
                SW.WriteLine("/Eof")
                SW.Flush()
                sMessaggio = SW.ToString
            End Using
            Dim result As MessageBoxResult = MessageBox.Show(sMessaggio, sTittle, MessageBoxButton.OK, MessageBoxImage.Error, MessageBoxResult.OK, MessageBoxOptions.None)
        End Try
    End Sub
#End Region

#Region "Eventos_Menu"
    Private Sub ButtonCerrarVentana_Click(sender As Object, e As RoutedEventArgs)
        ' Close raises Closing, so the settings are saved through MainWindow_Closing.
        Me.Close()
    End Sub
#End Region

End Class

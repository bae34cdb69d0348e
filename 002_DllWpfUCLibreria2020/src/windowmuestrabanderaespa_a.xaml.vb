' Display window that remembers its position, size, topmost flag and state between runs in an INI
' file, reading them when it is initialized and writing them when it is closing. Right-clicking or
' the close command closes it, pressing the left button drags it, and a double-click opens a web
' page about the flag of Spain in the default browser.
Imports System.ComponentModel
Public Class WindowMuestraBanderaEspaña

#Region "GESTIONAR DATOS EN INCIALIZACION Y cierre VENTANA DE INI"
    ''' <summary>
    ''' Initialized fires before the window is first shown, so saved geometry is in place before the
    ''' first render.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Me.LeerDatosVentanaDeIni()
    End Sub
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Me.GuardarDatosVentanaEnIni()
    End Sub
    Private Sub LeerDatosVentanaDeIni()
        Try
            ' The INI file is named after the module's file without extension (a module called
            ' Lib.dll gives Lib) and the section after this class's name, so each window class
            ' keeps its own section.
            Dim sNombreFicheroSinExtension As String = IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim sNombreSeccion As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using objIniFile As New Util.Ini.IniFile(sNombreFicheroSinExtension)

                ' A missing Width key reads as 0 and skips restoring geometry, so a first run keeps
                ' its XAML size.
                If objIniFile.GetDouble(sNombreSeccion, "Width", 0) > 0 Then
                    ' With CenterOwner the saved Left and Top are skipped so WPF's centering on
                    ' the owner wins; the size is still restored.
                    If WindowStartupLocation <> Windows.WindowStartupLocation.CenterOwner Then
                        Me.Left = objIniFile.GetDouble(sNombreSeccion, "Left", 0)
                        Me.Top = objIniFile.GetDouble(sNombreSeccion, "Top", 0)
                    End If
                    Me.Width = objIniFile.GetDouble(sNombreSeccion, "Width", 0)
                    Me.Height = objIniFile.GetDouble(sNombreSeccion, "Height", 0)
                End If
                Me.Topmost = objIniFile.GetBoolean(sNombreSeccion, "Topmost", False)
                ' The state is stored as its integer value; a saved Minimized (1) is turned back
                ' into Normal so the window does not reopen minimized.
                Me.WindowState = CType(objIniFile.GetInt32(sNombreSeccion, "WindowState", 0), WindowState)
                If Me.WindowState = WindowState.Minimized Then Me.WindowState = WindowState.Normal
            End Using

        Catch ex As Exception
            Using sw = New IO.StringWriter

                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de Lectura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                ' Wraps the failure in a new exception whose message holds a marker header, the
                ' original message and an end marker, keeping the original as inner exception.
                Throw New Exception(sw.ToString, ex)
            End Using

        End Try
    End Sub
    Private Sub GuardarDatosVentanaEnIni()
        Try
            Dim sNombreFicheroSinExtension As String = IO.Path.GetFileNameWithoutExtension(System.Reflection.MethodBase.GetCurrentMethod().Module.Name)
            Dim sNombreSeccion As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name

            Using objIniFile As New Util.Ini.IniFile(sNombreFicheroSinExtension)

                ' When maximized or minimized, RestoreBounds gives the normal-state rectangle, so
                ' the saved size is the one to return to rather than the maximized one.
                If Me.WindowState = Windows.WindowState.Normal Then
                    objIniFile.WriteValue(sNombreSeccion, "Left", Me.Left)
                    objIniFile.WriteValue(sNombreSeccion, "Top", Me.Top)
                    objIniFile.WriteValue(sNombreSeccion, "Width", Me.Width)
                    objIniFile.WriteValue(sNombreSeccion, "Height", Me.Height)
                Else
                    objIniFile.WriteValue(sNombreSeccion, "Left", Me.RestoreBounds.Left)
                    objIniFile.WriteValue(sNombreSeccion, "Top", Me.RestoreBounds.Top)
                    objIniFile.WriteValue(sNombreSeccion, "Width", Me.RestoreBounds.Width)
                    objIniFile.WriteValue(sNombreSeccion, "Height", Me.RestoreBounds.Height)
                End If
                objIniFile.WriteValue(sNombreSeccion, "Topmost", Me.Topmost)
                objIniFile.WriteValue(sNombreSeccion, "WindowState", CInt(Me.WindowState).ToString)
                objIniFile.Flush()
            End Using

        Catch ex As Exception
            Using sw = New IO.StringWriter

                sw.WriteLine("---")
                sw.WriteLine("Ocurrió durante el proceso de escritura de datos de 'INI' ")
                sw.WriteLine(ex.Message)
                sw.WriteLine(" /Eof")
                sw.Flush()
                Throw New Exception(sw.ToString, ex)
            End Using

        End Try
    End Sub
#End Region
#Region "ACCION DE CERRAR VENTANA"
    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub
    Private Sub CloseCommandBinding_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        Me.AccionCerrarVentana()
        e.Handled = True
    End Sub
#End Region
    Private Sub Window_MouseRightButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        Me.AccionCerrarVentana()
        e.Handled = True
    End Sub
    Private Sub Window_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' DragMove is only valid while the left button is down, hence the check; marking the event
        ' handled stops it from bubbling further.
        If e.ChangedButton = Input.MouseButton.Left Then Me.DragMove()
        e.Handled = True
    End Sub
    Private Sub Window_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        Try
            ' Any failure to launch the browser is ignored, so a double-click raises no error.
            System.Diagnostics.Process.Start("https://es.wikipedia.org/wiki/Bandera_de_Espa%C3%B1a")
        Catch ex As Exception
        End Try
        e.Handled = True
    End Sub
End Class
